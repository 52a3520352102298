Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports MC_Shared
Imports MC_Shared.MCSecurity.Documents
Imports SoftexEngine
Imports Xunit

''' <summary>
''' One test per job of 003's core, each through the library's own code as a host program
''' uses it: session start-up, setup keys, industry captions and local caches, lookup caches kept on
''' disk, permissions, shared helpers, base forms, and the MCServices client.
''' </summary>
<Collection("Lang")>
Public Class CoreJobTests

    <Fact>
    Public Sub Session_RegistersTheUserWithActionsLog()
        ' Sets up the session; Side is a fresh key so the log row can be found by sidecode.
        StartSession()
        Dim User As Integer = CoreKey(), Side As Integer = CoreKey()
        ' Scode must be set before InitializeActionsLogDLL; the saved event then carries it as the
        ' row's scode.
        StartupRoutines.Scode = User
        StartupRoutines.InitializeActionsLogDLL()
        Using Log As New ActionsLog.BusinessLogic()
            Log.SaveData(0, StartupRoutines.EnumActions.OrgChart_AddChart, "Chart added", Side, 0, Nothing, ActionsLog.GlobalFunctions.EnumRawDataType.DataRow, Nothing)
        End Using
        Assert.Equal(User, CInt(CoreSql("select scode from EventsLog where sidecode=@s", "@s", Side)))
    End Sub

    <Fact>
    Public Sub SetupKeys_AreAddedReadUpdatedAndDeleted()
        StartSession()
        ' A fresh key name for each run keeps rows from other runs out of the count.
        Dim K As String = "CoreKey" & CoreKey()
        SoftexSetupCode.UpdateSoftexKey(K, "one")
        ' The second update overwrites the first; the count of one row holding 'two' shows no
        ' duplicate was added.
        SoftexSetupCode.UpdateSoftexKey(K, "two")
        Assert.Equal("two", SoftexSetupCode.GetKeyValue(K))
        Assert.Equal(1, CInt(CoreSql("select count(*) from softexsetup where keyname=@k and keyvalue='two'", "@k", K)))
        Assert.True(SoftexSetupCode.DeleteSoftexSetup(K))
        Assert.False(SoftexSetupCode.CheckSoftexSetupKeyExistanceOnServer(K))
        ' The loaded cache forgets the deleted key too, before any reload.
        Assert.False(SoftexSetupCode.CheckKey(K))
        Assert.Equal("", SoftexSetupCode.GetKeyValue(K))
        ' Reloading the setup data from the server still does not bring the key back.
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
        Assert.False(SoftexSetupCode.CheckKey(K))
    End Sub

    <Fact>
    Public Sub IndustryCaptions_UseTheCustomersLabelOverTheDefault()
        StartSession()
        Dim Key As String = Softex_IndustryLocalization_Setup_Class.GetKeyName(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SubGroup_single)
        ' With the customer's label removed, the caption falls back to "Sub Group".
        DropSetupKey(Key)
        Assert.Equal("Sub Group", Softex_IndustryLocalization_Setup_Class.GetItems_SubGroup_Single)
        SetSetupKey(Key, "Fabric")
        Try
            Assert.Equal("Fabric", Softex_IndustryLocalization_Setup_Class.GetItems_SubGroup_Single)
        Finally
            ' Dropping the key in Finally restores the default for later tests in the "Lang"
            ' collection, even if the assert fails.
            DropSetupKey(Key)
        End Try
    End Sub

    <Fact>
    Public Sub LookupCaches_AreRenewedByUpdateKey()
        StartSession()
        Dim First As String = "Supplier " & CoreKey(), Second As String = "Supplier " & CoreKey()
        ' The row is written straight to the database. UpdateKey("suppliers") must run before the
        ' cached table shows it.
        CoreSql("insert into suppliers (name, status, branch) values (@n, 1, -1)", "@n", First)
        OfflineStorageModule.UpdateKey("suppliers")
        Assert.Contains(First, Names(OfflineStorageModule.GetsuppliersTbl()))
        ' A second insert checks that renewal works again, not only on the first load.
        CoreSql("insert into suppliers (name, status, branch) values (@n, 1, -1)", "@n", Second)
        OfflineStorageModule.UpdateKey("suppliers")
        Assert.Contains(Second, Names(OfflineStorageModule.GetsuppliersTbl()))
    End Sub

    <Fact>
    Public Sub Permissions_FollowTheGrantedNumbersAndTheUsersDiscountLimit()
        Dim User As Integer = CoreKey()
        StartSession(UserCode:=User)
        ' Checks read GrantedPermissions each time they are asked. A number added later turns the
        ' view check true, and Clear turns the operate check back to false.
        GrantedPermissions.Add(401)
        GrantedPermissions.Add(51)
        Assert.True(Document_Security.UserCanOperate(SystemEnums.EnumDocTypes.Sales_Invoice))
        Assert.False(Document_Security.UserCanOperate(SystemEnums.EnumDocTypes.Purchase_Invoice))
        Assert.True(MC_Shared.MCSecurity.Users_And_Security.Security.ManageUsersSecurity)
        Assert.False(Document_Security.UserCanView(SystemEnums.EnumDocTypes.Importing_SupplierPurchaseInvoice))
        GrantedPermissions.Add(840)
        Assert.True(Document_Security.UserCanView(SystemEnums.EnumDocTypes.Importing_SupplierPurchaseInvoice))
        ' The discount limit is a per-user add-on row keyed by the sales-invoice maximum discount
        ' name; it is read back as the decimal 12.5 for the session user.
        CoreSql("insert into SoftUsersAddOns (scode, keyname, keyvalue) values (@u, @k, '12.5')", "@u", User,
                "@k", SoftUsersAddOns_DAO.SalesRelatedEnums.GetKeyName(SoftUsersAddOns_DAO.SalesRelatedEnums.EnumKeyName.Sales_MaximumDocumentDiscountPrecentage_SalesInvoice))
        Assert.Equal(12.5D, MC_Shared.MCSecurity.InventoryManagement.Transactions.SalesInvoices.MaxDiscountPrecentage_TotalDocument)
        GrantedPermissions.Clear()
        Assert.False(Document_Security.UserCanOperate(SystemEnums.EnumDocTypes.Sales_Invoice))
    End Sub

    <Fact>
    Public Sub SharedHelpers_NameDocumentsAndUnzipDataSets()
        StartSession()
        Assert.Equal("Sales Invoice", SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Invoice))
        Dim Sent As New DataSet
        Sent.Tables.Add(New DataTable("items"))
        Sent.Tables(0).Columns.Add("name")
        Sent.Tables(0).Rows.Add("Cotton")
        Dim Bytes As Byte()
        Using Ms As New MemoryStream
            ' leaveOpen is True so Ms is still usable after the GZip stream is disposed. Disposing
            ' first finishes the compressed data before ToArray copies it.
            Using Gz As New GZipStream(Ms, CompressionMode.Compress, True)
                Sent.WriteXml(Gz, XmlWriteMode.WriteSchema)
            End Using
            Bytes = Ms.ToArray
        End Using
        Assert.Equal("Cotton", GZip.UnzipDataset(Bytes).Tables("items").Rows(0)("name"))
    End Sub

    <Fact>
    Public Sub GenericEvents_AreWrittenInTheBackground()
        StartSession()
        Dim Side As Integer = CoreKey()
        ' AddEvent writes in the background, so the row may not exist yet when the Using block
        ' ends.
        Using E As New GenericEvents
            E.AddEvent(Side, SystemEnums.EnumGenericEvents.General, "Price list printed")
        End Using
        Dim Found As Object = Nothing
        ' Polls up to 50 times, 100 ms apart (about 5 seconds), until the row appears.
        For i As Integer = 1 To 50
            Found = CoreSql("select description from GenericEvents where sidecode=@s", "@s", Side)
            If Found IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal("Price list printed", Found)
    End Sub

    <Fact>
    Public Sub GenericEvents_AddedOneAfterAnotherAreEachWrittenOnce()
        StartSession()
        Dim Sides As Integer() = Enumerable.Range(0, 5).Select(Function(i) CoreKey()).ToArray()
        Using E As New GenericEvents
            For Each S As Integer In Sides
                E.AddEvent(S, SystemEnums.EnumGenericEvents.General, "Event " & S)
            Next
        End Using
        Dim Written As New List(Of String)
        ' Polls until every count is nonzero. Then each must be exactly "1": no event lost and
        ' none written twice.
        For i As Integer = 1 To 50
            Written.Clear()
            For Each S As Integer In Sides
                Written.Add(CoreSql("select count(*) from GenericEvents where sidecode=@s and description=@d", "@s", S, "@d", "Event " & S).ToString)
            Next
            If Not Written.Contains("0") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal({"1", "1", "1", "1", "1"}, Written)
    End Sub

    <Fact>
    Public Sub AddBase_SavesOnF2AndCancelsOnExit()
        StartSession()
        Using F As New TestDialog
            F.Show()
            ' DoEvents lets the form's load handling run before keys are pressed.
            Application.DoEvents()
            ' F2 runs SaveData once and leaves IfCancel false; the exit button sets IfCancel and
            ' hides the form.
            F.PressKey(Keys.F2)
            Assert.Equal(1, F.Saves)
            Assert.False(IfCancel)
            F.PressExit()
            Assert.True(IfCancel)
            Assert.False(F.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ChildBase_AsksToSaveBeforeMovingToAnotherRecord()
        StartSession()
        ' D is built with "Yes" and gathers the messages shown. Leaving record 0 after an edit
        ' asks once, and the Yes answer saves.
        Using F As New TestChild, D As New CoreDialogs("Yes")
            F.Show()
            Application.DoEvents()
            F.Records.SelectedIndex = 0
            F.Field.Text = "changed"
            F.Records.SelectedIndex = 1
            Assert.Single(D.Messages)
            ' SaveData ran while the selected index still pointed at the first record, so "Cotton"
            ' is saved. Only then does LoadItem fill in "Linen".
            Assert.Equal({"Cotton"}, F.Saved.ToArray)
            Assert.Equal("Linen", F.Field.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BlankDocBase_LoadsAppliesSecurityAndRunsTheToolbarKeys()
        StartSession()
        Using F As New TestList
            F.Show()
            Application.DoEvents()
            ' On show the base calls security, styling, list loading and item loading in this
            ' order.
            Assert.Equal({"ApplySecurity", "StyleME", "Loaddata", "LoadItem"}, F.Calls.ToArray)
            F.PressKey(Keys.F4)
            Assert.Equal("Deleteitem", F.Calls.Last)
            ' Once delete is hidden, F4 no longer reaches Deleteitem, so the count stays at one.
            F.AdjustMenuButtons_Interface(ShowDelete_:=False)
            F.PressKey(Keys.F4)
            Assert.Equal(1, F.Calls.Where(Function(C) C = "Deleteitem").Count())
        End Using
    End Sub

    <Fact>
    Public Sub LocalData_KeepsTheTemplatesOfAnEntityUntilReloaded()
        StartSession()
        Dim Kind As Integer = CoreKey()
        Dim Local As New Class_MCLocalData(CoreConStr(), "MC")
        CoreSql("insert into CustomFieldsTemplates (entitytype, name, datatype, status, category) values (@e, 'Colour', 0, 1, 1)", "@e", Kind)
        ' Passing True reloads from the database. Without it the indexer returns the kept rows, so
        ' "Size" appears only after the next reload.
        Assert.Single(Local(Kind, 1, True).Rows)
        CoreSql("insert into CustomFieldsTemplates (entitytype, name, datatype, status, category) values (@e, 'Size', 0, 1, 1)", "@e", Kind)
        Assert.Single(Local(Kind, 1).Rows)
        Assert.Equal(2, Local(Kind, 1, True).Rows.Count)
    End Sub

    ''' <summary>
    ''' Collects the "name" column of every row, for Contains checks on cached lookups.
    ''' </summary>
    Private Shared Function Names(ByVal Tbl As DataTable) As List(Of String)
        Return Tbl.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("name"))).ToList
    End Function

    ''' <summary>A dialog of the host program built on AddBase.</summary>
    Private Class TestDialog
        Inherits AddBase
        ''' <summary>
        ''' Saves counts the calls the base makes to SaveData.
        ''' </summary>
        Public Saves As Integer
        Protected Overrides Sub SaveData()
            Saves += 1
        End Sub
        Public Sub PressKey(ByVal K As Keys)
            ' Keys go through OnKeyUp, the route a real key release takes into the base's
            ' handling.
            OnKeyUp(New KeyEventArgs(K))
        End Sub
        Public Sub PressExit()
            BtnCancel_ControlAccess.PerformClick()
        End Sub
    End Class

    ''' <summary>A list screen of the host program built on BlankDocBase; it records what the base calls.</summary>
    Private Class TestList
        Inherits BlankDocBase
        ''' <summary>
        ''' Calls keeps the base's calls in the order they were made.
        ''' </summary>
        Public ReadOnly Calls As New List(Of String)
        Public Overrides Sub ApplySecurity()
            Calls.Add("ApplySecurity")
        End Sub
        Protected Overrides Sub StyleME()
            Calls.Add("StyleME")
        End Sub
        Protected Overrides Sub Loaddata()
            Calls.Add("Loaddata")
        End Sub
        Protected Overrides Sub LoadItem()
            Calls.Add("LoadItem")
        End Sub
        Protected Overrides Sub Deleteitem()
            Calls.Add("Deleteitem")
        End Sub
        Public Sub PressKey(ByVal K As Keys)
            OnKeyUp(New KeyEventArgs(K))
        End Sub
    End Class

    ''' <summary>A master/detail screen of the host program built on ChildBase: two records, one field.</summary>
    Private Class TestChild
        Inherits ChildBase
        ''' <summary>
        ''' The text box is named "txtname"; the base form handles it like a field on the record
        ''' tab.
        ''' </summary>
        Public ReadOnly Field As New TextBox With {.Name = "txtname"}
        Public ReadOnly Saved As New List(Of String)
        ''' <summary>
        ''' Stored holds the two records' values. LoadItem and SaveData both index it by the list's
        ''' current selection.
        ''' </summary>
        Private ReadOnly Stored As New List(Of String) From {"Cotton", "Linen"}
        Public Sub New()
            ' Adds a tab page to the base's tab1 to hold the single field.
            tab1.TabPages.Add(New TabPage("Record"))
            tab1.TabPages(0).Controls.Add(Field)
        End Sub
        Public ReadOnly Property Records As SoftexCTLS2.ListX2
            Get
                Return FormListx
            End Get
        End Property
        Protected Overrides Sub Loaddata()
            FormListx.Items.Clear()
            FormListx.AddItem("Cotton", 1)
            FormListx.AddItem("Linen", 2)
        End Sub
        Protected Overrides Sub LoadItem()
            Field.Text = Stored(FormListx.SelectedIndex)
        End Sub
        Protected Overrides Sub SaveData()
            Saved.Add(Stored(FormListx.SelectedIndex))
        End Sub
    End Class

End Class
