' Lets the user pick one voucher (document) from a filtered list and hands its serial, code, type,
' counterparty, salesman and store back to the caller through read-only properties. The
' constructor fixes the filter mode, translates the form and fills the voucher-type combo. The
' filter buttons validate the inputs, build column and criteria lists for DocumentsView_DAO and
' bind the enriched result to the grid. Clicking a row's select link copies that row into the
' _Selected* fields, sets UserStr and IfCancel, and hides the form so the caller can read the
' properties afterwards. TranslateForm must run before LoadDocTypes, because the group headings
' read their text from Re.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Data_Handling_Modules
Imports SoftexDAO
Imports SoftexEngine

Public Class FrmPickDoc
#Region "Translation"
    ''' <summary>
    ''' Created in TranslateForm and later read by GetVType_TitleString. Any call before
    ''' TranslateForm finds it Nothing.
    ''' </summary>
    Private Re As SoftexLangEngine.ResourcesEngine
    ''' <summary>
    ''' Keys for the message texts used as group headings in the voucher-type combo. Each member has
    ''' an English and an Arabic text registered in TranslateForm.
    ''' </summary>
    Protected Enum EnumMsgs_and_Fields
        VType_GeneralInOutVouchers
        VType_Purchasing
        VType_Sales
        VType_Production
        VType_ForiegnProduction
        VType_InternalSalesandPurchases
        VType_SalesOffersRequests_and_Offers
        Vtype_Purchasing_Sales_Orders
        VType_OtherVoucherTypes
    End Enum


    ''' <summary>
    ''' Builds a resource set keyed by the form name and the executing assembly's name and version.
    ''' It then mirrors the texts onto the form's controls and ToolTip1.
    ''' </summary>
    Protected Sub TranslateForm()
        Re = New SoftexLangEngine.ResourcesEngine(Me.Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)

        ' Texts are registered only when StartBuild returns True. Re is still used for GetText
        ' afterwards either way.
        If Re.StartBuild = True Then
            Select Case Lang
                Case SoftexEngine.Languages.English
                    Re.BuildText(lbltitle.Name, SoftexLangEngine.ResourcesEngine.TextType.Common_Phrase, "Please Select Voucher", "")
                    Re.BuildText(chkbydate.Name, SoftexLangEngine.ResourcesEngine.TextType.Common_Phrase, "Sort by date", "")
                    Re.BuildText(chkbycode.Name, SoftexLangEngine.ResourcesEngine.TextType.Common_Phrase, "Sort by No.", "")
                    Re.BuildText(BtnFilterByCode.Name, SoftexLangEngine.ResourcesEngine.TextType.Common_Phrase, "Filter by No.", "")
                    Re.BuildText(BtnFilterByDate.Name, SoftexLangEngine.ResourcesEngine.TextType.Common_Phrase, "Filter by Date", "")

                    Re.BuildText(EnumMsgs_and_Fields.VType_GeneralInOutVouchers, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "General In / Out Transactions", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_Purchasing, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Purchasing Transactions", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_Sales, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Sales Transactions", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_Production, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "In-house Production Vouchers", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_ForiegnProduction, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Outsource / Foriegn Production Vouchers", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_InternalSalesandPurchases, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Internal Purchases/Sales Vouchers", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_SalesOffersRequests_and_Offers, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Sales Offers Requests / Proposals", "")
                    Re.BuildText(EnumMsgs_and_Fields.Vtype_Purchasing_Sales_Orders, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Purchasing / Sales Orders", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_OtherVoucherTypes, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "Other Misc. Vouchers", "")

                ' This branch registers only the heading messages, not the label, checkbox or
                ' button captions that the English branch sets.
                Case SoftexEngine.Languages.Arabic

                    Re.BuildText(EnumMsgs_and_Fields.VType_GeneralInOutVouchers, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "حركات صرف و إضافة عامة", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_Purchasing, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "حركة مشتريــــات", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_Sales, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "حركة مبيعــــات", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_Production, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "الإنتاج و التشغيل", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_ForiegnProduction, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "حركة تشغيل خارجى", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_InternalSalesandPurchases, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "بيع/شراء داخلـى", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_SalesOffersRequests_and_Offers, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "طلبات / عروض الأسعار", "")
                    Re.BuildText(EnumMsgs_and_Fields.Vtype_Purchasing_Sales_Orders, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "أوامر شراء / بيـع", "")
                    Re.BuildText(EnumMsgs_and_Fields.VType_OtherVoucherTypes, SoftexLangEngine.ResourcesEngine.TextType.Msgs, "حركـات أخــــرى", "")

            End Select

            ' Closes the build that StartBuild opened. It runs only inside the If, so it is
            ' skipped when no build was started.
            Re.EndBuild()
        End If


        ' The Mirror object is scoped by Using, so it is disposed as soon as the texts have been
        ' applied.
        Using mr As New SoftexLangEngine.Mirror(Me.Name, Languages.Arabic, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
            mr.MirrorText(Me, ToolTip1, Nothing, Nothing, Nothing)
        End Using
    End Sub

    ''' <summary>
    ''' Wraps the translated heading in dashes. In English, VType_Sales gives "--------- Sales
    ''' Transactions ----------". Requires Re to be set already.
    ''' </summary>
    Private Function GetVType_TitleString(ByVal _Vtype As EnumMsgs_and_Fields) As String
        Return "--------- " & Re.GetText(_Vtype, SoftexLangEngine.ResourcesEngine.TextType.Msgs) & " ----------"
    End Function
#End Region

#Region "Variables"
    ''' <summary>
    ''' Initialised with the field, so the DAO exists before the constructor body runs. It uses the
    ''' global ConnStr and DBName values at that moment.
    ''' </summary>
    Dim DAO As New MC_Shared.DocumentsView_DAO(ConnStr, DBName)
    ''' <summary>
    ''' Set only by a grid pick. Stays 0 if the form closes without a selection.
    ''' </summary>
    Private _SelectedDocSerial As Integer = 0
    Private _SelectedDocCode As Integer = 0
    ''' <summary>
    ''' A DBNull salesman in the picked row is stored as 0, so 0 means either no pick or no
    ''' salesman.
    ''' </summary>
    Private _SelectedSalesMan As Integer = 0
    Private _SelectedDocSideCode As Integer = 0
    ''' <summary>
    ''' Despite the note, this is also reassigned by every successful validation in
    ''' LoadData_WithExceptionHandling, even if the user never picks a row.
    ''' </summary>
    Private _SelectedDocType As Integer = -1  'Will change only when picking 1 doc
    Private SpecificDocumentType As Int32 = -1   'Will load specificdoc only if document type is available
    Private SpecificSideCode As Int32 = 0  'Will be used to show documents related to specific client
    ''' <summary>
    ''' Adds the UnpaidAmount column to the query and the grid.
    ''' </summary>
    Private ShowUnPaid As Boolean = False
    ''' <summary>
    ''' Controls both the Net query column and the net grid column, so the two stay in step.
    ''' </summary>
    Private ShowDocumentValue As Boolean = True
#End Region


#Region "New"
    ''' <summary>
    ''' All arguments are optional. With the defaults, every viewable type is offered, all sides and
    ''' stores are shown, values are shown and unpaid amounts are hidden.
    ''' </summary>
    Public Sub New(Optional ByVal DocumentTypetoSelect_ As Int32 = -1, Optional ByVal Title_ As String = "", Optional ByVal SpecificSideCode_ As Int32 = 0, Optional ByVal ShowUnPaid_ As Boolean = False, Optional ByVal ShowDocumentValue_ As Boolean = True, Optional ByVal StoresCache_ As DataTable = Nothing)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()


        SpecificDocumentType = DocumentTypetoSelect_  'If This is -1 it will enable user to enter docs of all types
        SpecificSideCode = SpecificSideCode_       'If This is 0 it will show all docs
        ' With a fixed side the side picker is hidden, because the SpecificSideCode criterion
        ' already limits the query.
        If SpecificSideCode > 0 Then txtsidename.Hide()


        ShowUnPaid = ShowUnPaid_
        ShowDocumentValue = ShowDocumentValue_

        ' A caller-supplied stores table is handed to Getstores(False), so the store list and the
        ' storename lookups use it instead of loading their own.
        If IsNothing(StoresCache_) = False Then
            Getstores(False) = StoresCache_
        End If


        ' Must precede LoadDocTypes, which reads heading texts from Re.
        TranslateForm()
        ' Applied after TranslateForm so the caller's title is the last text set on the label.
        ' Blank or whitespace-only titles keep the translated one.
        If Title_.Trim.Length > 0 Then lbltitle.Text = Title_

        ' Runs in the constructor, before Load, so the combo is filled before FrmDocs_Load selects
        ' it.
        LoadDocTypes()

    End Sub

    ''' <summary>
    ''' In the all-types mode, each group heading is added with key -1 whatever the user's
    ''' permissions. Each voucher type is added under its own key only when UserCanView allows it,
    ''' so a heading can appear with nothing beneath it.
    ''' </summary>
    Private Sub LoadDocTypes()
        If SpecificDocumentType = -1 Then
            'If No specific document is required, then show different types 
            With txtdoctype
                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_GeneralInOutVouchers), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Items_In_Doc) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Items_In_Doc, True), SystemEnums.EnumDocTypes.Items_In_Doc)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Items_Out_Doc) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Items_Out_Doc, True), SystemEnums.EnumDocTypes.Items_Out_Doc)
                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_Purchasing), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Purchase_Invoice) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Purchase_Invoice, True), SystemEnums.EnumDocTypes.Purchase_Invoice)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Purchase_Return) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Purchase_Return, True), SystemEnums.EnumDocTypes.Purchase_Return)
                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_Sales), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Sales_Invoice) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Invoice, True), SystemEnums.EnumDocTypes.Sales_Invoice)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Sales_Return) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Return, True), SystemEnums.EnumDocTypes.Sales_Return)

                ' The in-house production and outsource groups are offered only when the
                ' Industrial module is installed.
                If SoftexSetupKeys.IsModuleInstalled_Industrial = True Then
                    .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_Production), -1)
                    If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory, True), SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory)
                    If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Production_from_Factory_to_Store) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Production_from_Factory_to_Store, True), SystemEnums.EnumDocTypes.Production_from_Factory_to_Store)
                    If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory, True), SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory)

                    .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_ForiegnProduction), -1)
                    If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station, True), SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station)
                    If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Material_In_From_Outer_Station) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Material_In_From_Outer_Station, True), SystemEnums.EnumDocTypes.Material_In_From_Outer_Station)
                    If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Outer_Station_Starting_Balance) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Outer_Station_Starting_Balance, True), SystemEnums.EnumDocTypes.Outer_Station_Starting_Balance)

                End If


                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_InternalSalesandPurchases), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Inner_Purchases) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Inner_Purchases, True), SystemEnums.EnumDocTypes.Inner_Purchases)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Inner_Sales) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Inner_Sales, True), SystemEnums.EnumDocTypes.Inner_Sales)

                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_SalesOffersRequests_and_Offers), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.SalesOfferRequest) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.SalesOfferRequest, True), SystemEnums.EnumDocTypes.SalesOfferRequest)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.SalesOffer) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.SalesOffer, True), SystemEnums.EnumDocTypes.SalesOffer)

                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.Vtype_Purchasing_Sales_Orders), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Purchasing_Order) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Purchasing_Order, True), SystemEnums.EnumDocTypes.Purchasing_Order)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Sales_Order) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Order, True), SystemEnums.EnumDocTypes.Sales_Order)

                .AddItem(GetVType_TitleString(EnumMsgs_and_Fields.VType_OtherVoucherTypes), -1)
                If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(SystemEnums.EnumDocTypes.Inner_Transfer) = True Then .AddItem(SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Inner_Transfer, True), SystemEnums.EnumDocTypes.Inner_Transfer)

            End With
        Else
            'This is possible only when loading a new document form where a specific type must be processed only 
            txtdoctype.AddItem(SharedFunctions.GetDocname(SpecificDocumentType, True), SpecificDocumentType)
            ' Locks the combo on the only entry, so the user cannot switch to another type.
            txtdoctype.LockOnKey(SpecificDocumentType)

        End If
    End Sub
#End Region

#Region "Form Events"
    Private Sub FrmDocs_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Users with branch code 0 get an extra all-stores entry with key 0, meaning no store
        ' filter. Branch users get only the real stores and must pick one, as ValidateME enforces.
        If StartupRoutines.UserBranchCode = 0 Then txtstore.LoadData(Getstores(False).DefaultView, MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllStores(), 0) Else txtstore.LoadData(Getstores(False).DefaultView)
        txtdoctype.Select()
    End Sub
#End Region

#Region "Code to be called from outside"
    ''' <summary>
    ''' Along with the other Selected* properties, this is meant to be read after the form hides
    ''' from a grid pick. Before that, it returns the field's initial value.
    ''' </summary>
    Public ReadOnly Property SelectedDocSerial() As Int32
        Get
            Return _SelectedDocSerial
        End Get
    End Property
    Public ReadOnly Property SelectedDocCode() As Int32
        Get
            Return _SelectedDocCode
        End Get
    End Property
    ''' <summary>
    ''' The getter returns the type of the last load, not the value last set. The setter only moves
    ''' the combo and tags it with "save". _SelectedDocType changes at the next load.
    ''' </summary>
    Public Property SelectedDocType() As Int32
        Get
            Return _SelectedDocType
        End Get
        Set(ByVal value As Integer)
            txtdoctype.LockOnKey(value)

            txtdoctype.Tag = "save"
        End Set
    End Property
    Public ReadOnly Property SelectedDocSideCode() As Int32
        Get
            Return _SelectedDocSideCode
        End Get
    End Property
    ''' <summary>
    ''' Read live from the store combo rather than from the picked row. It returns whatever store is
    ''' selected when the property is read.
    ''' </summary>
    Public ReadOnly Property SelectedStoreCode() As Int32
        Get
            Return txtstore.GetCodex
        End Get
    End Property
    ''' <summary>
    ''' Combines the type name with the code. For type -1 and code 0 before any pick, the code part
    ''' is ": 0".
    ''' </summary>
    Public ReadOnly Property SelectedDocName() As String
        Get
            Return SharedFunctions.GetDocname(SelectedDocType, True) & ": " & SelectedDocCode
        End Get
    End Property
    Public ReadOnly Property SelectedSalesManCode() As Int32
        Get
            Return _SelectedSalesMan
        End Get
    End Property

#End Region

#Region "Handlers"

    Private Sub BtnFilterByCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFilterByCode.Click
        If ValidateME() = True Then
            ' Only one range filter is used per load. Here the code range comes from Startx and
            ' Endx, read after Get2No returns True, and the date filter is Nothing.
            If Get2No("Please select Interval", 0, 0) = True Then
                LoadData_WithExceptionHandling(Nothing, New DataStructures.ObjRangeFilter(True, Startx, Endx))
            End If
        End If

    End Sub
    Private Sub BtnFilterByDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFilterByDate.Click
        If ValidateME() = True Then
            If Get2Date(False) Then
                ' The date-range twin of the handler above. Startx and Endx fill the date filter,
                ' and the code filter stays Nothing.
                LoadData_WithExceptionHandling(New DataStructures.ObjRangeFilter(True, Startx, Endx), Nothing)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The checks run in order and stop at the first failure, after showing its message through
    ''' Connerror. The store check uses And, so both sides are evaluated. It requires a store only
    ''' for users whose branch code is not 0.
    ''' </summary>
    Private Function ValidateME() As Boolean
        If StartupRoutines.UserBranchCode <> 0 And txtstore.GetCodex = 0 Then
            Connerror(MC_SharedTranslation.MC_Translation.Validation_CommonErrors.PleaseSelectStore())
            Return False
        End If
        ' The permission check runs on the current combo key before the empty-selection check. A
        ' selected heading has key -1.
        If MC_Shared.MCSecurity.Documents.Document_Security.UserCanView(CType(txtdoctype.GetCodex, Global.MC_Shared.SystemEnums.EnumDocTypes)) = False Then
            Connerror(MC_SharedTranslation.MC_Translation.UserSecurityErrors.CurrentUserDoesNotHavePermissionToWatchThisVoucherType())
            Return False
        End If
        If txtdoctype.SelectedIndex = -1 Then
            Connerror(MC_SharedTranslation.MC_Translation.Validation_CommonErrors.PleaseSelectVoucherType())
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Validates again, so every caller goes through the same checks as the buttons. Either filter
    ''' may be Nothing or disabled, and is then skipped.
    ''' </summary>
    Private Sub LoadData_WithExceptionHandling(Optional ByVal _DateFilter As DataStructures.ObjRangeFilter = Nothing, Optional ByVal _CodeFilter As DataStructures.ObjRangeFilter = Nothing)
        If ValidateME() = True Then
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The columns requested from the view. Serial, Code, Sidecode and Salesman are
                ' needed by the row pick, and the rest feed the grid.
                Dim ColumnsList As New List(Of DocumentsView_DAO.EnumColumns)
                Dim CriteriaList As New List(Of DocumentsView_DAO.Criteria)

                With ColumnsList
                    .Add(DocumentsView_DAO.EnumColumns.Serial)
                    .Add(DocumentsView_DAO.EnumColumns.Code)
                    .Add(DocumentsView_DAO.EnumColumns.Sidecode)
                    .Add(DocumentsView_DAO.EnumColumns.Movetext)
                    .Add(DocumentsView_DAO.EnumColumns.Movedate)
                    .Add(DocumentsView_DAO.EnumColumns.Store)
                    .Add(DocumentsView_DAO.EnumColumns.Remarks)
                    .Add(DocumentsView_DAO.EnumColumns.Salesman)
                    If ShowDocumentValue = True Then .Add(DocumentsView_DAO.EnumColumns.Net)
                    If ShowUnPaid = True Then .Add(DocumentsView_DAO.EnumColumns.UnpaidAmount)
                End With


                ' Recorded before the query runs, so it holds the new type even if the query then
                ' throws.
                _SelectedDocType = txtdoctype.GetCodex

                With CriteriaList
                    ' The document-type condition is always added. The conditions below are all
                    ' combined with And and no brackets.
                    .Add(New DocumentsView_DAO.Criteria(DocumentsView_DAO.EnumColumns.Doctype, SoftexDAO.EnumDataType.Int, txtdoctype.GetCodex, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    ' The side picker's key 0 means all sides, so no condition is added for it.
                    If txtsidename.GetCodex <> 0 Then .Add(New DocumentsView_DAO.Criteria(DocumentsView_DAO.EnumColumns.Sidecode, SoftexDAO.EnumDataType.Int, txtsidename.GetCodex, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    ' When both this and the picker condition are present, both must match.
                    If SpecificSideCode <> 0 Then .Add(New DocumentsView_DAO.Criteria(DocumentsView_DAO.EnumColumns.Sidecode, SoftexDAO.EnumDataType.Int, SpecificSideCode, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))

                    If txtstore.GetCodex <> 0 Then .Add(New DocumentsView_DAO.Criteria(DocumentsView_DAO.EnumColumns.Store, SoftexDAO.EnumDataType.Int, txtstore.GetCodex, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))

                    If IsNothing(_DateFilter) = False Then
                        ' Between uses the filter's FromValue and ToValue as the two ends of the
                        ' date range.
                        If _DateFilter.Enabled = True Then .Add(New DocumentsView_DAO.Criteria(DocumentsView_DAO.EnumColumns.Movedate, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, _DateFilter.FromValue, _DateFilter.ToValue), SoftexDAO.EnumOperation.Between, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    End If
                    If IsNothing(_CodeFilter) = False Then
                        If _CodeFilter.Enabled = True Then .Add(New DocumentsView_DAO.Criteria(DocumentsView_DAO.EnumColumns.Code, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, _CodeFilter.FromValue, _CodeFilter.ToValue), SoftexDAO.EnumOperation.Between, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    End If


                End With


                ' Only the first table of the returned set is used.
                Dim DD As DataTable = DAO.GetDataTable(ColumnsList, CriteriaList, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                With DD.Columns
                    ' Two display-only columns are added after the query, and each row is filled
                    ' in the loop below.
                    .Add("docdate", GetType(DateTime))
                    .Add("storename", GetType(String))

                End With
                Dim R As DataRow
                For Each R In DD.Rows
                    ' Assigning the short-date string to the DateTime column keeps the date
                    ' without its time part.
                    R.Item("docdate") = getdate(R.Item("movedate")).ToShortDateString
                    ' The store name is looked up by the row's store serial in the cached stores
                    ' table.
                    R.Item("storename") = GetDataBySerial(R.Item("store"), Getstores(False), "name")
                Next
                ' Marks the filled-in rows as unchanged, so the added values are not held as
                ' pending edits.
                DD.AcceptChanges()
                ' If both boxes are checked, the date sort wins because it is assigned second. If
                ' neither is checked, the view keeps the query's order.
                If chkbycode.Checked = True Then DD.DefaultView.Sort = "code"
                If chkbydate.Checked = True Then DD.DefaultView.Sort = "movedate"

                StyleGrid(DD.DefaultView)

            Catch ex As Exception
                ' Failures are logged with the method name and the grid keeps its previous source.
                ' The Finally block still restores the cursor.
                LogError(ex.ToString & " :: FrmPickDoc.LoadData_WithExceptionHandling")
                Connerror("")
            Finally
                Me.Cursor = Cursors.Arrow
            End Try
        End If

    End Sub

    ''' <summary>
    ''' With AutoGenerateColumns off, only the columns added here appear. Each is bound by setting
    ''' DataPropertyName to its own name, so these names must match the table's column names.
    ''' </summary>
    Private Sub StyleGrid(ByVal _Dview As DataView)
        With Grd
            .AutoGenerateColumns = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .DefaultCellStyle.ForeColor = Color.Black
            .RowHeadersVisible = False

            With .Columns
                ' Clearing first means repeated loads rebuild the columns instead of stacking
                ' duplicates.
                .Clear()
                Dim CC As New SoftexEngine.GridStyleCounter
                Dim LinkCol As New DataGridViewLinkColumn
                ' The column is added before its text is set (Mono's link column repaints its grid
                ' when the text changes, and has none until it is added).
                .Add(LinkCol)
                With LinkCol
                    .Name = "btnselect"
                    .Text = MC_SharedTranslation.MC_Translation.ButtonFaces.SelectVoucher()
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .DisplayIndex = CC.index

                    ' Every row shows the same column Text as its link instead of a cell value.
                    ' This is the link Grid1_CellContentClick looks for by the name btnselect.
                    .UseColumnTextForLinkValue = True

                    .HeaderText = ""
                    .DefaultCellStyle.Padding = New Padding(2)
                End With


                .Add("code", MC_SharedTranslation.MC_Translation.Fields_Common_use.VoucherNo())
                With .Item("code")
                    .DisplayIndex = CC.index
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    .DefaultCellStyle.BackColor = Color.SteelBlue
                    .DefaultCellStyle.ForeColor = Color.White
                    ' Binds to the table's code column, the same column the sort and the row pick
                    ' use.
                    .DataPropertyName = .Name
                End With

                .Add("docdate", MC_SharedTranslation.MC_Translation.Fields_Common_use.DateField())
                With .Item("docdate")
                    .DisplayIndex = CC.index
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    ' Binds to the added docdate column and shows it as day/month/year whatever
                    ' the display culture.
                    .DefaultCellStyle.Format = "dd/MM/yyyy"
                    .DataPropertyName = .Name
                End With
                .Add("storename", MC_Shared.MC_Translation.Fields_Common_Use.StoreName())
                With .Item("storename")
                    .DisplayIndex = CC.index
                    .DataPropertyName = .Name
                End With
                .Add("movetext", MC_SharedTranslation.MC_Translation.Fields_Common_use.Movetext())
                With .Item("movetext")
                    .DisplayIndex = CC.index
                    .DataPropertyName = .Name
                End With

                If ShowDocumentValue = True Then
                    ' Added only when ShowDocumentValue is True, matching the Net column requested
                    ' in the query.
                    .Add("net", MC_SharedTranslation.MC_Translation.Fields_Common_use.NetValue())
                    With .Item("net")
                        .DisplayIndex = CC.index
                        .DataPropertyName = .Name
                        .DefaultCellStyle.ForeColor = Color.Blue
                        ' Digit grouping with two decimals. For example, 1234.5 shows as 1,234.50.
                        .DefaultCellStyle.Format = "##,##.00"

                    End With
                End If

                If ShowUnPaid = True Then
                    ' Added only when ShowUnPaid is True, matching the UnpaidAmount column
                    ' requested in the query.
                    .Add("UnpaidAmount", MC_SharedTranslation.MC_Translation.Fields_Common_use.UnPaid())
                    With .Item("UnpaidAmount")
                        .DisplayIndex = CC.index
                        .DataPropertyName = .Name
                        .DefaultCellStyle.ForeColor = Color.Red
                        .DefaultCellStyle.Format = "##,##.00"

                    End With
                End If

                .Add("remarks", MC_SharedTranslation.MC_Translation.Fields_Common_use.Remarks())
                With .Item("remarks")
                    .DisplayIndex = CC.index
                    .DataPropertyName = .Name
                    .DefaultCellStyle.ForeColor = Color.DarkGray
                    ' Fill makes remarks take whatever width the auto-sized columns leave over.
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End With
            End With

            ' The source is set last, after every bound column exists.
            .DataSource = _Dview

        End With

    End Sub

    ''' <summary>
    ''' Reacts only to the select link, and only while the combo's key is not -1, the key of
    ''' headings.
    ''' </summary>
    Private Sub Grid1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Grd.CellContentClick
        Dim colname As String = Grd.Columns(e.ColumnIndex).Name
        If colname = "btnselect" AndAlso txtdoctype.GetCodex <> -1 Then
            Dim DR As DataRow
            Try
                ' Maps the grid row back to its DataRow, so the values come from the bound table
                ' rather than from displayed text.
                DR = GetDataRowByGridRowIndex(Grd, e.RowIndex)

                ' Each of these fields is converted to Integer. A DBNull in salesman or sidecode
                ' is returned as 0.
                _SelectedDocSerial = DR.Item("serial")
                _SelectedDocCode = DR.Item("code")
                _SelectedSalesMan = If(IsDBNull(DR.Item("salesman")), 0, CInt(DR.Item("salesman")))
                _SelectedDocSideCode = If(IsDBNull(DR.Item("sidecode")), 0, CInt(DR.Item("sidecode")))
                ' Joins the combo text and the code with a space. For "Sales Invoice" and code 15
                ' this gives "Sales Invoice 15".
                UserStr = txtdoctype.Text & " " & DR.Item("code")
                IfCancel = False
                ' Hides rather than disposes, so the caller can still read the Selected*
                ' properties afterwards.
                Me.Hide()
            Catch ex As Exception
                ' A failing row only logs. IfCancel is not cleared and the form stays visible.
                LogError(ex.ToString)
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Handles changes to both the store and the type. The old grid is dropped so a row listed
    ''' under the previous choice cannot be picked under the new one. The side picker is reset to
    ''' its all-data text.
    ''' </summary>
    Private Sub txtdoctype_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtstore.SelectedIndexChanged, txtdoctype.SelectedIndexChanged
        Grd.DataSource = Nothing
        txtsidename.ClearAll()
        txtsidename.Text = MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllData()
    End Sub

    ''' <summary>
    ''' Loads the side list lazily on first entry and only after a voucher type is chosen, because
    ''' the list depends on the type.
    ''' </summary>
    Private Sub txtsidename_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsidename.Enter
        Me.Cursor = Cursors.WaitCursor
        Try
            If txtsidename.IsListLoaded = False Then
                If txtdoctype.SelectedIndex <> -1 Then
                    Select Case txtdoctype.GetCodex
                        ' These codes load active clients and the next case loads active
                        ' suppliers, both filtered by status=1 with key 0 for all data. Any other
                        ' code loads no list.
                        Case 4, 5, 8, 41
                            txtsidename.LoadData(GetClients(False).DefaultView, "status=" & 1, MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllData, 0)
                        Case 2, 3, 7, 40
                            txtsidename.LoadData(GetSuppliers(False).DefaultView, "status=" & 1, MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllData, 0)
                    End Select
                    ' Starts on key 0, which adds no side condition to the next load.
                    txtsidename.LockOnKey(0)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged with the method name and reported through Connerror. The Finally
            ' block still restores the cursor.
            LogError(ex.ToString & " :: @FrmPickDoc.txtsidename_Enter")
            Connerror("")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

#End Region
End Class
