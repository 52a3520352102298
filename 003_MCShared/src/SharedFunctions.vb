' Gathers shared helpers used across the forms: modal pickers that read the global IfCancel flag
' once their dialog closes, document and status names chosen by Lang with setup-key overrides,
' database and setup lookups, a cached coin table, DataGridView styling presets, and time-zone
' shifting of server timestamps in DataTables. Most helpers rely on shared state set elsewhere
' (Lang, IfCancel, WebAccess.Working_Under_WebEnvironment and the setup-key stores), so that state
' must be ready before they are called. GetDocname feeds GetAllDocTypes_DataTable. SharedCoins
' feeds GetCoinName, and LocalCoinName covers coin 0.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Data_Handling_Modules
Imports SoftexEngine.Printing_And_Report_module
Imports SystemEnums
Imports SoftexEngine

Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Docking
Imports Telerik.WinControls.UI.TabStripItem


Public Module SharedFunctions


    ''' <summary>
    ''' Shows the item finder modally and returns the rows picked in it, or Nothing when the dialog
    ''' ends cancelled; Items is filled into the form before the filter checkbox is ticked, so the
    ''' filter acts on loaded data.
    ''' </summary>
    Public Function GetItem(ByRef Items As DataTable, _
                                  Optional ByVal TypeFilter As ItemFilterType = ItemFilterType.AllItems, Optional ByVal ShowOnTop As Boolean = False) As List(Of SoftexEngine.SoftexCTLS2.ListItem)
        Using F As New FrmFindItem
            If ShowOnTop Then F.TopMost = True
            F.LoadItems(Items, True)
            ' Exactly one of the three checkboxes is ticked for each filter value; any other value
            ' leaves the form's own default in place.
            If TypeFilter = ItemFilterType.AllItems Then F.chkshowall.Checked = True
            If TypeFilter = ItemFilterType.RawItems Then F.chkshowraw.Checked = True
            If TypeFilter = ItemFilterType.FinalProducts Then F.chkshowfinal.Checked = True
            F.ShowDialog()
            ' IfCancel is shared state that the dialog sets, so it must be read right after
            ' ShowDialog and before any other dialog can overwrite it.
            If IfCancel Then
                Return Nothing
            Else
                Return F.GetSelectedItems
            End If
        End Using
    End Function

    ''' <summary>
    ''' Resolves a document type number to a display name: a non-blank custom name from the setup
    ''' keys wins, and otherwise a built-in name is picked by Lang; pass False to skip the override
    ''' and always get the built-in name.
    ''' </summary>
    Public Function GetDocname(ByVal Doctype As Integer, Optional CheckForCustomLocalizationNames_ As Boolean = True) As [String]

        Dim CN_ As String = ""
        If CheckForCustomLocalizationNames_ Then
            If SoftexSetupKeys.IfExists(CType(Doctype, EnumDocTypes), SoftexSetupKeys.EnumDocumentOption.Document_CustomName) Then
                CN_ = SoftexSetupKeys.GetKeyValue(CType(Doctype, EnumDocTypes), SoftexSetupKeys.EnumDocumentOption.Document_CustomName)
                ' A custom name that is only spaces is ignored here, but it is still held in CN_
                ' and becomes the result if no built-in case below returns.
                If CN_.Trim.Length > 0 Then Return CN_
            End If
        End If

        ' Each branch returns only for Arabic or English; any other Lang value, or a type number
        ' not listed, falls through to the final Return.
        Select Case Doctype


            Case CInt( _
                EnumDocTypes.Custom_Doc_1)

                Select Case Lang
                    Case Languages.Arabic

                        Return "مستند يدوى - نموذج 1"

                    Case Languages.English

                        Return "Custom Voucher # 1"

                End Select

            Case CInt( _
                EnumDocTypes.Items_In_Doc)

                Select Case Lang
                    Case Languages.Arabic

                        Return "إذن إضافة أصناف"

                    Case Languages.English

                        Return "Items In Voucher"

                End Select

            Case CInt( _
               EnumDocTypes.Items_Out_Doc)

                Select Case Lang
                    Case Languages.Arabic

                        Return "إذن صرف أصناف"

                    Case Languages.English

                        Return "Items Out Voucher"

                End Select
            Case CInt( _
               EnumDocTypes.Purchase_Invoice)

                Select Case Lang
                    Case Languages.Arabic

                        Return "فاتورة مشتريات"

                    Case Languages.English

                        Return "Purchase Invoice"

                End Select
            Case CInt( _
             EnumDocTypes.Purchase_Return)

                Select Case Lang
                    Case Languages.Arabic

                        Return "إذن مرتجع مشتريات"

                    Case Languages.English

                        Return "Purchases Return Voucher"

                End Select
            Case CInt( _
           EnumDocTypes.Sales_Invoice)

                Select Case Lang
                    Case Languages.Arabic

                        Return "فاتورة مبيعات"

                    Case Languages.English

                        Return "Sales Invoice"

                End Select
            Case CInt( _
          EnumDocTypes.Sales_Return)

                Select Case Lang
                    Case Languages.Arabic

                        Return "إذن مرتجع مبيعات"

                    Case Languages.English

                        Return "Sales Return Voucher"

                End Select

            Case CInt( _
          EnumDocTypes.Inner_Transfer)

                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن تحويل مخزنى"
                    Case Languages.English
                        Return "Internal Inventory Transfer"
                End Select

            Case CInt(EnumDocTypes.Raw_Materials_Request_Out_To_Factory)
                Select Case Lang
                    Case Languages.Arabic
                        Return "طلب صرف خامات تشغيل منتج تام"
                    Case Languages.English
                        Return "Raw Materials Out-Request Voucher"
                End Select

            Case CInt(EnumDocTypes.Raw_Materials_Out_to_Factory)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن صرف خامات تشغيل منتج تام"
                    Case Languages.English
                        Return "Raw Materials Out Voucher"
                End Select


            Case CInt(EnumDocTypes.Production_from_Factory_to_Store)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن إضافة إنتاج منتج تام"
                    Case Languages.English
                        Return "Production Voucher"
                End Select

            Case CInt(EnumDocTypes.Accessories_Consumptions_to_factory)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن صرف مستلزمات إنتاج عامة"
                    Case Languages.English
                        Return "Production Supplies Out Voucher"
                End Select


            Case CInt(EnumDocTypes.Items_Out_For_Foreign_Processing)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن صرف تشغيل خارجى"
                    Case Languages.English
                        Return "Items Out for foreign Processing Voucher"
                End Select

            Case CInt(EnumDocTypes.Foreign_Proudction)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن إضافة إنتاج خارجى"
                    Case Languages.English
                        Return "Foreign Proudction Voucher"
                End Select

            Case CInt(EnumDocTypes.Raw_Materials_Starting_Balances)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن تسجيل رصيد خام أول المدة"
                    Case Languages.English
                        Return "Raw Materials Starting Balance Voucher"
                End Select

            Case CInt(EnumDocTypes.Inner_Purchases)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن شراء داخلى"
                    Case Languages.English
                        Return "Internal Purchase Voucher"
                End Select

            Case CInt(EnumDocTypes.Inner_Sales)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن بيـع داخلى"
                    Case Languages.English
                        Return "Internal Sales Voucher"
                End Select

            Case CInt(EnumDocTypes.Importing_SupplierPurchaseInvoice)
                Select Case Lang
                    Case Languages.Arabic
                        Return "فاتورة  مورد نهائية / إستيراد"
                    Case Languages.English
                        Return "Importing Supplier Invoice"
                End Select
            Case CInt(EnumDocTypes.Purchasing_Order)
                Select Case Lang
                    Case Languages.Arabic
                        Return "أمر شراء بضاعة"
                    Case Languages.English
                        Return "Purchase Order Voucher"
                End Select

            Case CInt(EnumDocTypes.Sales_Order)
                Select Case Lang
                    Case Languages.Arabic
                        Return "أمر بيع بضاعة"
                    Case Languages.English
                        Return "Sales Order Voucher"
                End Select


            Case CInt(EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن مرتجع خامات من الإنتاج"
                    Case Languages.English
                        Return "Raw Materials Production Return Voucher"
                End Select


            Case CInt(EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن اضافة توالف إنتــاج"
                    Case Languages.English
                        Return "Damaged Production Voucher"
                End Select

            Case CInt(EnumDocTypes.Service_Purchase_Document)
                Select Case Lang
                    Case Languages.Arabic
                        Return "فاتورة تكلفه خدمات"
                    Case Languages.English
                        Return "Services Cost Invoice"
                End Select
            Case CInt(EnumDocTypes.Items_Conversion_And_Processing_Document)
                Select Case Lang
                    Case Languages.Arabic
                        Return "إذن معالجة و تحويل مخزون"
                    Case Languages.English
                        Return "Conversion and Processing Voucher"
                End Select
            Case CInt(EnumDocTypes.LC_Finalization_Voucher)
                Select Case Lang
                    Case Languages.Arabic
                        Return "مستند إقفال إعتماد مستندى"
                    Case Languages.English
                        Return "LC Finalization Voucher"
                End Select

            Case CInt(EnumDocTypes.SalesOfferRequest)
                Select Case Lang
                    Case Languages.Arabic
                        Return "طلب عرض سعر"
                    Case Languages.English
                        Return "Sales offer Request"
                End Select

            Case CInt(EnumDocTypes.SalesOffer)


                Select Case Lang
                    Case Languages.Arabic
                        Return "عرض سعر"
                    Case Languages.English
                        Return "Sales Proposal"
                End Select


        End Select
        ' Reached for unlisted types or languages; returns the blank custom name read above, or
        ' the initial empty value when none was read.
        Return CN_
    End Function

    ''' <summary>
    ''' Builds a two-column table (name, serial) of the document types offered for selection, in a
    ''' fixed display order, with names from GetDocname so any custom names appear.
    ''' </summary>
    Public Function GetAllDocTypes_DataTable() As DataTable
        ' Rows are added positionally, so the column order name then serial must match the two
        ' values passed to each Rows.Add.
        Dim Rtbl As New DataTable("d")
        With Rtbl.Columns
            .Add("name", Type.GetType("System.String"))
            .Add("serial", Type.GetType("System.Int32"))
        End With

        With Rtbl.Rows

            Dim DType As EnumDocTypes

            DType = EnumDocTypes.Items_In_Doc
            ' The enum value is stored in the Int32 serial column, so a bound control can use
            ' serial as its value and name as its text.
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.Items_Out_Doc
            .Add(GetDocname(DType).ToString, DType)


            DType = EnumDocTypes.Inner_Transfer
            .Add(GetDocname(DType).ToString, DType)


            DType = EnumDocTypes.Items_Conversion_And_Processing_Document
            .Add(GetDocname(DType).ToString, DType)


            DType = EnumDocTypes.Purchasing_Order
            .Add(GetDocname(DType).ToString, DType)


            DType = EnumDocTypes.Purchase_Invoice
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.Inner_Purchases
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.Purchase_Return
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.SalesOfferRequest
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.SalesOffer
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.Sales_Order
            .Add(GetDocname(DType).ToString, DType)


            DType = EnumDocTypes.Sales_Invoice
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.Inner_Sales
            .Add(GetDocname(DType).ToString, DType)

            DType = EnumDocTypes.Sales_Return
            .Add(GetDocname(DType).ToString, DType)

            ' The factory documents are listed only when the industrial module is installed;
            ' Raw_Materials_Request_Out_To_Factory has a name in GetDocname but is never added
            ' here.
            If SoftexSetupKeys.IsModuleInstalled_Industrial Then


                DType = EnumDocTypes.Raw_Materials_Out_to_Factory
                .Add(GetDocname(DType).ToString, DType)


                DType = EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store
                .Add(GetDocname(DType).ToString, DType)


                DType = EnumDocTypes.Production_from_Factory_to_Store
                .Add(GetDocname(DType).ToString, DType)


                DType = EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store
                .Add(GetDocname(DType).ToString, DType)

                DType = EnumDocTypes.Accessories_Consumptions_to_factory
                .Add(GetDocname(DType).ToString, DType)

            End If

            ' The importing invoice appears only with the importing module; other named types such
            ' as LC_Finalization_Voucher and Service_Purchase_Document are not added to this list
            ' at all.
            If SoftexSetupKeys.IsModuleInstalled_Importing Then
                DType = EnumDocTypes.Importing_SupplierPurchaseInvoice
                .Add(GetDocname(DType).ToString, DType)
            End If

            ' Custom document 1 is offered only when its enable key exists in setup; the key's
            ' value itself is not checked.
            If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Enable_CustomDoc_1_OnSystem) Then
                DType = EnumDocTypes.Custom_Doc_1
                .Add(GetDocname(DType).ToString, DType)
            End If
        End With

        Return Rtbl
    End Function

    ''' <summary>
    ''' Maps a status enum to its text in the current language; unknown statuses, or a Lang other
    ''' than Arabic or English, get the shared "not specified" keyword.
    ''' </summary>
    Public Function GetStatusNameEnum(ByVal status_ As EnumStatus) As String
        Select Case status_
            Case EnumStatus.Active
                Select Case Lang
                    Case Languages.Arabic
                        Return "متاح"
                    Case Languages.English
                        Return "Active"
                End Select
            Case EnumStatus.Not_Active
                Select Case Lang
                    Case Languages.Arabic
                        Return "غير متاح"
                    Case Languages.English
                        Return "Not Active"
                End Select
            Case EnumStatus.ShowAll
                Select Case Lang
                    Case Languages.Arabic
                        Return "كل البيانات"
                    Case Languages.English
                        Return "All Data"
                End Select
        End Select
        Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified

    End Function

    ''' <summary>
    ''' Opens the cost centre and activity editor seeded with the current values; CC and Activity
    ''' are overwritten only when the dialog is accepted, and the return value tells the caller
    ''' which case happened.
    ''' </summary>
    Public Function SelectCCAndActivity(ByRef CC As Integer, ByRef Activity As Integer, _
                                        ByVal Title As String, Optional ByVal CCTbl As DataTable = Nothing, Optional ByVal ActivitesTbl As DataTable = Nothing) As Boolean
        Dim accepted As Boolean = False
        Using F As New FrmEditCCAndActivity(CC, Activity, Title, CCTbl, ActivitesTbl)
            F.ShowDialog()
            ' Read once after ShowDialog so the flag and the ByRef updates agree.
            accepted = Not IfCancel
            If Not IfCancel Then
                CC = F.CC
                Activity = F.Activity
            End If
        End Using
        Return accepted
    End Function


    ''' <summary>
    ''' Asks the database server for its current time through dbo.FlatMinute and returns that
    ''' integer, so callers use server time rather than the local clock.
    ''' </summary>
    Public Function GetServerFlatMinute() As Integer
        Using cn As New SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))

            Using cm As New SqlCommand("select dbo.FlatMinute(getdate())", cn)
                Try
                    cn.Open()
                    Dim CurrentMinutes = CType(cm.ExecuteScalar, Integer)
                    cn.Close()
                    Return CurrentMinutes

                Catch ex As Exception
                    ' On any failure the error is logged and control falls off the end of the
                    ' function, so the caller receives 0.
                    LogError(ex.ToString)
                End Try
            End Using
        End Using
    End Function


    ''' <summary>
    ''' Reads the stock policy setup key case-insensitively; only the text "fifo" selects FIFO, and
    ''' every other value falls back to the average-price policy.
    ''' </summary>
    Public Function GetSystemCurrentInventoryPricingPolicy() As SystemEnums.EnumPricingPolicy
        Dim PolicyFromSetup As String = SoftexSetupCode.GetKeyValue("d_stock_policy").ToLower
        If PolicyFromSetup = "fifo" Then Return EnumPricingPolicy.FIFO
        Return EnumPricingPolicy.AVG_Price_Policy
    End Function

    ''' <summary>
    ''' Deletes the locally cached setup keys file and every .dat file in the startup folder, so the
    ''' next read reloads that data from the source.
    ''' </summary>
    Public Sub ClearOfflineCache(Optional ByVal SilentAction As Boolean = False)
        Try
            If File.Exists(Application.StartupPath & "\keysfile.xml") Then File.Delete(Application.StartupPath & "\keysfile.xml")
            ' The .dat files are counted first because Kill raises an error when the wildcard
            ' matches nothing.
            If Directory.GetFiles(Application.StartupPath, "*.dat").Length > 0 Then Kill(Application.StartupPath & "\*.dat")

            ' The confirmation message is shown only for interactive calls; any failure is logged
            ' instead of being raised.
            If Not SilentAction Then Msg("تمت عمليه إعاده التحميل بنجاح . . . ")
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Sums ColName over the rows that match RowFilter, returning 0 when none match or when the
    ''' column or filter cannot be evaluated.
    ''' </summary>
    Public Function ComputeColumnTotal(ByVal tbl As DataTable, ByVal ColName As String, _
                                       ByVal RowFilter As String) As Decimal
        Using DV As New DataView(tbl, RowFilter, "", DataViewRowState.CurrentRows)

            Try
                ' The DataView is used only to count the matching rows; with no match, Compute
                ' would return DBNull, so that case returns 0 directly.
                If DV.Count > 0 Then
                    Return Val(tbl.Compute("sum(" + ColName + ")", RowFilter))
                Else
                    Return 0
                End If

            Catch ex As Exception
                ' A bad column name or filter expression makes Compute throw; that error is
                ' swallowed and reported as a total of 0.
                Return 0
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Picks the connection string for the running host: the web one when under the web
    ''' environment, otherwise the desktop one also used by GetServerFlatMinute.
    ''' </summary>
    Public Function GetConStr() As String
        If WebAccess.Working_Under_WebEnvironment Then Return WebAccess.GetCnStr

        Return StartupRoutines.DB.ExposeDbCnString(1234)

    End Function


    ''' <summary>
    ''' Desktop-only cache behind SharedCoins; it stays Nothing until the first read or an explicit
    ''' set.
    ''' </summary>
    Private _Coins As DataTable = Nothing
    ''' <summary>
    ''' Sends a mail through the MCServices web service and reports its result; any exception during
    ''' the call is logged and reported as False.
    ''' </summary>
    Public Function SendInstantEmail(ByVal ToEmail As String, ByVal Subject As String, ByVal Body As String, ByVal DisplayName As String) As Boolean
        Using MailProc As New MC_Shared.MCServices.Service
            Try
                Return MailProc.SendInstantEmail("YOUR_SERVICE_LOGIN", ToEmail, Subject, Body, DisplayName)
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function


    ''' <summary>
    ''' On the web the coin table is reloaded on every read and the cache is bypassed; on desktop it
    ''' is loaded once and reused, and setting it to Nothing forces a reload on the next read.
    ''' </summary>
    Public Property SharedCoins As DataTable
        Get
            If WebAccess.Working_Under_WebEnvironment Then
                Return OfflineStorageModule.GetCoinsTbl()
            Else
                If IsNothing(_Coins) Then
                    _Coins = OfflineStorageModule.GetCoinsTbl()
                End If
                Return _Coins
            End If

        End Get
        Set(ByVal value As DataTable)
            _Coins = value
        End Set
    End Property

    ''' <summary>
    ''' Coin 0 stands for the local currency and takes its name from LocalCoinName; any other number
    ''' is looked up by serial in the name column of SharedCoins.
    ''' </summary>
    Public ReadOnly Property GetCoinName(ByVal Coin As Integer) As String
        Get
            If Coin = 0 Then Return LocalCoinName
            Return GetDataBySerial(Coin, SharedCoins, "name")
        End Get
    End Property

    Private Temp_LocalCoinName As String
    ''' <summary>
    ''' The name comes from, in order: the localcoinname setup key, a non-blank value set earlier
    ''' through this property, and a default for Lang; a Lang other than Arabic or English gives an
    ''' empty name.
    ''' </summary>
    Public Property LocalCoinName As String
        Get
            If SoftexSetupCode.CheckKey("localcoinname") Then Return SoftexSetupCode.GetKeyValue("localcoinname")

            If Not IsNothing(Temp_LocalCoinName) AndAlso Temp_LocalCoinName.Trim.Length > 0 Then Return Temp_LocalCoinName
            Select Case Lang
                Case Languages.Arabic
                    Return "جنيه مصرى"
                Case Languages.English
                    Return "EGP"
            End Select
            Return ""
        End Get
        Set(value As String)
            ' Only the fallback is stored here; while the setup key exists, reads keep returning
            ' the key's value instead of this one.
            Temp_LocalCoinName = value
        End Set
    End Property

    ''' <summary>
    ''' Applies the shared grid look: binds Tablex's DefaultView when one is given, a fixed narrow
    ''' row header, auto-sized cells and black text.
    ''' </summary>
    Public Sub GetDataGridViewStyle(ByRef Data1 As DataGridView, Optional ByVal Tablex As DataTable = Nothing, _
                                        Optional ByVal MultiSelect As Boolean = True, Optional ByVal FullRowSelect As Boolean = False)
        With Data1

            If Not IsNothing(Tablex) Then .DataSource = Tablex.DefaultView
            .RowHeadersWidth = 15
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .AutoGenerateColumns = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .DefaultCellStyle.ForeColor = Color.Black
            ' Full-row selection is only switched on here, never off; when False the grid keeps
            ' whatever selection mode it already had.
            If FullRowSelect Then .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = MultiSelect
        End With
    End Sub

    ''' <summary>
    ''' This colour pair and the serial pair below feed GetDateCellStyle and GetSerialCellStyle, so
    ''' changing them restyles every grid using those styles.
    ''' </summary>
    Public Function GetDateForeColor() As System.Drawing.Color
        Return Color.White
    End Function

    Public Function GetDateBackColor() As System.Drawing.Color
        Return Color.Gray
    End Function

    Public Function GetSerialForeColor() As System.Drawing.Color
        Return Color.SteelBlue
    End Function

    Public Function GetSerialBackColor() As System.Drawing.Color
        Return Color.White
    End Function

    ''' <summary>
    ''' Returns a new style object on each call, so one grid can change its copy without affecting
    ''' others.
    ''' </summary>
    Public Function GetSerialCellStyle() As DataGridViewCellStyle
        Dim style As New DataGridViewCellStyle()
        With style
            .ForeColor = GetSerialForeColor()
            .BackColor = GetSerialBackColor()
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        Return style
    End Function


    Public Function GetDateCellStyle(Optional ByVal Longdate As Boolean = False) As DataGridViewCellStyle
        Dim style As New DataGridViewCellStyle()
        With style
            .ForeColor = GetDateForeColor()
            .BackColor = GetDateBackColor()
            .Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Long dates show time then date, for example 14:05 2024/01/31; otherwise "d" prints
            ' the short date of the current culture.
            .Format = IIf(Longdate, "HH:mm yyyy/MM/dd", "d")
        End With
        Return style
    End Function

    ''' <summary>
    ''' Builds an image column that shows the shared clip icon in every row; it is named "Clip" so
    ''' callers can find it by name, and it is placed at the given display index.
    ''' </summary>
    Public Function GetClipColumn(ByVal DisplayIndex As Integer, Optional ByVal HeaderText As String = "") As DataGridViewImageColumn
        Dim cll As New DataGridViewImageColumn
        With cll
            .HeaderText = HeaderText
            .Name = "Clip"
            .Image = SharedResources.clip
            .ImageLayout = DataGridViewImageCellLayout.Normal
            .DefaultCellStyle.Padding = New Padding(2)
            .DisplayIndex = DisplayIndex
        End With
        Return cll
    End Function

    ''' <summary>
    ''' Under the web environment the message is raised as an exception and stops the caller; on
    ''' desktop it is only logged and the caller goes on running.
    ''' </summary>
    Public Sub ThrowError(ByVal Str As String)
        If WebAccess.Working_Under_WebEnvironment Then
            Throw New Exception(Str)
        Else
            LogError(Str)
        End If
    End Sub

    ''' <summary>
    ''' Shifts each DateTime in the named column by the setup time-zone offset in hours, for example
    ''' 10:00 with offset 3 becomes 13:00; deleted rows and nulls are skipped.
    ''' </summary>
    Public Sub ShapeDataWithTimeZoneModifier(ByRef TBL_ As DataTable, ByRef ServerNowColumnName_ As String, CallAcceptChanges_ As Boolean)
        Dim ModifiedCounterForAmount As Integer = SoftexSetupKeys.GetTimeZone_Offset_Hours

        ' Both early exits return before the Try, so AcceptChanges is not called when the offset
        ' is 0 or the column is missing.
        If ModifiedCounterForAmount = 0 Then Exit Sub
        If TBL_.Columns.Contains(ServerNowColumnName_) = False Then Exit Sub

        Try
            For Each RW As DataRow In TBL_.Rows
                ' Reading a value from a deleted row throws, so those rows are skipped rather than
                ' shifted.
                If RW.RowState = DataRowState.Deleted Then Continue For
                If IsDBNull(RW(ServerNowColumnName_)) Then Continue For
                RW(ServerNowColumnName_) = CDate(RW(ServerNowColumnName_)).AddHours(ModifiedCounterForAmount)

            Next
        Catch ex As Exception
            LogError(ex.ToString & ":: @MC_shared.SharedFunctions.ShapeDataWithTimeZoneModifier")
        Finally
            ' Runs even after a failed row, so rows shifted before the error are committed as
            ' unchanged data when the flag is set.
            If CallAcceptChanges_ Then TBL_.AcceptChanges()
        End Try

    End Sub
    ''' <summary>
    ''' Same loop as ShapeDataWithTimeZoneModifier, but for a numeric minute column: the offset in
    ''' hours is converted to minutes, so an offset of 2 adds 120 to each value.
    ''' </summary>
    Public Sub ShapeDataWithTimeZoneModifier_X(ByRef TBL_ As DataTable, ByRef ServerNowColumnName_ As String, CallAcceptChanges_ As Boolean)
        Dim ModifiedCounterForAmount As Integer = SoftexSetupKeys.GetTimeZone_Offset_Hours

        If ModifiedCounterForAmount = 0 Then Exit Sub
        If TBL_.Columns.Contains(ServerNowColumnName_) = False Then Exit Sub

        Try
            For Each RW As DataRow In TBL_.Rows
                If RW.RowState = DataRowState.Deleted Then Continue For
                If IsDBNull(RW(ServerNowColumnName_)) Then Continue For
                ' The addition is resolved at run time on the Object value, so the column must
                ' hold numbers rather than dates.
                RW(ServerNowColumnName_) = RW(ServerNowColumnName_) + (ModifiedCounterForAmount * 60)
            Next
        Catch ex As Exception
            LogError(ex.ToString & ":: @MC_shared.SharedFunctions.ShapeDataWithTimeZoneModifier")
        Finally
            If CallAcceptChanges_ Then TBL_.AcceptChanges()
        End Try

    End Sub

    ''' <summary>
    ''' Wraps the characters that a DataView LIKE filter treats specially (*, %, [ and ]) in
    ''' brackets, so a typed name matches them literally.
    ''' </summary>
    Friend Function EscapeLikeValue(ByVal Value As String) As String
        ' The replacement $0 is the whole match, so each special character is bracketed on its
        ' own, for example "50%" becomes "50[%]".
        Return System.Text.RegularExpressions.Regex.Replace(Value, "[\[\]*%]", "[$0]")
    End Function

End Module
