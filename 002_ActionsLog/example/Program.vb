Imports ActionsLog
Imports SoftexEngine

''' <summary>
''' Does the host program's part for ActionsLog: connects it to the database named in the settings
''' as the settings' user and language, records a few org-chart events (with a row snapshot,
''' a master/detail snapshot and key/value details, then moves one to another side code), and
''' opens the events log on them.
''' </summary>
Module Program

    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Lang = CType([Enum].Parse(GetType(Languages), My.Settings.Language), Languages)

        Dim DB As New SoftexSQLDB()
        With DB
            .ServerName = My.Settings.SqlServer
            .DatabaseName = My.Settings.Database
            .Login = My.Settings.Login
            .Password = My.Settings.Password
        End With

        Using Actions As New Actions_MarketControl(DB, My.Settings.UserCode, My.Settings.UserName)
            ' The chart that the events are about: its levels, and their employees.
            Dim Levels As New DataTable("BasicTbl")
            Levels.Columns.Add("RelationCol", GetType(Integer)).Caption = "Invisible"
            Levels.Columns.Add("Level", GetType(String))
            Levels.Rows.Add(1, "Head office")
            Levels.Rows.Add(2, "Sales")
            Dim Employees As New DataTable("DataTbl")
            Employees.Columns.Add("RelationCol", GetType(Integer)).Caption = "Invisible"
            Employees.Columns.Add("Employee", GetType(String))
            Employees.Columns.Add("Salary", GetType(Decimal))
            Employees.Rows.Add(1, "Mona", 5200.5D)
            Employees.Rows.Add(2, "Karim", 4100D)
            Employees.Rows.Add(2, "Hala", 3900D)
            Dim Chart As New DataSet("Chart")
            Chart.Tables.Add(Levels)
            Chart.Tables.Add(Employees)

            Dim Details As New List(Of Pairs) From {New Pairs With {.KeyName = "Chart", .KeyValue = "Main"},
                                                    New Pairs With {.KeyName = "Levels", .KeyValue = "2"}}
            Actions.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_AddChart, "Chart ""Main"" added", 100, 1, Chart, GlobalFunctions.EnumRawDataType.DataSet, Details)
            Actions.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_AddLevel, "Level ""Sales"" added", 100, 2, Levels.Rows(1), GlobalFunctions.EnumRawDataType.DataRow,
                                New List(Of Pairs) From {New Pairs With {.KeyName = "Level", .KeyValue = "Sales"}})
            Actions.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_AddLevelEmp, "Karim and Hala joined Sales", 999, 3, Employees, GlobalFunctions.EnumRawDataType.DataTable, Nothing)
            ' The last event was filed under a temporary side code; it moves to the chart's.
            Actions.MoveEvent(100, 999, Actions_MarketControl.EnumActions.OrgChart_AddLevelEmp)
        End Using

        Dim Users As New DataTable("Users")
        Users.Columns.Add("serial", GetType(Integer))
        Users.Columns.Add("name", GetType(String))
        Users.Rows.Add(My.Settings.UserCode, My.Settings.UserName)

        Application.Run(New FrmSecurityLogs(Users, Actions_MarketControl.EnumActions.OrgChart_All))
    End Sub

End Module
