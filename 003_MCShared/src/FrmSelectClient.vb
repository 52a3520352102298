' A dialog for searching clients and picking one. Filter boxes supply the criteria, and FillTable
' refreshes the local table Tablex. It gets its rows either from the cached clients table,
' filtered through a DataView built from GetFilterStr, or from a server search through
' ClientAccount. The grid is bound to Tablex. SaveData copies the chosen row's serial and name
' into Startx and UserStr and hides the form; the add-client button instead sets IsNewClientAdded
' and hides it. FillTable(True) must run before StyleGrid, because it creates the columns that
' StyleGrid looks up by name.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Currency_Str
Imports SoftexEngine.Data_Handling_Modules
Imports System.Text
Public Class FrmSelectClient
    Inherits AddBase

#Region " Variables     "
    ''' <summary>
    ''' Set to True only when the add-client dialog closes without being cancelled. In that case
    ''' Startx holds no selection, so callers must check this flag first.
    ''' </summary>
    Public Property IsNewClientAdded() As Boolean
#End Region

#Region " Form Actions "
    ''' <summary>
    ''' Up and Down move the grid row even while the focus sits in a filter box, and F1 acts like
    ''' the add-client button.
    ''' </summary>
    Private Sub FrmSelectClient_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Up
                    SelectNextRowInGrid(-1)
                Case Keys.Down
                    SelectNextRowInGrid(1)
                Case Keys.F1
                    BtnAddNewClient.PerformClick()
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Moves the current cell by the offset but only within the grid's bounds. For example, with 5
    ''' rows and row 4 current, +1 gives 5, which is not less than 5, so nothing changes.
    ''' </summary>
    Private Sub SelectNextRowInGrid(ByVal Index_Plus As Integer)
        Dim Grd_RowCount As Integer = Grd.Rows.Count
        If Grd_RowCount > 0 Then
            Dim Grd_CurrentRowIndex As Integer
            ' With no current row the index stays 0, so pressing Down then selects row 1, not row
            ' 0.
            If Not IsNothing(Grd.CurrentRow) Then Grd_CurrentRowIndex = Grd.CurrentRow.Index
            If Grd_CurrentRowIndex + Index_Plus < Grd_RowCount And Grd_CurrentRowIndex + Index_Plus >= 0 Then
                ' Because the grid uses FullRowSelect, setting the first cell selects the whole
                ' row.
                Grd.CurrentCell = Grd.Rows.Item(Grd_CurrentRowIndex + Index_Plus).Cells(0)
            End If
        End If
    End Sub

    Private Sub txtcity_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcity.Enter
        Me.Cursor = Cursors.WaitCursor
        With txtcity
            ' Lists are fetched on the first focus only. Until then a box holds just the key-0
            ' "all" item added in Load.
            If Not .IsListLoaded Then
                .LoadData(GetCities(False).DefaultView, .Text, 0)
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtbranch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtbranch.Enter
        Me.Cursor = Cursors.WaitCursor
        With txtbranch
            If Not .IsListLoaded Then
                .LoadData(OfflineStorageModule.GetBranchesTbl(False).DefaultView, .Text, 0)
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtarea_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtarea.Enter
        Me.Cursor = Cursors.WaitCursor
        With txtarea
            If Not .IsListLoaded Then
                Dim sqlstr As String = ""
                ' Codex 0 is the "all" placeholder, so the area list is filtered only when a real
                ' city is chosen; city 7 gives "city=7".
                If txtcity.GetCodex <> 0 Then
                    sqlstr = "city=" & txtcity.GetCodex
                End If
                .LoadData(GetAreas(False).DefaultView, sqlstr, .Text, 0)
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub Txtctype_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtctype.Enter
        Me.Cursor = Cursors.WaitCursor
        With txtctype
            If Not .IsListLoaded Then
                .LoadData(GetCtypes(False).DefaultView, "كل التصنيفات", 0)
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub txtcity_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtcity.SelectedIndexChanged
        Me.Cursor = Cursors.WaitCursor
        ' Areas are reloaded for the new city only once the city list has really been loaded.
        If txtcity.IsListLoaded Then
            txtarea.LoadData(GetAreas(False).DefaultView, If(txtcity.GetCodex <> 0, "city=" & txtcity.GetCodex, ""), "جميع المناطق", 0)
        End If
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Builds a DataView RowFilter, used only by the cache path of LoadData. It starts with "serial
    ''' &lt;&gt; 0" so that every optional clause can begin with " and". A key of 0 adds no clause.
    ''' For a name of O'Neil and city 3 the result is "serial &lt;&gt; 0 and name like '%O''Neil%'
    ''' and city=3".
    ''' </summary>
    Private Function GetFilterStr() As String
        Dim SQLFilterString As StringBuilder = New StringBuilder("serial <> 0")
        With SQLFilterString
            If txtname.Text.Length > 0 Then
                .Append(" and name like '%").Append(txtname.Text.Replace("'", "''")).Append("%'")
            End If
            If txtphone.Text.Length > 0 Then
                ' One phone text is matched against both the phone and mobile columns.
                .Append(" and (phone like '%").Append(txtphone.Text.Replace("'", "''")).Append("%' or mobile like '%").Append(txtphone.Text.Replace("'", "''")).Append("%')")
            End If
            If txtaddress.Text.Length > 0 Then
                .Append(" and address like '%").Append(txtaddress.Text.Replace("'", "''")).Append("%'")
            End If
            If txtbranch.GetCodex <> 0 Then
                ' Rows whose branch is -1 pass any branch filter.
                .Append(" and (branch=").Append(txtbranch.GetCodex).Append(" or branch=-1)")
            End If
            If txtcity.GetCodex <> 0 Then
                .Append(" and city=").Append(txtcity.GetCodex)
            End If
            If txtarea.GetCodex <> 0 Then
                .Append(" and area=").Append(txtarea.GetCodex)
            End If
            If txtctype.GetCodex <> 0 Then
                .Append(" and [ctype]=").Append(txtctype.GetCodex)
            End If
            If txtmanualcode.Text.Trim.Length > 0 Then
                ' The manual code must match exactly after trimming, unlike the other text fields,
                ' which use wildcard like matches.
                .Append(" and manualcode='").Append(txtmanualcode.Text.Trim.Replace("'", "''")).Append("'")
            End If

        End With
        Return SQLFilterString.ToString
    End Function
#End Region

#Region " Initializations, Declarations, and Loading "
    Private SearchClientsFromCache As Boolean = False 'to decide clients will be searched offline or online
    Private AllowAddNewClient As Boolean = False
    Private Branch As Integer
    ''' <summary>
    ''' The grid's only data source. FillTable(True) adds its columns once, and later searches clear
    ''' and refill the same table.
    ''' </summary>
    Private Tablex As New DataTable
    ''' <summary>
    ''' The passed table is stored through GetClients(False), which LoadData reads as the client
    ''' source. When no branch is given, the branch falls back to the user's branch.
    ''' </summary>
    Sub New(Optional ByVal _SearchClientsFromCache As Boolean = False, Optional ByVal _ClientsTBL As DataTable = Nothing, Optional ByVal _AllowAddNewClient As Boolean = False, Optional ByVal Branch_ As Integer = 0)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        SearchClientsFromCache = _SearchClientsFromCache
        GetClients(False) = _ClientsTBL
        AllowAddNewClient = _AllowAddNewClient
        Branch = Branch_
        If UserBranchCode <> 0 AndAlso Branch = 0 Then
            Branch = UserBranchCode
        End If
    End Sub
    Private Sub FrmSelectClient_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        txtname.Focus()
        DisableLastSettings = True
        Application.DoEvents()
        Me.Cursor = Cursors.WaitCursor
        With txtbranch
            ' A fixed branch limits the list to that branch and locks it, and the box is disabled
            ' when it is the user's own branch. Otherwise only the key-0 "all branches" item is
            ' offered.
            If Branch > 0 Then
                Dim BranchTBL As DataTable = OfflineStorageModule.GetBranchesTbl(False)
                .LoadData(BranchTBL.DefaultView, "serial=" & Branch, MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllBranches, 0)
                .LockOnKey(Branch)
                If UserBranchCode = Branch Then .Enabled = False
            Else
                .AddItem(MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllBranches, 0)
                .LockOnKey()
            End If
        End With
        With txtcity
            .AddItem(MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllCities, 0)
            .LockOnKey()
        End With
        With txtctype
            .AddItem(MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllClientsCategories_Ctypes, 0)
            .LockOnKey()
        End With
        With txtarea
            .AddItem(MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllAreas, 0)
            .LockOnKey()
        End With

        ' Only creates the columns and binds an empty table, so no search runs when the form
        ' opens.
        FillTable(True)
        StyleGrid()
        ' The add button appears with permission 32 or when the caller allowed adding.
        BtnAddNewClient.Visible = checksec(32) Or AllowAddNewClient
        If Screen.PrimaryScreen.WorkingArea.Width > 1024 Then
            Me.Width = 1024
            Me.CenterToScreen()
        End If
        Me.Cursor = Cursors.Arrow
    End Sub
#End Region

#Region " Procedures & Functions "
    ''' <summary>
    ''' Does nothing without a current row. The form is hidden, not closed, so the caller can still
    ''' read Startx and UserStr afterwards.
    ''' </summary>
    Protected Overrides Sub SaveData()
        If Not IsNothing(Grd.CurrentRow) Then
            If Tablex.Rows.Count = 0 Then
                Msg("لا يوجد عملاء فى قائمة البحث الحالية . . .")
            Else
                Try
                    With GetSelectedDatarow(Grd)
                        Startx = .Item("serial")
                        UserStr = .Item("name")
                    End With
                    Me.Hide()
                Catch ex As Exception
                    LogError(ex.ToString) : Connerror()
                End Try
            End If
        End If
    End Sub
    Private Sub btnsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsearch.Click
        Me.Cursor = Cursors.WaitCursor
        Dim c As Control
        ' Only the form's direct child TextBoxes are trimmed; boxes inside containers are not
        ' visited.
        For Each c In Me.Controls
            If TypeOf c Is TextBox Then c.Text = Trim(c.Text)
        Next
        FillTable()
        Me.Cursor = Cursors.Arrow
    End Sub
    Private Sub BtnAddNewClient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAddNewClient.Click
        Me.Cursor = Cursors.WaitCursor
        ' IfCancel is read after the dialog returns to learn whether a client was saved.
        Using ClientInfoForm As New AddClient(Branch)
            ClientInfoForm.AskAgainAfterSave = False
            ClientInfoForm.ShowDialog()
            If Not IfCancel Then
                IsNewClientAdded = True ', but no client number selected coz the client is new, have no serial yet
                Me.Hide()
            End If
        End Using
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub FillTable(Optional ByVal First As Boolean = False)
        If First Then
            With Tablex.Columns
                .Add("Name", GetType(String))
                .Add("Serial", GetType(Integer))
                .Add("Phone", GetType(String))
                .Add("Fax", GetType(String))
                .Add("CityName", GetType(String))
                .Add("Address", GetType(String))
            End With
        Else
            ' The grid stays bound while the rows are cleared and refilled: unbinding it would drop
            ' the columns StyleGrid set up (Mono's grid removes generated columns on unbinding).
            Tablex.Rows.Clear()
            LoadData()
        End If
        ' Marks the refilled rows as unchanged before the table is rebound.
        Tablex.AcceptChanges()
        Grd.DataSource = Tablex.DefaultView
    End Sub

    ''' <summary>
    ''' Styles the columns the grid generated from Tablex at the first bind. Turning
    ''' AutoGenerateColumns off keeps these styled columns when the table is rebound later.
    ''' </summary>
    Private Sub StyleGrid()
        With Grd
            .RowHeadersWidth = 15
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .AutoGenerateColumns = False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .DefaultCellStyle.ForeColor = Color.Black
            Dim GridIndex As New SoftexEngine.GridStyleCounter

            With .Columns("Name")
                .HeaderText = MC_SharedTranslation.MC_Translation.Fields_Common_use.ClientName
                With .DefaultCellStyle
                    .BackColor = Color.SteelBlue
                    .ForeColor = Color.White
                    .Padding = New Padding(2)
                End With
                ' The name column stays visible while the other columns scroll sideways.
                .Frozen = True
                .DisplayIndex = GridIndex.index
            End With
            With .Columns("Phone")
                .HeaderText = MC_SharedTranslation.MC_Translation.Fields_Common_use.Phone
                .DisplayIndex = GridIndex.index
            End With
            With .Columns("Fax")
                .HeaderText = MC_SharedTranslation.MC_Translation.Fields_Common_use.Fax
                .DisplayIndex = GridIndex.index
            End With
            With .Columns("CityName")
                .HeaderText = "موقع جغرافى"
                .MinimumWidth = 120
                .DisplayIndex = GridIndex.index
            End With
            With .Columns("Address")
                .HeaderText = MC_SharedTranslation.MC_Translation.Fields_Common_use.Address
                .MinimumWidth = 100
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                With .DefaultCellStyle
                    .WrapMode = DataGridViewTriState.True
                    .BackColor = Color.Beige
                End With
                .DisplayIndex = GridIndex.index
            End With
            ' Serial is hidden but kept, because SaveData reads it from the selected row.
            .Columns("Serial").Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Fills Tablex from one of two sources. On errors it logs the exception, calls Connerror, and
    ''' leaves whatever rows were already added.
    ''' </summary>
    Private Sub LoadData()
        If SearchClientsFromCache Then
            ' The cache view applies GetFilterStr and sorts by name.
            Using GridViewData As New DataView(GetClients(False), GetFilterStr, "name", DataViewRowState.CurrentRows)
                Try
                    Dim Row As DataRow = Nothing
                    For Each GridViewDataItem As DataRowView In GridViewData
                        Row = Tablex.NewRow
                        With Row
                            .Item("serial") = GridViewDataItem.Item("serial")
                            .Item("name") = GridViewDataItem.Item("name")
                            .Item("phone") = GridViewDataItem.Item("phone")
                            .Item("fax") = GridViewDataItem.Item("fax")
                            ' Joins city and area names. City 4 with area 0 gives just the city
                            ' name; area 9 gives "city - area".
                            .Item("cityname") = GetDataBySerial(CInt(GridViewDataItem.Item("city")), GetCities(False), "name") & IIf(GridViewDataItem.Item("area") = 0, "", " - " & GetDataBySerial(CInt(GridViewDataItem.Item("area")), GetAreas(False), "name")).ToString
                            .Item("address") = GridViewDataItem.Item("address")
                        End With

                        Tablex.Rows.Add(Row)
                    Next
                    ' Ends here so the server search below runs only when the cache is not used.
                    Exit Sub
                Catch ex As Exception
                    LogError(ex.ToString) : Connerror()
                    Exit Sub
                End Try
            End Using
        End If
        Using ClientAccountClass As New ClientAccount(0)
            Try
                ' The loop below reads city and area from each row, which are not among the six
                ' columns FillTable creates, so this search must supply them.
                ClientAccountClass.SearchClients(Tablex, txtname.Text, txtphone.Text, txtaddress.Text, txtbranch.GetCodex, txtcity.GetCodex, txtarea.GetCodex, txtctype.GetCodex, txtmanualcode.Text.Trim, True)
                If Tablex.Rows.Count > 0 Then
                    For Each Row As DataRow In Tablex.Rows
                        With Row
                            ' Names are replaced by the cached client names, looked up by serial.
                            .Item("name") = GetDataBySerial(CInt(.Item("serial")), GetClients(False), "name")
                            .Item("cityname") = GetDataBySerial(CInt(.Item("city")), GetCities(False), "name") & IIf(.Item("area") = 0, "", " - " & GetDataBySerial(CInt(.Item("area")), GetAreas(False), "name")).ToString
                        End With
                    Next
                End If
                Exit Sub
            Catch ex As Exception
                LogError(ex.ToString) : Connerror()
                Exit Sub
            End Try
        End Using
    End Sub
#End Region

End Class
