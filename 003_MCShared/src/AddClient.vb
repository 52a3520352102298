' Collects a new client's details on a Windows form, checks them, and inserts the client inside
' one SQL transaction, optionally linking it to a sales route in that same transaction. The
' constructors chain to the parameterless one, then lock fields when a default accounting code,
' POS user or branch is supplied. Load then sets the start date and applies the branch lock.
' Pick-list controls fill their lists only on first Enter, and the area list is filtered by the
' chosen city. SaveData runs ValidateMe, writes through ClientAccount.AddNewClientInTrans and
' RouteClients_DAO, and stores the new serial in Startx, which NewAdded_ClientSerial exposes.
Option Infer On
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.SoftexCTLS2
Imports System.Windows.Forms
Imports SoftexLangEngine

Partial Public Class AddClient
    Inherits AddBase

#Region " Constructor "
    ''' <summary>
    ''' Every other constructor chains here, so translation and the base-form flags always run
    ''' first. Labels are rewritten only for non-Arabic languages; for Arabic the designer text
    ''' stays as it is.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.SuspendLayout()
        If Lang <> Languages.Arabic Then TranslateForm()
        Me.DisableClear = True : Me.DisableLastSettings = True
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' With this constructor the accounting code is fixed and its box disabled. ValidateMe's
    ''' obligatory accounting-code check only runs for an enabled box, so it is skipped here. A
    ''' nonzero POSUser makes SaveData pass POSUser * -1 as the creator instead of Scode; for
    ''' example, POSUser 7 is saved as -7.
    ''' </summary>
    Public Sub New(ByVal _DefaultAccountingCode As Integer, ByVal _POSUser As Integer, Optional Branch_ As Integer = 0)
        Me.New
        Me.SuspendLayout()
        POSUser = _POSUser : Branch = Branch_
        ' The integer is assigned to Text through implicit conversion, and it is read back later
        ' through TxtAccCode.Value.
        TxtAccCode.Text = _DefaultAccountingCode
        DirectCast(Me.TxtAccCode, Control).Enabled = False
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Only records the branch; Load later loads the branch list and locks the picker to this key.
    ''' </summary>
    Public Sub New(ByVal _BranchCode As Integer)
        Me.New
        Me.SuspendLayout()
        Branch = _BranchCode
        Me.ResumeLayout()
    End Sub


#End Region
#Region " Public Properties "
    ''' <summary>
    ''' When False, SaveData hides the form after the first successful save instead of offering to
    ''' add another client.
    ''' </summary>
    Public Property AskAgainAfterSave As Boolean = True
    Public ReadOnly Property NewAdded_ClientSerial() As Integer
        Get
            ' Startx holds the serial returned by AddNewClientInTrans in SaveData, so this is
            ' meaningful only after a successful save.
            Return Startx
        End Get
    End Property
#End Region
#Region " Private Properties "
    ''' <summary>
    ''' Used only for the duplicate phone, fax, mobile, commercial-number and tax-number lookups in
    ''' ValidateMe.
    ''' </summary>
    Dim C As New ClientAccount(0)
#End Region
#Region " Form Member Vars and temporary stores "
    ''' <summary>
    ''' Both stay 0 unless a constructor sets them. A zero POSUser means the creator is Scode, and a
    ''' zero Branch means the branch picker is left unlocked.
    ''' </summary>
    Dim POSUser, Branch As Integer
#End Region
#Region " Form Events and Overrides "

    Private Sub AddClient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        ' Converting to a short date string and back drops the time part, so the picker holds
        ' midnight of today.
        txtstartdate.Value = CDate(Now.ToShortDateString)
        If SoftexSetupCode.CheckKey("startdate") Then
            ' The setup value is parsed with Val, so non-numeric text becomes 0 before getdate
            ' converts it. The picker is then disabled, so every client gets this configured start
            ' date.
            Me.txtstartdate.Value = CDate(getdate(CInt(Val(SoftexSetupCode.GetKeyValue("startdate")))).ToShortDateString)
            DisableLastSettings = True : Me.txtstartdate.Enabled = False
        End If
        ' Lets pending paint messages run before the branch list is loaded.
        Application.DoEvents()
        If Branch > 0 Then
            ' A branch passed to the constructor loads the branch list, selects that key and
            ' disables the picker so the user cannot change it.
            With txtbranch : .LoadData(GetBranches.DefaultView) : .LockOnKey(Branch) : DirectCast(txtbranch, Control).Enabled = False : End With
        End If
        Me.DisableClear = True : Me.DisableLastSettings = True
        ' The route checkbox is enabled only when the operation module is installed; otherwise it
        ' keeps its designer state.
        If SoftexSetupKeys.IsModuleInstalled_OperationModule Then ChkAddToRoute.Enabled = True
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Returns False at the first failing rule after focusing the offending control. The order is:
    ''' name, route, setup-driven obligatory fields, accounting code, then the duplicate checks.
    ''' </summary>
    Private Function ValidateMe() As Boolean
        If Me.txtname.Text.Trim.Length = 0 Then Msg(MC_SharedTranslation.MC_Translation.Validation_CommonErrors.PleaseEnterUniqueNameField, "", Nothing, False) : txtname.Focus() : Return False
        ' The trimmed name is written back so the text that is saved matches what was checked.
        txtname.Text = Trim(Me.txtname.Text)
        ' A ticked route box needs a selected route, because SaveData silently skips the link when
        ' the route code is 0.
        If ChkAddToRoute.Checked AndAlso txtroute.GetCodex = 0 Then Connerror("رجاء إختيار خط السير المطلوب ربط العميل عليه . . . ") : DirectCast(Me.txtroute, Control).Focus() : Return False
        ' Obligatory text fields need at least five characters after trimming; for example, "1234"
        ' is rejected, while "12345" passes.
        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_Field_Address) AndAlso txtaddress.Text.Trim.Length < 5 Then Connerror("لا بد من إدخال عنوان العميل . . .") : txtaddress.Focus() : Return False
        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_Field_Phone) AndAlso txtphone.Text.Trim.Length < 5 Then Connerror("لا بد من إدخال تليفون العميل . . .") : txtphone.Focus() : Return False
        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_Field_Person) AndAlso txtperson.Text.Trim.Length < 5 Then Connerror("لا بد من إدخال إسم الشخص المسئول للعميل . . .") : txtperson.Focus() : Return False
        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_Field_Area) AndAlso Me.txtarea.GetCodex = 0 Then Connerror("لا بد من إختيار المنطقة الخاصة بالعميل . . .") : DirectCast(txtarea, Control).Focus() : Return False
        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_Field_Ctype) AndAlso Me.txtctype.GetCodex = 0 Then Connerror("لا بد من إختيار التصنيف الخاص بالعميل . . .") : DirectCast(txtctype, Control).Focus() : Return False
        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_Field_SalesMan) AndAlso Me.txtsalesman.GetCodex = 0 Then Connerror("لا بد من إختيار موظف المبيعات الخاص بالعميل . . .") : DirectCast(txtsalesman, Control).Focus() : Return False
        ' The value must be positive; for example, 0 fails when the setup key is set. A disabled
        ' box (the POS constructor) bypasses this check.
        If DirectCast(Me.TxtAccCode, Control).Enabled AndAlso SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Obligatory_AccountingCode) AndAlso TxtAccCode.Value <= 0 Then Connerror("لا بد من إدخال الكود المحسابى الخاص بالعميل . . .") : DirectCast(Me.TxtAccCode, Control).Focus() : Return False
        Try
            ' Each duplicate lookup runs only when its field is non-empty and its setup key
            ' exists. The ElseIf chain means only the first duplicate found is reported.
            If txtphone.Text.Trim.Length > 0 AndAlso _
                SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_Phone) AndAlso _
                C.IfRecordExists_Phone_NoExceptionHandling(txtphone.Text.Trim, 0) Then
                Connerror("يوجد عميل أخر مسجل بنفس رقم الهاتف ، لا يمكن تسجيل أكثر من عميل بنفس الرقم . . . ")
                Return False
            ElseIf txtfax.Text.Trim.Length > 0 AndAlso _
                SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_Fax) AndAlso _
                C.IfRecordExists_Fax_NoExceptionHandling(txtfax.Text.Trim, 0) Then
                Connerror("يوجد عميل أخر مسجل بنفس رقم الفاكس ، لا يمكن تسجيل أكثر من عميل بنفس الرقم . . . ")
                Return False
            ElseIf txtmobile.Text.Trim.Length > 0 AndAlso _
                SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_Mobile) AndAlso _
                C.IfRecordExists_Mobile_NoExceptionHandling(txtmobile.Text.Trim, 0) Then
                Connerror("يوجد عميل أخر مسجل بنفس رقم المحمول ، لا يمكن تسجيل أكثر من عميل بنفس الرقم . . . ")
                Return False
            ElseIf txtcommercialNo.Text.Trim.Length > 0 AndAlso _
                SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_CommercialRegisterationNo) AndAlso _
                C.IfRecordExists_CommercialNo_NoExceptionHandling(txtcommercialNo.Text.Trim, 0) Then
                Connerror("يوجد عميل أخر مسجل بنفس رقم السجل التجارى ، لا يمكن تسجيل أكثر من عميل بنفس الرقم . . . ")
                Return False
            ElseIf txttaxesno.Text.Trim.Length > 0 AndAlso _
                SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_TaxesLabelNo) AndAlso _
                C.IfRecordExists_TaxesNo_NoExceptionHandling(txttaxesno.Text.Trim, 0) Then
                Connerror("يوجد عميل أخر مسجل بنفس رقم البطاقة الضريبية ، لا يمكن تسجيل أكثر من عميل بنفس الرقم . . . ")
                Return False
            End If
        Catch ex As Exception : LogError(ex.ToString() & " :: @FrmClients.ValidateMe") : Connerror("") : Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Validation runs before the connection opens, so a rejected form never touches the database.
    ''' </summary>
    Protected Overrides Sub SaveData()
        If Not ValidateMe() Then Exit Sub
        Using Cn As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Dim Tr As SqlClient.SqlTransaction = Nothing
            Me.Cursor = Cursors.WaitCursor
            Try
                Cn.Open()
                ' The client insert and the route link share this transaction, so a failed link
                ' also undoes the client row.
                Tr = Cn.BeginTransaction()

                ' The credit/cash choice maps to the payment-type enum. Free days and credit limit
                ' are passed even when cash hides their panel. The opening balance and start date
                ' are wrapped as optional values flagged True, with the date converted to an
                ' integer by getdatex. The last arguments are the accounting code, the creator
                ' (Scode, or the negated POS user) and the manual code.
                Startx = ClientAccount.AddNewClientInTrans(txtname.Text.Trim, txtphone.Text.Trim, txtfax.Text.Trim, txtmobile.Text.Trim, txtaddress.Text.Trim, txtperson.Text.Trim, txtcity.GetCodex, txtarea.GetCodex, txtctype.GetCodex, txtbranch.GetCodex, _
                    txtsalesman.GetCodex, IIf(chkpaymenttype_Credit.Checked, SystemEnums.EnumClientPaymentType.Credit_Payment, SystemEnums.EnumClientPaymentType.Cash_Payment), CInt(txtfreedays.Value), txtclimit.Value, New OptionalParameters.OptionalDecimal(True, CDec(Me.txtbalance.Value)), New OptionalParameters.OptionalInteger(True, CInt(getdatex(Me.txtstartdate.Value))), 0, Decimal.One, SystemEnums.EnumStatus.Active, Tr, txttaxesno.Text.Trim, _
                    txtcommercialNo.Text.Trim, "", CInt(Me.TxtAccCode.Value), IIf(POSUser = 0, StartupRoutines.Scode, POSUser * -1), Me.txtmanualcode.Text.Trim)

                ' Linking requires the box ticked, a route chosen and a nonzero serial returned by
                ' the insert.
                If ChkAddToRoute.Checked AndAlso txtroute.GetCodex <> 0 AndAlso Startx <> 0 Then
                    Using DAO As New RouteClients_DAO(DB.ExposeDbCnString(1234), DB.GetDBName)
                        ' A non-success DAO result is turned into an exception so the Catch block
                        ' rolls back the whole transaction, including the client.
                        If DAO.SaveData(0, Startx, Scode, "تم إضافة العميل لخط السير عند إنشاؤه", txtroute.GetCodex, Tr).Result_ <> SoftexDAO.Result.Success Then Throw New Exception("Internal Dao Error @RouteClients_DAO.SaveData while Tring to Link CLient to Route")
                    End Using
                End If
                ' UserStr receives the saved name, and the commit happens before the offline-store
                ' update and the prompt.
                UserStr = Me.txtname.Text.Trim : Tr.Commit() : Cn.Close()


                ' Resets the offline store's "clients" key to an empty string once the new row is
                ' committed.
                OfflineStorageModule.UpdateKey("clients", "")

                ' In this single-line If, ClearAll on the form and on GroupClassification, plus
                ' the focus, all belong to the Then branch. Otherwise the form hides, and Startx
                ' keeps the last serial for NewAdded_ClientSerial.
                If AskAgainAfterSave AndAlso Conf("هل تريد إضافه عميل أخر؟؟", False) Then ClearAll(Me) : ClearAll(Me.GroupClassification) : txtname.Focus() Else Me.Hide()
            Catch ex As Exception : If Not IsNothing(Tr) Then Tr.Rollback()
                LogError(ex.ToString() & " :: @FrmAddClient.SaveData") : Connerror("")
            Finally : Me.Cursor = Cursors.Arrow
            End Try
        End Using
    End Sub

#End Region

#Region " Form Events "
    Private Sub txtcity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcity.SelectedIndexChanged
        ' The area list is filtered by city, so changing the city discards the selected area.
        txtarea.ClearAll()
    End Sub
    Private Sub chkpaymenttype0_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkpaymenttype_Credit.CheckedChanged, chkpaymenttype_Cash.CheckedChanged
        ' Both radio buttons share this handler; choosing cash hides the credit-limit and
        ' free-days panel.
        If Me.chkpaymenttype_Cash.Checked Then Me.PanelCredit.Hide() Else Me.PanelCredit.Show()
    End Sub
    Private Sub ChkAddToRoute_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAddToRoute.CheckedChanged
        ' The route picker is usable only while the box is ticked, which matches the route rule in
        ' ValidateMe.
        DirectCast(txtroute, Control).Enabled = ChkAddToRoute.Checked
    End Sub


    Private Sub txtcity_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtcity.Enter
        ' Lists load on first focus only, keeping form start-up fast; the wait cursor covers the
        ' load.
        If Not txtcity.IsListLoaded Then Me.Cursor = Cursors.WaitCursor : txtcity.LoadData(GetCities.DefaultView) : Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtbranch_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtbranch.Enter
        Me.Cursor = Cursors.WaitCursor
        ' Everything after Then, including the nested If, runs only on the first load. The list
        ' gets an all-branches entry keyed -1, and a user tied to a branch (UserBranchCode > 0) is
        ' locked to it.
        If Not txtbranch.IsListLoaded Then txtbranch.LoadData(GetBranches.DefaultView(), MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllBranches, -1) : If UserBranchCode > 0 Then DisableClear = True : DisableLastSettings = True : txtbranch.LockOnKey(UserBranchCode) : DirectCast(txtbranch, Control).Enabled = False
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtarea_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtarea.Enter
        ' Areas load only after a city is chosen, filtered with "city=" plus the city code. For
        ' example, city 4 gives the filter "city=4".
        If (Not txtcity.GetCodex = 0) And (Not txtarea.IsListLoaded) Then
            Me.Cursor = Cursors.WaitCursor
            txtarea.LoadData(GetAreasTbl.DefaultView, "city=" & txtcity.GetCodex) : Me.Cursor = Cursors.Arrow
        End If
    End Sub
    Private Sub txtctype_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtctype.Enter
        If Not txtctype.IsListLoaded Then Me.Cursor = Cursors.WaitCursor : txtctype.LoadData(GetCtypes.DefaultView) : Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtsalesman_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtsalesman.Enter
        ' Only salesmen whose status is 1 are offered.
        If Not txtsalesman.IsListLoaded Then Me.Cursor = Cursors.WaitCursor : txtsalesman.LoadData(GetSalesMen.DefaultView, "status=1") : Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtroute_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtroute.Enter
        ' Only routes with active status are offered, so a client cannot be linked to an inactive
        ' route.
        If Not txtroute.IsListLoaded Then Me.Cursor = Cursors.WaitCursor : txtroute.LoadData(GetRoutes.DefaultView, "status=" & SystemEnums.EnumStatus.Active) : Me.Cursor = Cursors.Arrow
    End Sub

#End Region
#Region " Translation Subroutines and Functions "
    ''' <summary>
    ''' Fills labels from the shared translation tables and sets an English title. For English it
    ''' then runs Mirror on the form and its tooltips, passing Arabic along with this assembly's
    ''' name and version.
    ''' </summary>
    Private Sub TranslateForm()
        'Common Fields
        lblname.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.ClientName()
        lblcontactperson.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.ContactPerson
        lblmanualcode.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.ManualCode : lblaccountingcode.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.AccountingCode
        lblphone.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Phone : lblfax.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Fax()
        lblmobile.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Mobile() : lbladdress.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Address
        lbltaxesno.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.TaxesNo : lblcommercialno.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.CommercialNo

        lblstartbalancedate.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.DateField() : lblstartbalance.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Amount()
        GroupStartingBalance.Text = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance() : GroupCreditFacilities.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Credit_setup
        lblcreditlimit.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Credit_Limit() : LblPayWithinDays.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Pay_Invoices_Within() : lbldays.Text = MC_SharedTranslation.MC_Translation.Time_Generic_Keywords.Days
        chkpaymenttype_Cash.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.CashAccount() : chkpaymenttype_Credit.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.CreditAccount

        GroupClassification.Text = CustomTranslation.ClientClassification_and_Geography() : lblcity.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.City : lblarea.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.Area : lblctype.Text = MC_SharedTranslation.MC_Translation.Clients_Fields.CtypeName
        lblsalesman.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.SalesMan() : lblbranch.Text = MC_SharedTranslation.MC_Translation.Fields_Common_use.Branch_Outlet
        ChkAddToRoute.Text = CustomTranslation.AddClientAccountToSpecificRoute()

        Select Case Lang
            Case Languages.English : lbltitle.Text = "Add New Client Account"
        End Select

        Select Case Lang
            Case Languages.English
                Using X As New Mirror(Me.Name, Languages.Arabic, Reflection.Assembly.GetExecutingAssembly.GetName.Name, Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
                    X.MirrorText(Me, Me.ToolTip1, Nothing, Nothing, Nothing)
                End Using
        End Select
    End Sub
    ''' <summary>
    ''' Holds the two captions the shared tables do not provide; any language other than English or
    ''' Arabic gets the shared not-specified keyword.
    ''' </summary>
    Public Class CustomTranslation
        Public Shared Function AddClientAccountToSpecificRoute() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Languages.English : Return "Add New Client to Specific Sales Route"
                Case Languages.Arabic : Return "إضافة العميل على خط سير عند التسجيل"
                Case Else : Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ClientClassification_and_Geography() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                ' In WinForms a single & marks a mnemonic, so && is needed to display one
                ' ampersand in the group caption.
                Case Languages.English : Return "Client Location && Classification"
                Case Languages.Arabic : Return "موقع العميل الجغرافى  / تقسيم العميل"
                Case Else : Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified()
            End Select
        End Function
    End Class
#End Region
End Class
