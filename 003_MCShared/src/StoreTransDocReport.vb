' Builds a printable store transaction document from a caller-supplied DataTable. The constructor
' fills the header fields and shows or hides the part number, unit and weight columns from its
' flags and setup keys. It may rewrite item names from remarks and add a computed weight column,
' then loads header, report-footer and page-footer pictures through a local file cache. It finally
' binds the table's DefaultView. GetSortCriteriaList reads the column boxes' visibility and
' bindings as the constructor left them, so it gives meaningful results only after construction.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports System.Drawing
Partial Public Class StoreTransDocReport
    Inherits Telerik.Reporting.Report
    'forprint
    Public Sub New(ByVal HeaderName As String,
                   ByVal TblData As System.Data.DataTable, ByVal MoveDate As Integer, ByVal SideName As String,
                   ByVal ArabicDonameDescription As String, ByVal EnglishDocnameDescription As String,
                   ByVal ShowPartno As Boolean, ByVal DirectionofDocument As SystemEnums.EnumDirection,
                   ByVal ItemSerialColumnName As String,
                   Optional ByVal ClientID As Integer = 0, Optional ByVal ItemRemarkOverrideItemName As Boolean = False)
        'This call is required by the designer.
        InitializeComponent()
        txtheadername.Value = HeaderName
        ' The integer MoveDate is turned into a date by getdate and printed in the current
        ' culture's short date format.
        Me.txtdate.Value = getdate(MoveDate).ToShortDateString
        Me.txtsidename.Value = SideName
        Me.txtdocnamearabic.Value = ArabicDonameDescription
        Me.txtdocnameenglish.Value = EnglishDocnameDescription
        If ShowPartno Then
            ' A leading "=" makes the value a Telerik expression bound to the partno field;
            ' GetSortCriteriaList strips the "=" to recover the column name.
            txtpartno.Value = "=partno"
            txtpartno.Visible = True
            lblpartno.Visible = True
        Else
            txtpartno.Visible = False
            lblpartno.Visible = False
            ' Hidden boxes are also collapsed to zero width, and the description label and box are
            ' docked to fill, so the description takes the space the part number would have used.
            txtpartno.Width = New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Mm)
            lblpartno.Width = New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Mm)
            LBLDescription.Dock = DockStyle.Fill
            txtdescription.Dock = DockStyle.Fill
        End If
        ' When the unit is shown, Spacer grows by the unit label's width; otherwise the unit box
        ' is hidden and its binding cleared.
        If SoftexSetupCode.CheckKey("showunitondocument") Then
            Spacer.Width = Spacer.Width.Add(lblunit.Width)
        Else
            txtunit.Value = ""
            txtunit.Visible = False
            lblunit.Visible = False
        End If

        ' The default ClientID of 0 skips the lookup, leaving the address and phone boxes with
        ' their designer values.
        If ClientID > 0 Then
            Using m_Client As New ClientAccount(ClientID)
                With m_Client.GetQuickInfo_NoExHandling(0)
                    Me.txtaddress.Value = .Address
                    Me.txtphone.Value = .Phone
                End With
            End Using
        End If
        ' This edits the caller's DataTable in place. A remark of "Blue" replaces the item name,
        ' while a remark of only spaces trims to empty and leaves the name as it was.
        If ItemRemarkOverrideItemName Then
            For Each ir As System.Data.DataRow In TblData.Rows
                If ir("remarks").ToString.Trim.Length > 0 Then
                    ir("itemname") = ir("remarks")
                End If
            Next
        End If

        ' A direction other than In_Transaction or Out_Transaction leaves the weight hidden.
        Dim ShowWeightOnDoc As Boolean = False
        If DirectionofDocument = SystemEnums.EnumDirection.In_Transaction Then
            ShowWeightOnDoc = SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.ShowWeightOnStoresTransInDoc)
        ElseIf DirectionofDocument = SystemEnums.EnumDirection.Out_Transaction Then
            ShowWeightOnDoc = SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.ShowWeightOnStoresTransOutDoc)
        End If

        If ShowWeightOnDoc Then
            lblweight.Visible = True
            txtweight.Visible = True
            txttotalweight.Visible = True
            txtweight.Value = "=w"
            txttotalweight.Value = "=sum(w)"
            ' The weight column is computed only when the table lacks a "w" column, so a
            ' caller-supplied "w" is used unchanged. Each row gets the item's Weight times qty,
            ' found through the key in the column named by ItemSerialColumnName; for example, a
            ' weight of 2.5 and a qty of 4 give 10.
            If IsNothing(TblData.Columns("w")) Then
                With TblData
                    .Columns.Add("w", GetType(System.Decimal))
                    For Each dr As System.Data.DataRow In .Rows
                        Using m_item As New ItemAccount(dr(ItemSerialColumnName))
                            dr("w") = m_item.Weight * dr("qty")
                        End Using
                    Next
                    ' This marks the added weights, and any remark-to-name edits made above, as
                    ' unchanged rows of the table.
                    .AcceptChanges()
                End With
            End If
        End If
        Using PicCls As New GenericPic

            ' If the direction matches neither case, ptv keeps its default value for all three
            ' picture lookups.
            Dim ptv As SystemEnums.EnumGenericPicType
            Select Case DirectionofDocument
                Case SystemEnums.EnumDirection.In_Transaction : ptv = SystemEnums.EnumGenericPicType.ManualStoresInRecieptHeader
                Case SystemEnums.EnumDirection.Out_Transaction : ptv = SystemEnums.EnumGenericPicType.ManualStoresOutRecieptHeader
            End Select
            ' An empty name means no picture is configured for this slot, and the else branch
            ' removes the image's space.
            Dim strfileName As String = PicCls.GetGenericPicServerNow(ptv, 0)
            If strfileName.Length > 0 Then
                ' The cache file name replaces path separators and colons in the server name with
                ' dots and appends ptv, so header, footer and page-footer pictures with the same
                ' server name land in different files.
                strfileName = System.Windows.Forms.Application.StartupPath & "\temp\docs\" & strfileName.Replace("\", ".").Replace("/", ".").Replace(":", ".") & ptv
                ' The picture is fetched from the server only when no cached file exists; an
                ' existing file is reused as is.
                If Not IO.File.Exists(strfileName) Then
                    Using mPic As New IO.MemoryStream(PicCls.GetGenericPic(ptv, 0).pic)
                        SoftexEngine.Softex_Library_Variables_and_Routines.WriteMemoryStreamToFile(mPic, strfileName)
                    End Using
                End If
                Using ms As IO.MemoryStream = SoftexEngine.Softex_Library_Variables_and_Routines.GetMemStreamFromFile(strfileName)
                    ' BitmapFromStream copies the image, so the bitmap stays usable after the
                    ' stream is disposed at the end of this Using block.
                    Dim IMG As Bitmap = BitmapFromStream(ms)
                    Dim PicHeight As Integer = IMG.Height
                    ' The displayed height is capped at 200 pixels: a 350-pixel image gets a
                    ' 200-pixel box, and a 120-pixel image keeps 120.
                    If PicHeight > 200 Then PicHeight = 200
                    ' The section first loses the designer height of the image and then gains the
                    ' new height, so the other content in the section keeps its space.
                    pageHeader.Height = pageHeader.Height.Subtract(LogoImage.Height)
                    pageHeader.Height = pageHeader.Height.Add(New Telerik.Reporting.Drawing.Unit(PicHeight, Telerik.Reporting.Drawing.UnitType.Pixel))
                    LogoImage.Height = New Telerik.Reporting.Drawing.Unit(PicHeight, Telerik.Reporting.Drawing.UnitType.Pixel)
                    LogoImage.Value = IMG
                End Using
            Else
                ' The image is hidden and given a 1x1 placeholder bitmap, and the section shrinks
                ' by the image's full height.
                LogoImage.Visible = False
                LogoImage.Value = New Bitmap(1, 1)
                pageHeader.Height = pageHeader.Height.Subtract(LogoImage.Height)
            End If
            ' The report footer picture follows the same fetch, cache, cap and resize steps as the
            ' header picture.
            Select Case DirectionofDocument
                Case SystemEnums.EnumDirection.In_Transaction : ptv = SystemEnums.EnumGenericPicType.ManualStoresInRecieptFooter
                Case SystemEnums.EnumDirection.Out_Transaction : ptv = SystemEnums.EnumGenericPicType.ManualStoresOutRecieptFooter
            End Select
            strfileName = PicCls.GetGenericPicServerNow(ptv, 0)
            If strfileName.Length > 0 Then

                strfileName = System.Windows.Forms.Application.StartupPath & "\temp\docs\" & strfileName.Replace("\", ".").Replace("/", ".").Replace(":", ".") & ptv
                If Not IO.File.Exists(strfileName) Then
                    Using mPic As New IO.MemoryStream(PicCls.GetGenericPic(ptv, 0).pic)
                        SoftexEngine.Softex_Library_Variables_and_Routines.WriteMemoryStreamToFile(mPic, strfileName)
                    End Using
                End If
                Using ms As IO.MemoryStream = SoftexEngine.Softex_Library_Variables_and_Routines.GetMemStreamFromFile(strfileName)
                    Dim IMG As Bitmap = BitmapFromStream(ms)
                    Dim PicHeight As Integer = IMG.Height
                    If PicHeight > 200 Then PicHeight = 200
                    ReportFooterSection.Height = ReportFooterSection.Height.Subtract(ReportFooterImg.Height)
                    ReportFooterSection.Height = ReportFooterSection.Height.Add(New Telerik.Reporting.Drawing.Unit(PicHeight, Telerik.Reporting.Drawing.UnitType.Pixel))
                    ReportFooterImg.Height = New Telerik.Reporting.Drawing.Unit(PicHeight, Telerik.Reporting.Drawing.UnitType.Pixel)
                    ReportFooterImg.Value = IMG
                End Using
            Else
                ReportFooterImg.Visible = False
                ReportFooterImg.Value = New Bitmap(1, 1)
                ReportFooterSection.Height = ReportFooterSection.Height.Subtract(ReportFooterImg.Height)
            End If
            ' The page footer picture goes through the same steps once more, resizing
            ' PageFooterSection.
            Select Case DirectionofDocument
                Case SystemEnums.EnumDirection.In_Transaction : ptv = SystemEnums.EnumGenericPicType.ManualStoresInRecieptPageFooter
                Case SystemEnums.EnumDirection.Out_Transaction : ptv = SystemEnums.EnumGenericPicType.ManualStoresOutRecieptPageFooter
            End Select
            strfileName = PicCls.GetGenericPicServerNow(ptv, 0)
            If strfileName.Length > 0 Then

                strfileName = System.Windows.Forms.Application.StartupPath & "\temp\docs\" & strfileName.Replace("\", ".").Replace("/", ".").Replace(":", ".") & ptv
                If Not IO.File.Exists(strfileName) Then
                    Using mPic As New IO.MemoryStream(PicCls.GetGenericPic(ptv, 0).pic)
                        SoftexEngine.Softex_Library_Variables_and_Routines.WriteMemoryStreamToFile(mPic, strfileName)
                    End Using
                End If
                Using ms As IO.MemoryStream = SoftexEngine.Softex_Library_Variables_and_Routines.GetMemStreamFromFile(strfileName)
                    Dim IMG As Bitmap = BitmapFromStream(ms)
                    Dim PicHeight As Integer = IMG.Height
                    If PicHeight > 200 Then PicHeight = 200
                    PageFooterSection.Height = PageFooterSection.Height.Subtract(PageFooterImage.Height)
                    PageFooterSection.Height = PageFooterSection.Height.Add(New Telerik.Reporting.Drawing.Unit(PicHeight, Telerik.Reporting.Drawing.UnitType.Pixel))
                    PageFooterImage.Height = New Telerik.Reporting.Drawing.Unit(PicHeight, Telerik.Reporting.Drawing.UnitType.Pixel)
                    PageFooterImage.Value = IMG
                End Using
            Else
                PageFooterImage.Visible = False
                PageFooterImage.Value = New Bitmap(1, 1)
                PageFooterSection.Height = PageFooterSection.Height.Subtract(PageFooterImage.Height)
            End If
        End Using
        ' Binding the DefaultView rather than the table means any sort or filter later set on the
        ' view applies to the printed rows.
        Me.DataSource = TblData.DefaultView
    End Sub
    ''' <summary>
    ''' Returns label and column pairs in a fixed order: entry serial if requested, then part
    ''' number, code, description, weight, quantity and unit. Only boxes that are visible and have a
    ''' non-empty binding are included. Removing "=" turns a binding into a field name, so "=partno"
    ''' gives "partno" and "=w" gives "w".
    ''' </summary>
    Public Function GetSortCriteriaList(Optional ByVal AddSerialColumnWithinList As Boolean = False) As List(Of SoftexEngine.SoftexCTLS2.ListItem)
        GetSortCriteriaList = New List(Of SoftexEngine.SoftexCTLS2.ListItem)
        If AddSerialColumnWithinList Then
            ' The entry-order choice sorts on the serial column, which the table is expected to
            ' contain.
            GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem("ترتيب الإدخال", "serial"))
        End If
        With txtpartno
            ' With weight hidden and unit cleared by the constructor, these checks leave those
            ' columns out of the list.
            If .Visible And .Value.ToString.Length > 0 Then
                GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem(lblpartno.Value, .Value.Replace("=", "")))
            End If
        End With
        With txtcode
            If .Visible And .Value.ToString.Length > 0 Then
                GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem(lblcode.Value, .Value.Replace("=", "")))
            End If
        End With
        With txtdescription
            If .Visible And .Value.ToString.Length > 0 Then
                GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem(LBLDescription.Value, .Value.Replace("=", "")))
            End If
        End With
        With txtweight
            If .Visible And .Value.ToString.Length > 0 Then
                GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem(lblweight.Value, .Value.Replace("=", "")))
            End If
        End With
        With txtqty
            If .Visible And .Value.ToString.Length > 0 Then
                GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem(lblqty.Value, .Value.Replace("=", "")))
            End If
        End With
        With txtunit
            If .Visible And .Value.ToString.Length > 0 Then
                GetSortCriteriaList.Add(New SoftexEngine.SoftexCTLS2.ListItem(lblunit.Value, .Value.Replace("=", "")))
            End If
        End With
    End Function

    ''' <summary>
    ''' Copies the picture in the stream into a new Bitmap and disposes the decoded image, so
    ''' only the copy holds graphics handles.
    ''' </summary>
    Private Shared Function BitmapFromStream(ByVal ms As IO.Stream) As Bitmap
        ' The decoded image is disposed when the block ends, so only the returned copy stays in
        ' use and it does not depend on the stream.
        Using srcImg As Image = Image.FromStream(ms)
            Return New Bitmap(srcImg)
        End Using
    End Function
End Class
