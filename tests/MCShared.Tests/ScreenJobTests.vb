Imports System.Windows.Forms
Imports MC_Shared
Imports SoftexEngine
Imports SoftexEngine.SoftexCTLS2
Imports Xunit

''' <summary>
''' One test per screen of 003, each opened as the MC programs open it, on rows the test
''' puts in the stand-in: the test sets the fields, presses the button and reads the result.
''' </summary>
<Collection("Lang")>
Public Class ScreenJobTests

    <Fact>
    Public Sub AddClient_AddsTheClientAndLinksItToTheRoute()
        StartSession()
        SetSetupKey("Mnu_operation", "1")
        ' CoreKey makes the names of this run's rows distinct, so lookups by name find only these
        ' rows.
        Dim K As String = CoreKey().ToString
        Dim City As Integer = InsertRow("cities", "Name", "City " & K)
        Dim Route As Integer = InsertRow("Routes", "Name", "Route " & K, "Status", 1, "Branch", -1)
        ' Touch writes new SyncKeys values for cities and routes. The combos then load the rows
        ' just inserted instead of their cached lists.
        Touch("cities", "routes")
        ' With this set to False the test expects the form to be hidden right after saving, which
        ' is checked after BtnSave.
        Using F As New AddClient With {.AskAgainAfterSave = False}
            Open(F)
            Ctl(Of TextBox)(F, "txtname").Text = "Client " & K
            Ctl(Of TextBox)(F, "txtphone").Text = "555" & K
            Ctl(Of RadioButton)(F, "chkpaymenttype_Credit").Checked = True
            Ctl(Of DecimalX)(F, "txtclimit").Value = 2500D
            ' Enter runs the combo's OnEnter, which loads its list. LockOnKey can only find the
            ' new city after that.
            Enter(F, "txtcity")
            Assert.True(Ctl(Of ComboX2)(F, "txtcity").LockOnKey(City))
            ' The route box is entered after this check box is ticked, so its list is loaded for
            ' the add-to-route case.
            Ctl(Of CheckBox)(F, "ChkAddToRoute").Checked = True
            Enter(F, "txtroute")
            Assert.True(Ctl(Of ComboX2)(F, "txtroute").LockOnKey(Route))
            Shot(F, "AddClient")
            Press(F, "BtnSave")
            Assert.False(F.Visible)
            Dim Serial As Integer = F.NewAdded_ClientSerial
            ' The saved row must match on serial, city and credit limit 2500 at once. A wrong city
            ' or limit gives Nothing instead of the name.
            Assert.Equal("Client " & K, CoreSql("select name from clients where serial=@s and city=@c and climit=2500", "@s", Serial, "@c", City))
            ' The new client's serial must be the one linked to the route in RouteClients.
            Assert.Equal(Serial, CInt(CoreSql("select client from RouteClients where route=@r", "@r", Route)))
        End Using
    End Sub

    <Fact>
    Public Sub SelectClient_FindsTheClientByNameAndPicksIt()
        StartSession()
        Dim K As String = CoreKey().ToString
        ' A second active client with another name; the exact-name search must leave it out,
        ' giving one grid row.
        Dim Other As Integer = InsertRow("clients", "Name", "Other " & K, "Status", 1, "Branch", -1, "City", 0, "Area", 0)
        Dim Serial As Integer = InsertRow("clients", "Name", "Nile Traders " & K, "Phone", "0100" & K, "Status", 1, "Branch", -1, "City", 0, "Area", 0, "Address", "Corniche")
        OfflineStorageModule.UpdateKey("clients")
        Using F As New FrmSelectClient()
            Open(F)
            Ctl(Of TextBox)(F, "txtname").Text = "Nile Traders " & K
            Press(F, "btnsearch")
            Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "Grd")
            Assert.Equal(1, Grd.Rows.Count)
            Shot(F, "FrmSelectClient")
            Press(F, "BtnSave")
            Assert.False(F.Visible)
            ' The picked client's serial and name come back through the shared Startx and UserStr.
            Assert.Equal(Serial, Startx)
            Assert.Equal("Nile Traders " & K, UserStr)
        End Using
    End Sub

    <Fact>
    Public Sub PickDoc_ListsTheVouchersInTheNumberRangeAndPicksOne()
        Dim K As String = CoreKey().ToString
        ' PickDocStore starts the session, grants permission 415, adds the store and touches
        ' stores so the store box lists it.
        Dim Store As Integer = PickDocStore(K)
        Dim Day As Integer = getdatex(Today)
        ' This is the only row that should be listed. The code-300 row falls outside the range 100
        ' to 200 entered below, and the code-126 row has doctype 5 instead of 4.
        Dim Doc As Integer = InsertRow("Documents", "Code", 125, "Doctype", 4, "Store", Store, "Movedate", Day, "Sidecode", 77, "Salesman", 3, "Amount", 900D, "Movetext", "Invoice " & K)
        InsertRow("Documents", "Code", 300, "Doctype", 4, "Store", Store, "Movedate", Day, "Sidecode", 78, "Salesman", 3, "Amount", 50D)
        InsertRow("Documents", "Code", 126, "Doctype", 5, "Store", Store, "Movedate", Day, "Sidecode", 77, "Salesman", 3, "Amount", 10D)
        ' The range dialog opens modally from BtnFilterByCode. WhenOpen fills it with 100 to 200
        ' and presses OK from its timer while the dialog runs.
        Using F As New FrmPickDoc(SystemEnums.EnumDocTypes.Sales_Invoice), Boxes As New CoreDialogs, Range As New WhenOpen("FrmGet2Values", Sub(D)
                                                                                                         CType(D.Controls("TxtFrom"), NumericUpDown).Value = 100
                                                                                                         CType(D.Controls("TxtTo"), NumericUpDown).Value = 200
                                                                                                         CType(D.Controls("BtnOK"), Button).PerformClick()
                                                                                                     End Sub)
            Open(F)
            Assert.True(Ctl(Of ComboX2)(F, "txtstore").LockOnKey(Store))
            Press(F, "BtnFilterByCode")
            Dim Grd As DataGridView = Ctl(Of DataGridView)(F, "Grd")
            Assert.Equal(1, Grd.Rows.Count)
            Shot(F, "FrmPickDoc")
            ' ClickCell raises CellClick and then CellContentClick on the btnselect cell of row 0.
            ' This picks the document and hides the screen.
            ClickCell(Grd, "btnselect", 0)
            Assert.False(F.Visible)
            Assert.Equal(Doc, F.SelectedDocSerial)
            Assert.Equal(125, F.SelectedDocCode)
            ' The side code 77 and salesman 3 are those of the inserted code-125 row, not of the
            ' other rows.
            Assert.Equal(77, F.SelectedDocSideCode)
            Assert.Equal(3, F.SelectedSalesManCode)
            ' Boxes gathers the messages shown; picking a document is expected to show none.
            Assert.Empty(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub FindItem_SearchesByNameAndGivesBackTheChosenItems()
        StartSession()
        Dim K As String = CoreKey().ToString
        Dim A As Integer = InsertRow("items", "Name", "Bolt " & K & " M8", "Code", "B8-" & K, "Status", 1)
        Dim B As Integer = InsertRow("items", "Name", "Bolt " & K & " M10", "Code", "B10-" & K, "Status", 1)
        ' This row also contains "Bolt K" but has Status 0. The expected result below holds only A
        ' and B, so it must not come back.
        InsertRow("items", "Name", "Bolt " & K & " M12", "Code", "B12-" & K, "Status", 0)
        InsertRow("items", "Name", "Nut " & K, "Code", "N8-" & K, "Status", 1)
        Touch("items")
        ' Forgets the text boxes FrmFindItem kept from its last close, so an earlier search text
        ' is not restored into the dialog.
        ForgetSettings("FrmFindItem")
        Dim Chosen As List(Of SoftexCTLS2.ListItem)
        ' The contains search lists the matching bolts and SelectAll selects every listed row.
        ' Pressing btnfind a second time with rows selected is expected to give them back and
        ' close the dialog.
        Using Boxes As New CoreDialogs, Finder As New WhenOpen("FrmFindItem", Sub(F)
                                                                                   Ctl(Of RadioButton)(F, "chkcontains").Checked = True
                                                                                   Ctl(Of TextBox)(F, "txtname").Text = "Bolt " & K
                                                                                   Press(F, "btnfind")
                                                                                   Ctl(Of DataGridView)(F, "data1").SelectAll()
                                                                                   Shot(F, "FrmFindItem")
                                                                                   Press(F, "btnfind")
                                                                               End Sub)
            ' GetItem opens FrmFindItem modally; the WhenOpen above acts on it once while it is
            ' open.
            Chosen = SharedFunctions.GetItem(OfflineStorageModule.GetItemsTbl(), SystemEnums.ItemFilterType.AllItems)
            Assert.Equal(1, Finder.Done)
            Assert.Empty(Boxes.Messages)
        End Using
        ' The values are sorted before comparing, so the order in which the items come back does
        ' not matter.
        Assert.Equal({A, B}, Chosen.Select(Function(I) CInt(I.MyValue)).OrderBy(Function(x) x).ToArray)
        Assert.Contains("Bolt " & K & " M10", Chosen.Select(Function(I) I.MyText))
    End Sub

    <Fact>
    Public Sub SelectDataRow_PicksTheSupplierThatFindItemFiltersBy()
        StartSession()
        Dim K As String = CoreKey().ToString
        Dim Supplier As Integer = InsertRow("suppliers", "Name", "Supplier " & K, "Status", 1, "Branch", -1)
        ' Only the valve carries this supplier; the pump's supplier is 0. Filtering by the
        ' supplier must therefore keep the valve and drop the pump.
        Dim Item As Integer = InsertRow("items", "Name", "Valve " & K, "Code", "V-" & K, "Status", 1, "Supplier", Supplier)
        InsertRow("items", "Name", "Pump " & K, "Code", "P-" & K, "Status", 1, "Supplier", 0)
        Touch("items", "suppliers")
        ' The supplier's row is found by its name, not by position, since the dialog's grid may
        ' hold other suppliers too.
        Using F As New FrmFindItem, Boxes As New CoreDialogs, Pick As New WhenOpen("FrmSelectDataRow", Sub(D)
                                                                                                           Dim G As DataGridView = Ctl(Of DataGridView)(D, "data1")
                                                                                                           Dim Row As Integer = G.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells("name").Value) = "Supplier " & K).Index
                                                                                                           Shot(D, "FrmSelectDataRow")
                                                                                                           ClickCell(G, "btnselect", Row)
                                                                                                       End Sub)
            ' The items table is loaded before the form is shown, so the supplier filter has rows
            ' to work on.
            F.LoadItems(OfflineStorageModule.GetItemsTbl())
            Open(F)
            ' This menu item opens FrmSelectDataRow modally. The Idle after it lets the filtered
            ' list settle before reading it.
            MenuItem(F, "FastSearchMenu", "Fastsuppliersearch").PerformClick()
            Idle()
            Assert.Equal(1, Pick.Done)
            Dim Shown As DataGridView = Ctl(Of DataGridView)(F, "data1")
            ' The item name is read from the grid's third cell.
            Dim Names As String() = Shown.Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(2).Value)).ToArray
            Assert.Contains("Valve " & K, Names)
            Assert.DoesNotContain("Pump " & K, Names)
            Assert.Empty(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub TreeQuickSearch_FindsTheNodeAndPicksIt()
        StartSession()
        Using F As New FrmTreeQuickSearch(Tree()), Boxes As New CoreDialogs
            Open(F)
            ' Of Assets, Cash, Bank and Liabilities, only Bank contains "Ban", so serial 3 comes
            ' back.
            Ctl(Of TextBox)(F, "txtname").Text = "Ban"
            Press(F, "BtnFind")
            Shot(F, "FrmTreeQuickSearch")
            Press(F, "BtnSave")
            Assert.Equal(3, Startx)
            Assert.Equal("Bank", UserStr)
            Assert.True(F.IsDisposed OrElse Not F.Visible)
            Assert.Empty(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub EditCCAndActivity_GivesBackTheChosenCostCentreAndActivity()
        StartSession()
        Dim K As String = CoreKey().ToString
        Dim Centre As Integer = InsertRow("entities", "Name", "Centre " & K, "Type", CInt(SystemEnums.EnumEntityType.CostCenter))
        Dim Activity As Integer = InsertRow("entities", "Name", "Activity " & K, "Type", CInt(SystemEnums.EnumEntityType.Activites_Analysis))
        Touch("entities")
        ' Both start at 0 and are expected to hold the chosen codes after SelectCCAndActivity
        ' returns True.
        Dim CC As Integer = 0, Act As Integer = 0
        Using Boxes As New CoreDialogs, Choose As New WhenOpen("FrmEditCCAndActivity", Sub(F)
                                                                                               Assert.True(Ctl(Of ComboX2)(F, "txtCC").LockOnKey(Centre))
                                                                                               Assert.True(Ctl(Of ComboX2)(F, "txtActivities").LockOnKey(Activity))
                                                                                               Shot(F, "FrmEditCCAndActivity")
                                                                                               Press(F, "BtnSave")
                                                                                           End Sub)
            Assert.True(SharedFunctions.SelectCCAndActivity(CC, Act, "Cost centre"))
            Assert.Equal(1, Choose.Done)
        End Using
        Assert.Equal(Centre, CC)
        Assert.Equal(Activity, Act)
    End Sub

    <Fact>
    Public Sub FilterComboItems_FiltersTheItemsAndSetsTheCombo()
        StartSession()
        Using Host As New Form, Combo As New ComboX2
            Host.Controls.Add(Combo)
            ' Each item gets its text and a code. Aswan's code 3 is what GetCodex must return
            ' after the pick.
            Combo.AddItem("Cairo", 1) : Combo.AddItem("Alexandria", 2) : Combo.AddItem("Aswan", 3) : Combo.AddItem("Giza", 4)
            Using F As New FrmFilterComboItems(Combo, "City")
                Open(F)
                ' Only Aswan contains "as", matching its capital A. The filter is thus expected to
                ' ignore case; Alexandria, Cairo and Giza have no "as".
                Ctl(Of TextBox)(F, "TxtSearch_Contains").Text = "as"
                ' Lets the text change run the filter before the list is read.
                Idle()
                Dim Lst As Telerik.WinControls.UI.RadListControl = Ctl(Of Telerik.WinControls.UI.RadListControl)(F, "LST")
                Assert.Equal({"Aswan"}, Lst.Items.Select(Function(I) I.Text).ToArray)
                Lst.SelectedItem = Lst.Items(0)
                Shot(F, "FrmFilterComboItems")
                Press(F, "BtnSave")
            End Using
            Assert.Equal(3, Combo.GetCodex)
        End Using
    End Sub

    <Fact>
    Public Sub FilterComboItems_SaysSoAndClosesForAComboWithoutItems()
        StartSession()
        Using Combo As New ComboX2, Boxes As New CoreDialogs
            Using F As New FrmFilterComboItems(Combo, "City")
                ' Called directly with no WhenOpen, since for a combo without items the form is
                ' expected to close by itself after one message.
                F.ShowDialog()
                Assert.False(F.Visible)
            End Using
            Assert.Single(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub TextPadViewer_ShowsTheTextReadOnly()
        ' The third argument becomes the form's caption, as F.Text shows.
        Using F As New FrmTextPadViewer("Error details", "line one" & vbCrLf & "line two", "Viewer")
            Open(F)
            Shot(F, "FrmTextPadViewer")
            Dim T As TextBox = Ctl(Of TextBox)(F, "TxtDetails")
            Assert.Equal("line one" & vbCrLf & "line two", T.Text)
            Assert.True(T.ReadOnly)
            Assert.Equal("Viewer", F.Text)
        End Using
    End Sub

    <Fact>
    Public Sub IndustryLocalization_RenamesACaptionAndResetsIt()
        StartSession()
        Dim Field As Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields = Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SubGroup_single
        Dim Key As String = Softex_IndustryLocalization_Setup_Class.GetKeyName(Field)
        ' Drops the key so the field starts from its default caption, which the reset must bring
        ' back.
        DropSetupKey(Key)
        ' CoreDialogs("Yes") answers the screen's questions with Yes. The name dialog gets a value
        ' padded with spaces, which must be stored trimmed as "Fabric".
        Using F As New FrmIndustryLocalization, Boxes As New CoreDialogs("Yes"), Name As New WhenOpen("FrmGetMsg", Sub(D)
                                                                                                                       CType(D.Controls("TxtValue"), TextBox).Text = "  Fabric  "
                                                                                                                       CType(D.Controls("BtnOK"), Button).PerformClick()
                                                                                                                   End Sub)
            Open(F)
            Ctl(Of ComboX2)(F, "txttype").LockOnKey(FrmIndustryLocalization.EnumOptionType.Items)
            Dim Lst As ListX2 = Ctl(Of ListX2)(F, "Lst")
            Lst.SelectedItem = Lst.Items.Cast(Of ListItem).First(Function(I) CInt(I.MyValue) = Field)
            Shot(F, "FrmIndustryLocalization")
            Press(F, "BtModify")
            Assert.Equal(1, Name.Done)
            Assert.Equal("Fabric", CoreSql("select keyvalue from softexsetup where keyname=@k", "@k", Key))
            Assert.Equal("Fabric", Softex_IndustryLocalization_Setup_Class.GetItems_SubGroup_Single)
            Press(F, "btnreset")
            Assert.Null(CoreSql("select keyvalue from softexsetup where keyname=@k", "@k", Key))
            ' After the reset the key row is gone and the getter falls back to "Sub Group".
            Assert.Equal("Sub Group", Softex_IndustryLocalization_Setup_Class.GetItems_SubGroup_Single)
            ' Three messages are raised across the modify and reset steps together.
            Assert.Equal(3, Boxes.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsItemsReservations_LocksAnOrderedItemFromAStoresFreeStock()
        StartSession()
        GrantedPermissions.Add(830)
        Dim K As String = CoreKey().ToString, Today_ As Integer = getdatex(Today)
        Dim Client As Integer = InsertRow("clients", "Name", "Client " & K, "Status", 1, "Branch", -1)
        Dim Store As Integer = InsertRow("stores", "Name", "Store " & K, "Status", 1, "Branch", -1)
        Dim Item As Integer = InsertRow("items", "Name", "Cable " & K, "Code", "C-" & K, "Status", 1, "Itemtype", 1)
        ' The invoice is dated three days back. It is the one order the history lists and the
        ' document of the 2-unit sale below.
        Dim Invoice As Integer = InsertRow("Documents", "Code", 41, "Doctype", CInt(SystemEnums.EnumDocTypes.Sales_Invoice), "Store", Store, "Movedate", Today_ - 3, "Sidecode", Client, "Coin", 0, "Coinrate", 1D)
        ' This adds the 10 units in stock that the free-stock figure starts from.
        InsertRow("Itemmoves", "Movedate", Today_ - 5, "Store", Store, "Itemcode", Item, "Qtyin", 10D, "Qtyout", 0D, "Price", 4D, "Document", 0)
        InsertRow("Itemmoves", "Movedate", Today_ - 3, "Store", Store, "Itemcode", Item, "Qtyin", 0D, "Qtyout", 2D, "Price", 6D, "Document", Invoice)
        ' An existing lock of 1 unit, valid ten days. It is the one row in the locks grid and is
        ' taken out of the free stock.
        InsertRow("ClientsItemsLocks", "ClientID", Client, "ItemCode", Item, "Store", Store, "QTY", 1D, "Scode", 1, "LockStatus", 1, "LockValidTill", Today_ + 10)
        Touch("stores", "items")
        Using F As New FrmClientsItemsReservations(Client, "Client " & K), Boxes As New CoreDialogs, Qty As New WhenOpen("FrmGetMsg", Sub(D)
                                                                                                                                        CType(D.Controls("TxtValue"), TextBox).Text = "2"
                                                                                                                                        CType(D.Controls("BtnOK"), Button).PerformClick()
                                                                                                                                    End Sub)
            Open(F)
            Dim Locks As Telerik.WinControls.UI.RadGridView = Ctl(Of Telerik.WinControls.UI.RadGridView)(F, "GRD_LockedItems")
            Assert.Equal(1, Locks.Rows.Count)
            Shot(F, "FrmClientsItemsReservations.Locks")
            Ctl(Of Telerik.WinControls.UI.RadPageView)(F, "RadPagesControl").SelectedPage = Ctl(Of Telerik.WinControls.UI.RadPageViewPage)(F, "TabClientCommonItems")
            ' The date filter must be on its first entry for the three-day-old order to be loaded.
            Assert.Equal(0, Ctl(Of ComboX2)(F, "txtClientOrderHistory_DateFilter").SelectedIndex)
            Press(F, "BtnLoadOrdersHistory")
            Dim Orders As Telerik.WinControls.UI.RadGridView = Ctl(Of Telerik.WinControls.UI.RadGridView)(F, "GrdOrdersHistory")
            Assert.Equal(1, Orders.Rows.Count)
            Shot(F, "FrmClientsItemsReservations.Orders")
            ' Clicking the lock button of the order row shows a button per store with its free
            ' stock.
            ClickCell(Orders, "btnlockitem", 0)
            ' The free stock: 10 in, 2 sold, 1 locked.
            Dim StoreButton As Button = Ctl(Of Button)(F, "btnstore_" & Store)
            Assert.Contains("7.00", StoreButton.Text)
            Shot(F, "FrmClientsItemsReservations.Stock")
            ' The store button opens FrmGetMsg for the quantity, which WhenOpen answers with 2.
            ' The new lock joins the grid as a second row.
            StoreButton.PerformClick()
            Idle()
            Assert.Equal(1, Qty.Done)
            Assert.Equal(2, Locks.Rows.Count)
            ' The new lock of 2 is expected to be valid for thirty days from today.
            Assert.Equal(Today_ + 30, CInt(CoreSql("select LockValidTill from ClientsItemsLocks where ClientID=@c and QTY=2", "@c", Client)))
            Assert.Single(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub ClientsItemsReservations_DeletesTheUsersOwnLock()
        StartSession()
        GrantedPermissions.Add(833)
        Dim K As String = CoreKey().ToString
        Dim Client As Integer = InsertRow("clients", "Name", "Client " & K, "Status", 1, "Branch", -1)
        Dim Lock As Integer = InsertRow("ClientsItemsLocks", "ClientID", Client, "ItemCode", 0, "Store", 0, "QTY", 3D, "Scode", 1, "LockStatus", 1, "LockValidTill", getdatex(Today) + 5)
        Using F As New FrmClientsItemsReservations(Client, "Client " & K), Boxes As New CoreDialogs("Yes")
            Open(F)
            Dim Locks As Telerik.WinControls.UI.RadGridView = Ctl(Of Telerik.WinControls.UI.RadGridView)(F, "GRD_LockedItems")
            ' The delete acts on the current row, so the single lock is made current first.
            Locks.CurrentRow = Locks.Rows(0)
            ' The context menu item is a component, not a control, so MenuOf reads it from the
            ' form's property of that name.
            MenuOf(F, "MnuDeleteLockedItems").PerformClick()
            Idle()
            Assert.Equal(0, Locks.Rows.Count)
            Assert.Equal(0, CInt(CoreSql("select count(*) from ClientsItemsLocks where Serial=@s", "@s", Lock)))
            ' Two messages are expected for the delete; CoreDialogs answers Yes to them.
            Assert.Equal(2, Boxes.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DynamicRadGrid_ShowsTheTableAsAskedAndSavesItToExcel()
        StartSession()
        Dim Sum As New SummaryRowFormatStrings(enumFormatStrings.DecimalFormat, Telerik.WinControls.UI.GridAggregateFunction.Sum)
        ' Branch is used for grouping, which gives one group descriptor. Name moves to index 0
        ' with width 120, and amount takes the decimal format with a sum row. Serial has no
        ' setting and is expected hidden.
        Dim Columns As New List(Of ColumnsSettings) From {
            New ColumnsSettings("branch", "Branch", UseInGrouping:=True),
            New ColumnsSettings("name", "Client", NewIndex:=0, ColWidth:=120),
            New ColumnsSettings("amount", "Amount", ColFormat:=enumFormatStrings.DecimalFormat, SummaryRowSettings:=Sum)}
        ' CoreKey keeps the temp file name apart from other runs. The file is deleted once the
        ' form and dialog watchers are disposed.
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath, "scr-grid-" & CoreKey() & ".xls")
        Using F As New FrmDynamicRadGrid(New StandAloneGridFormOptions("Balances", Balances(), "name", True, True, True, True, False, True, Columns, True)),
              Boxes As New CoreDialogs, Save As WhenOpen = WhenOpen.SaveAs(File)
            Open(F)
            Dim Grid As Telerik.WinControls.UI.RadGridView = Ctl(Of Telerik.WinControls.UI.RadGridView)(F, "Data1")
            Assert.Equal("Client", Grid.Columns("name").HeaderText)
            Assert.Equal(0, Grid.Columns("name").Index)
            Assert.Equal("{0:N2}", Grid.Columns("amount").FormatString)
            Assert.False(Grid.Columns("serial").IsVisible)
            Assert.Equal(1, Grid.GroupDescriptors.Count)
            ' The sum of the amount column is 1000 + 0 + 250.5 = 1250.5, printed in N2 format.
            Assert.Equal("Sum = " & 1250.5D.ToString("N2"), Grid.SummaryRowsBottom(0)(0).GetSummaryText(Grid.Rows, Grid.Columns("amount")))
            ' Ticking the advanced search check box is expected to turn on the grid's filter row.
            Ctl(Of CheckBox)(F, "chkAdvancesSearch").Checked = True
            Assert.True(Grid.EnableFiltering)
            Shot(F, "FrmDynamicRadGrid")
            ' Saving opens the save-file dialog, which WhenOpen.SaveAs answers with the temp file
            ' name. The file is then read back as text.
            Press(F, "btnsave")
            Assert.Equal(1, Save.Done)
            Dim Sheet As String = IO.File.ReadAllText(File)
            Assert.Contains("Balances", Sheet)
            Assert.Contains("Nile Traders", Sheet)
            Assert.Single(Boxes.Messages)
        End Using
        IO.File.Delete(File)
    End Sub

    <Fact>
    Public Sub DynamicRadGridReports_ShowsNameAndTheCustomFieldsAndSavesThemToExcel()
        StartSession()
        Dim T As New DataTable
        T.Columns.Add("serial", GetType(Integer)) : T.Columns.Add("name", GetType(String))
        ' The column's caption "Tax card" is expected to become its header. The "other" column
        ' must not be shown or saved.
        T.Columns.Add("dcol1", GetType(String)).Caption = "Tax card" : T.Columns.Add("other", GetType(String))
        T.Rows.Add(1, "Nile Traders", "TX-11", "hidden") : T.Rows.Add(2, "Delta Foods", "TX-12", "hidden")
        Dim File As String = IO.Path.Combine(IO.Path.GetTempPath, "scr-fields-" & CoreKey() & ".xls")
        Using F As New FrmDynamicRadGridReports("Custom fields", T, FrmDynamicRadGridReports.EnumReportType.CustomFieldsReport),
              Boxes As New CoreDialogs, Save As WhenOpen = WhenOpen.SaveAs(File)
            Open(F)
            Dim Grid As Telerik.WinControls.UI.RadGridView = Ctl(Of Telerik.WinControls.UI.RadGridView)(F, "GRD")
            ' Only name and dcol1 are shown; serial and other are left out of the custom-fields
            ' grid.
            Assert.Equal({"name", "dcol1"}, Grid.Columns.Cast(Of Telerik.WinControls.UI.GridViewColumn).Select(Function(C) C.Name).ToArray)
            Assert.Equal("Tax card", Grid.Columns("dcol1").HeaderText)
            Assert.Equal(2, Grid.Rows.Count)
            Shot(F, "FrmDynamicRadGridReports")
            Press(F, "btnsave")
            Assert.Equal(1, Save.Done)
            Dim Sheet As String = IO.File.ReadAllText(File)
            Assert.Contains("TX-12", Sheet)
            ' The "other" column is absent from the saved file too, not only from the grid.
            Assert.DoesNotContain("hidden", Sheet)
            Assert.Single(Boxes.Messages)
        End Using
        IO.File.Delete(File)
    End Sub

    ''' <summary>Client balances in two branches (serial is not shown).</summary>
    Private Shared Function Balances() As DataTable
        ' Three clients in two branches, amounts summing to 1250.5. The grouping by branch gives
        ' two groups.
        Dim T As New DataTable
        T.Columns.Add("serial", GetType(Integer)) : T.Columns.Add("branch", GetType(String))
        T.Columns.Add("name", GetType(String)) : T.Columns.Add("amount", GetType(Decimal))
        T.Rows.Add(1, "Cairo", "Nile Traders", 1000D) : T.Rows.Add(2, "Cairo", "Delta Foods", 0D) : T.Rows.Add(3, "Alexandria", "Sea Port", 250.5D)
        Return T
    End Function

    ''' <summary>A small tree: Assets (Cash, Bank) and Liabilities.</summary>
    Private Shared Function Tree() As DataTable
        ' Father 0 marks a top node: Assets and Liabilities are the roots, and Cash and Bank sit
        ' under Assets.
        Dim T As New DataTable
        T.Columns.Add("serial", GetType(Integer)) : T.Columns.Add("name", GetType(String)) : T.Columns.Add("father", GetType(Integer))
        T.Rows.Add(1, "Assets", 0) : T.Rows.Add(2, "Cash", 1) : T.Rows.Add(3, "Bank", 1) : T.Rows.Add(4, "Liabilities", 0)
        Return T
    End Function

End Class
