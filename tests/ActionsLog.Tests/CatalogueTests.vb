Imports SoftexEngine
Imports Xunit

''' <summary>The action-type catalogues and the host's registration.</summary>
<Collection("Lang")>
Public Class CatalogueTests

    <Fact>
    Public Sub Actions_DTC_registers_its_user_and_a_two_level_catalogue_with_each_type_once()
        ' Constructing Actions_DTC registers user 12 "clerk" and its catalogue in Initilization's
        ' shared fields, which are read back below.
        Using A As New Actions_DTC(NewDB(), 12, "clerk")
            Dim Tbl As DataTable = Initilization.actionTypeTbl
            Assert.Equal(12, Initilization.Scode)
            Assert.Equal("clerk", Initilization.UserName)
            Dim Serials As List(Of Integer) = Tbl.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("serial"))).ToList
            ' A serial repeated in the catalogue would leave fewer distinct values than rows.
            Assert.Equal(Serials.Count, Serials.Distinct.Count)
            For Each R As DataRow In Tbl.Rows
                Dim Parent As Integer = CInt(R("parent"))
                ' A parent of 0 marks a group row directly under the root.
                If Parent <> 0 Then
                    ' The parent is a group row, and groups hang from AllActions (0).
                    Dim Group As DataRow = Tbl.Select("serial=" & Parent).Single
                    Assert.Equal(0, CInt(Group("parent")))
                End If
            Next
            ' The row keyed by Branches_Add's integer value carries that action's English caption.
            Assert.Equal("Add Branch", CStr(Tbl.Select("serial=" & CInt(Actions_DTC.EnumActions.Branches_Add)).Single()("name")))
            ' Every action but AllActions (0, the root) has its row.
            Assert.Empty([Enum].GetValues(GetType(Actions_DTC.EnumActions)).Cast(Of Integer).Where(Function(V) V <> 0 AndAlso Tbl.Select("serial=" & V).Length = 0))
        End Using
    End Sub

    <Fact>
    Public Sub Actions_MarketControl_captions_follow_the_language()
        ' Lang is shared by the whole collection, so it is saved here and restored in Finally even
        ' when an assert fails.
        Dim Saved As Languages = Lang
        Try
            Lang = Languages.Arabic
            Using A As New Actions_MarketControl(NewDB(), 1, "u")
                ' With Arabic selected, the caption comes back in Arabic.
                Assert.Equal("إضافة هيكل وظيفى", A.GetDefText(Actions_MarketControl.EnumActions.OrgChart_AddChart))
                ' The MarketControl catalogue has 11 rows.
                Assert.Equal(11, Initilization.actionTypeTbl.Rows.Count)
            End Using
            Lang = Languages.English
            Using A As New Actions_MarketControl(NewDB(), 1, "u")
                ' A fresh instance rebuilds the catalogue in the new language; row 0 is the
                ' all-actions root.
                Assert.Equal("All Organization Chart Actions", CStr(Initilization.actionTypeTbl.Rows(0)("name")))
            End Using
        Finally
            Lang = Saved
        End Try
    End Sub

    <Fact>
    Public Sub Initialize_EventsLog_registers_the_hosts_database_and_user()
        Dim Side As Integer = NewSide()
        ' Registration by the host itself, without constructing an actions class.
        Initilization.Initialize_EventsLog(NewDB(), 44, "host user", Nothing)
        ' The action type is given as the plain integer 2, and no transaction is passed.
        GlobalFunctions.AddNewEvent(2, "by host", Side, 0, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing)
        ' The event's scode comes from the user registered just before.
        Assert.Equal(44, CInt(EventsOf(Side).Rows(0)("scode")))
    End Sub

End Class
