Imports System.Windows.Forms
Imports MC_Shared
Imports MC_Shared.MCSecurity.Documents
Imports SoftexEngine
Imports Xunit

''' <summary>
''' The rules and error paths 003's core jobs rest on: the voucher date locks, the time-zone and
''' coin settings, document names and types by setup, the branch filter, and the base form's
''' save prompt.
''' </summary>
<Collection("Lang")>
Public Class CoreRuleTests

    ''' <summary>
    ''' The setup key names are read once from the enum, so each test sets and drops the same rows
    ''' the library reads its locks and offset from.
    ''' </summary>
    Private Shared ReadOnly DayLock As String = SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Limit_Adding_New_Records_ToCurrentDay)
    Private Shared ReadOnly MonthLock As String = SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Limit_Adding_New_Records_ToCurrentMonth)
    Private Shared ReadOnly TimeZone As String = SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.TimeZone_OffSetHours)

    <Fact>
    Public Sub VoucherDates_FollowTheDayAndMonthLocksOnTheServerDate()
        StartSession()
        Dim Today As Integer = ServerDay()
        Try
            ' With neither lock set, even a day more than a year back is accepted.
            Assert.True(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(Today - 400))
            SetSetupKey(DayLock, "1")
            ' With the day lock on, only the server's current day passes and the day before it is
            ' refused.
            Assert.True(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(Today))
            Assert.False(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(Today - 1))
            DropSetupKey(DayLock)
            SetSetupKey(MonthLock, "1")
            ' The first of the current month is built from the server day through getdate and back
            ' through getdatex. Under the month lock it passes, while the day before it, the last
            ' day of the previous month, is refused.
            Dim FirstOfMonth As Integer = getdatex(New Date(getdate(Today).Year, getdate(Today).Month, 1))
            Assert.True(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(FirstOfMonth))
            Assert.False(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(FirstOfMonth - 1))
            ' The same month one year back is refused too, so the lock takes the year into account
            ' as well as the month.
            Assert.False(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(getdatex(getdate(Today).AddYears(-1))))
        Finally
            DropSetupKey(DayLock)
            DropSetupKey(MonthLock)
        End Try
    End Sub

    <Fact>
    Public Sub VoucherDates_AreRefusedWhenTheServerCannotBeReached()
        StartSession()
        ' The lock goes into the local cache only, not the table. The StartSession at the end
        ' reloads the keys from the database, which clears it without a Finally.
        SoftexSetupCode.UpdateSoftexSetupKeyinLocalCache(DayLock, "1")
        ' This is read before the database is swapped, because ServerDay queries through
        ' StartupRoutines.DB.
        Dim Today As Integer = ServerDay()
        StartupRoutines.DB = UnreachableDB()
        ' When the server date can't be read, even today is refused.
        Assert.False(SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings(Today))
        StartSession()
    End Sub

    <Fact>
    Public Sub TimeZoneOffset_RoundsTheKeyAndShiftsDates()
        StartSession()
        Try
            SetSetupKey(TimeZone, "2.5")
            ' The key 2.5 reads back as 2, so the offset comes out in whole hours.
            Assert.Equal(2, SoftexSetupKeys.GetTimeZone_Offset_Hours)
            SetSetupKey(TimeZone, "3")
            Dim Tbl As New DataTable
            Tbl.Columns.Add("servernow", GetType(Date))
            Tbl.Rows.Add(#1/5/2024 10:00:00 PM#)
            ' With an offset of 3, a server time of 10 PM becomes 1 AM, which crosses midnight
            ' into the next day.
            SharedFunctions.ShapeDataWithTimeZoneModifier(Tbl, "servernow", True)
            Assert.Equal(#1/6/2024 1:00:00 AM#, Tbl.Rows(0)("servernow"))
            WebAccess.Working_Under_WebEnvironment = True
            ' In the web environment the offset is 0 whatever the key holds. The Finally puts the
            ' flag back for the other tests.
            Assert.Equal(0, SoftexSetupKeys.GetTimeZone_Offset_Hours)
        Finally
            WebAccess.Working_Under_WebEnvironment = False
            DropSetupKey(TimeZone)
        End Try
    End Sub

    <Fact>
    Public Sub InventoryPacks_PassOverAnUnknownItemANullQuantityAndADeletedRow()
        StartSession()
        Dim PacksKey As String = SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Allow_Inventory_ItemsPacks_Calculation)
        Dim AskKey As String = SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Allow_Generating_Inventory_Reports_With_Pack_or_Unit)
        ' Item 1 comes in packs of 12 and has no unit name; item 99 is not in the cache.
        Dim Items As New DataTable
        Items.Columns.Add("serial", GetType(Integer)) : Items.Columns.Add("name") : Items.Columns.Add("code") : Items.Columns.Add("partno")
        Items.Columns.Add("unit") : Items.Columns.Add("packsize", GetType(Integer)) : Items.Columns.Add("ename")
        Items.Rows.Add(1, "Rice", "R1", "", Nothing, 12)
        ' Each call builds a fresh table because the shaping changes rows in place. Item 1 has
        ' rows of 24 and 12, and item 99 has a row of 5.
        Dim Stock = Function()
                        Dim T As New DataTable
                        T.Columns.Add("item", GetType(Integer)) : T.Columns.Add("name") : T.Columns.Add("qty", GetType(Decimal))
                        T.Rows.Add(1, "Rice", 24D) : T.Rows.Add(99, "Loose", 5D) : T.Rows.Add(1, "Rice", 12D)
                        ' AcceptChanges comes first so that Delete marks the row Deleted and
                        ' leaves it in the table. Deleting a row still in the Added state would
                        ' detach it instead.
                        T.AcceptChanges()
                        T.Rows(2).Delete()
                        Return T
                    End Function
        Try
            SetSetupKey(PacksKey, "1")
            Dim Packs As DataTable = Stock()
            ' With the packs key on, item 1's 24 units become 24 / 12 = 2 packs. Item 99 keeps its
            ' 5 because it is not in the items cache, and the deleted row is passed over rather
            ' than read.
            FastCache.ShapeInventoryDataTable_BasedOn_SystemSettings(Packs, Items, Nothing, Nothing, "item", "qty", False, AppendUnitOnItemNameCol_:=New OptionalParameters.OptionalString(True, "name"))
            Assert.Equal({2D, 5D}, {CDec(Packs.Rows(0)("qty")), CDec(Packs.Rows(1)("qty"))})
            ' The unit is appended to the name after padding and a separator. Item 1 has no unit
            ' name, so only the padding and separator are added.
            Assert.Equal("Rice    |", Packs.Rows(0)("name"))
            Assert.Equal(DataRowState.Deleted, Packs.Rows(2).RowState)
            DropSetupKey(PacksKey)
            SetSetupKey(AskKey, "1")
            Dim Chosen As DataTable = Stock()
            Chosen.Rows(1)("qty") = DBNull.Value
            ' Under the ask key, Pack_Or_Unit_Default_Value_ True chooses packs, so 24 again
            ' becomes 2. The null quantity stays null.
            FastCache.ShapeInventoryDataTable_BasedOn_SystemSettings(Chosen, Items, Nothing, Nothing, "item", "qty", Pack_Or_Unit_Default_Value_:=New OptionalParameters.OptionalBoolean(True, True))
            Assert.Equal(2D, CDec(Chosen.Rows(0)("qty")))
            Assert.True(IsDBNull(Chosen.Rows(1)("qty")))
        Finally
            DropSetupKey(PacksKey)
            DropSetupKey(AskKey)
        End Try
    End Sub

    <Fact>
    Public Sub LocalCoin_TakesItsNameFromSetupBeforeTheAssignedOne()
        StartSession()
        Try
            ' With no setup key, the name that was assigned is the one returned.
            DropSetupKey("localcoinname")
            SharedFunctions.LocalCoinName = "Pound"
            Assert.Equal("Pound", SharedFunctions.LocalCoinName)
            ' Once the setup key exists, it overrides the assigned name.
            SetSetupKey("localcoinname", "EGP")
            Assert.Equal("EGP", SharedFunctions.LocalCoinName)
            ' The coins table holds the local coin as serial 0, named from setup and at rate 1.
            Dim Local As DataRow = OfflineStorageModule.GetCoinsTbl().Select("serial=0").Single
            Assert.Equal("EGP", Local("name"))
            Assert.Equal(1D, CDec(Local("rate")))
        Finally
            SharedFunctions.LocalCoinName = Nothing
            DropSetupKey("localcoinname")
        End Try
    End Sub

    <Fact>
    Public Sub DocumentNames_AndTypes_FollowTheSetup()
        StartSession()
        Dim NameKey As String = SoftexSetupKeys.GetVoucherOption_KeyName(SystemEnums.EnumDocTypes.Sales_Return, SoftexSetupKeys.EnumDocumentOption.Document_CustomName)
        Try
            SetSetupKey(NameKey, "Credit Note")
            Assert.Equal("Credit Note", SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Return))
            ' Passing False skips the custom name and gives the built-in one.
            Assert.Equal("Sales Return Voucher", SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Return, False))
            ' A custom name of blanks only counts as no custom name, so the built-in name comes
            ' back.
            SetSetupKey(NameKey, "   ")
            Assert.Equal("Sales Return Voucher", SharedFunctions.GetDocname(SystemEnums.EnumDocTypes.Sales_Return))
            ' The production document type is listed only while the industrial key is set.
            DropSetupKey("industrial")
            Assert.DoesNotContain(CInt(SystemEnums.EnumDocTypes.Production_from_Factory_to_Store), Types())
            SetSetupKey("industrial", "1")
            Assert.Contains(CInt(SystemEnums.EnumDocTypes.Production_from_Factory_to_Store), Types())
        Finally
            DropSetupKey(NameKey)
            DropSetupKey("industrial")
        End Try
    End Sub

    <Fact>
    Public Sub Lookups_ShowTheUsersBranchAndTheSharedRowsOnly()
        ' Two keys of the test's own serve as branch codes, so safes made by other tests never
        ' fall into either branch.
        Dim Mine As Integer = CoreKey(), Other As Integer = CoreKey()
        StartSession(Branch:=Mine)
        Dim Names As String() = {"Safe " & CoreKey(), "Safe " & CoreKey(), "Safe " & CoreKey()}
        ' Three safes are inserted: one in the user's branch, one shared under branch -1 and one
        ' in another branch.
        CoreSql("insert into safes (name, status, branch) values (@a, 1, @mine); insert into safes (name, status, branch) values (@b, 1, -1); insert into safes (name, status, branch) values (@c, 1, @other)",
                "@a", Names(0), "@b", Names(1), "@c", Names(2), "@mine", Mine, "@other", Other)
        Dim Shown As List(Of String) = OfflineStorageModule.GetSafesTbl().Rows.Cast(Of DataRow).Select(Function(R) CStr(R("name"))).ToList
        Assert.Contains(Names(0), Shown)
        Assert.Contains(Names(1), Shown)
        Assert.DoesNotContain(Names(2), Shown)
    End Sub

    <Fact>
    Public Sub ChildBase_NeitherAsksWhenNothingChangedNorSavesOnNo()
        StartSession()
        ' CoreDialogs answers "No" to each message box, from a timer that fires while the box's
        ' loop runs.
        Using F As New RecordsForm, D As New CoreDialogs("No")
            F.Show()
            ' This lets the shown form handle its pending messages, so the list is filled before
            ' indexes are selected.
            Application.DoEvents()
            F.Records.SelectedIndex = 0
            ' Moving between records without an edit opens no prompt.
            F.Records.SelectedIndex = 1
            Assert.Empty(D.Messages)
            F.Field.Text = "changed"
            ' After an edit, moving away asks once. Answering No saves nothing and the move still
            ' goes ahead, so LoadItem shows record 0 again.
            F.Records.SelectedIndex = 0
            Assert.Single(D.Messages)
            Assert.Empty(F.Saved)
            Assert.Equal("Cotton", F.Field.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Returns the serials of every document type the library lists under the current setup.
    ''' </summary>
    Private Shared Function Types() As List(Of Integer)
        Return SharedFunctions.GetAllDocTypes_DataTable().Rows.Cast(Of DataRow).Select(Function(R) CInt(R("serial"))).ToList
    End Function

    ''' <summary>A master/detail screen on ChildBase: two records, one field.</summary>
    Private Class RecordsForm
        Inherits ChildBase
        Public ReadOnly Field As New TextBox With {.Name = "txtname"}
        ''' <summary>
        ''' Each SaveData call adds to this list, so an empty list proves that nothing was saved.
        ''' </summary>
        Public ReadOnly Saved As New List(Of String)
        ''' <summary>
        ''' The texts are kept in the order the list is filled, because LoadItem and SaveData index
        ''' this list by the list's SelectedIndex.
        ''' </summary>
        Private ReadOnly Stored As New List(Of String) From {"Cotton", "Linen"}
        Public Sub New()
            ' The field is placed on a page of the base form's tab1.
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
