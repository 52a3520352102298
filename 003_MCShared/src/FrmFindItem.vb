' Lets the user pick items from a DataTable handed in through LoadItems by filtering a DataView
' bound to the grid data1, by name, by part number, by a node of the group tree, or by a supplier
' or group chosen in a lookup dialog. Searching takes two steps. The first find narrows the view
' and, when rows match, raises EnterPressed, so the next find calls SaveData, which hides the form
' once a row is selected. Typing in either search box, or changing the raw/final/all boxes, puts
' the view back on the 'Serial=0' filter and EnterPressed back to 0. The caller then reads the
' choice through GetSelectedItems.
Imports SoftexEngine

Public Class FrmFindItem
    Private Curi As Integer = -1
    ''' <summary>
    ''' Holds the two-step state: 0 means the next find filters, and above 0 means it accepts the
    ''' current selection through SaveData. The quick-search handlers also raise it after filtering.
    ''' </summary>
    Private EnterPressed As Integer = 0 'first time pressing => 0 second time pressing => ++
    ''' <summary>
    ''' Makes ShowPanel query the top level of the tree only on the first opening. Later openings
    ''' keep whatever nodes were already loaded.
    ''' </summary>
    Dim FirstTreeLoad As Boolean = True
    ''' <summary>
    ''' Every filter in the form is applied to this view, never to the table itself. It is Nothing
    ''' until LoadItems runs, so LoadItems must be called before the form loads, or the Load handler
    ''' fails on the RowFilter line and only logs the error.
    ''' </summary>
    Private ItemsView As DataView = Nothing
    ''' <summary>
    ''' Cleared by the "englishpartno" key in Load. It is read by data1_CellPainting to decide
    ''' whether part numbers are painted left-to-right inside a right-to-left grid.
    ''' </summary>
    Private RightToleftPartno As Boolean = True
    Private MultiSelect As Boolean = True
    Private MaxParent As TreeNode
    Private Plen As Integer = -1
    Private LastDataSet As DataTable

    ''' <summary>
    ''' Wraps the caller's table in a new DataView, so the row filters set later leave the table's
    ''' own default view alone. AllowMultiSelect reaches the grid only when StyleME runs during
    ''' Load, so it must be set before the form is shown.
    ''' </summary>
    Public Sub LoadItems(ByRef Items As DataTable, Optional AllowMultiSelect As Boolean = True)
        ItemsView = New DataView(Items)
        MultiSelect = AllowMultiSelect
    End Sub

    ''' <summary>
    ''' Builds the result from the grid's SelectedRows, so it only works while the form still
    ''' exists. SaveData hides the form instead of closing it so that this call still has rows to
    ''' read. Each selected grid index is passed to GetDataRowByGridRowIndex, and the name and
    ''' serial of the returned row become one ListItem.
    ''' </summary>
    Public Function GetSelectedItems() As List(Of SoftexCTLS2.ListItem)
        Dim List As New List(Of SoftexCTLS2.ListItem)
        Dim tmprow As DataRow
        For Each R As DataGridViewRow In data1.SelectedRows
            tmprow = Data_Handling_Modules.GetDataRowByGridRowIndex(data1, R.Index)
            With tmprow
                List.Add(New SoftexCTLS2.ListItem(.Item("name"), .Item("serial")))
            End With
        Next
        Return List
    End Function

    ''' <summary>
    ''' Saves the name-match mode to settings.xml so the next Load restores it. If both boxes are
    ''' checked, "startswith" is written last and wins.
    ''' </summary>
    Private Sub FrmFindItem_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If chkcontains.Checked Then xmlSettings.WriteXML(Application.StartupPath & "\settings.xml", "itemnamesearch", "contains")
            If chkstartswith.Checked Then xmlSettings.WriteXML(Application.StartupPath & "\settings.xml", "itemnamesearch", "startswith")
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Sets up the grid and restores the saved search mode. The grid starts on the filter
    ''' 'Serial=0' and stays that way until the first find.
    ''' </summary>
    Private Sub FrmFindItem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If CheckKey("englishpartno") Then
                RightToleftPartno = False
                txtpartno.RightToLeft = RightToLeft.No
            End If

            Call HidePanel()
            data1.AutoGenerateColumns = False
            AddHandler PanelTree.Paint, AddressOf GDI.SilverGradiant
            ItemsView.RowFilter = "Serial=0"
            data1.DataSource = ItemsView
            Call StyleME()
            txtname.Select()
            ' Without the industrial key, the raw and final filters are hidden and "show all" is
            ' forced on. The find code then never adds the israw or isproduct conditions.
            If Not StartupRoutines.IndustrialKey Then
                chkshowraw.Hide()
                chkshowfinal.Hide()
                chkshowall.Hide()
                chkshowall.Checked = True
            End If
            ' Any stored value other than "contains", including a missing one, falls back to
            ' starts-with matching.
            Dim filtersetting As String = xmlSettings.ReadXML(Application.StartupPath & "\settings.xml", "itemnamesearch")
            If filtersetting = "contains" Then
                chkcontains.Checked = True
            Else
                chkstartswith.Checked = True
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' The tree panel is opened by growing PanelTree from 24 to 292 pixels. Label5_Click uses 200
    ''' as the threshold between those two heights to tell which state the panel is in.
    ''' </summary>
    Private Sub ShowPanel()
        If FirstTreeLoad Then
            Call LoadData("treegroups")
            FirstTreeLoad = False
        End If
        PanelTree.Height = 292
        list1.Show()
    End Sub
    Private Sub HidePanel()
        PanelTree.Height = 24
        list1.Hide()
        ' Brings the grid back in front of the collapsed panel area.
        data1.BringToFront()
    End Sub
    ''' <summary>
    ''' When the grid is right-to-left but part numbers are configured as English, the text of each
    ''' partno cell is drawn here with default (left-to-right) flags, and the stock painting is
    ''' cancelled through e.Handled. Header cells (RowIndex -1) are left to the grid. The column is
    ''' found by the Name that StyleME gives it.
    ''' </summary>
    Private Sub data1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles data1.CellPainting
        If data1.RightToLeft = Windows.Forms.RightToLeft.Yes And Not RightToleftPartno Then
            If e.ColumnIndex = data1.Columns("partno").Index AndAlso e.RowIndex >= 0 Then
                e.PaintBackground(e.CellBounds, True)
                TextRenderer.DrawText(e.Graphics, e.FormattedValue.ToString, e.CellStyle.Font, e.CellBounds, e.CellStyle.ForeColor, TextFormatFlags.Default)
                e.Handled = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the columns from scratch. The grid is bound with AutoGenerateColumns off, so only
    ''' these columns appear. Code, part number and name are always added. Each price column is
    ''' added only when its checksec number passes, so the grid can hold from three to eight
    ''' columns.
    ''' </summary>
    Private Sub StyleME()
        data1.RowsDefaultCellStyle.WrapMode = DataGridViewTriState.True
        data1.AutoResizeRows(DataGridViewAutoSizeRowsMode.AllCells)
        data1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        data1.MultiSelect = MultiSelect
        data1.RowHeadersWidth = 20
        data1.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        data1.EnableHeadersVisualStyles = False
        With data1.Columns
            .Clear()
            Dim code1 As New DataGridViewTextBoxColumn
            With code1
                .DataPropertyName = "code"
                .DisplayIndex = 0
                .Frozen = True
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .HeaderText = "كود"
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .MinimumWidth = 40
                .DefaultCellStyle.ForeColor = Color.Black
            End With
            .Add(code1)
            Dim partno As New DataGridViewTextBoxColumn
            With partno
                .MinimumWidth = 40
                .HeaderText = "رقم القطعه"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                ' The only column given a Name, which lets data1_CellPainting find it with
                ' Columns("partno").
                .Name = "partno"
                .DataPropertyName = .Name
                .DefaultCellStyle.ForeColor = Color.Black
                .DisplayIndex = 1
            End With
            .Add(partno)
            Dim name As New DataGridViewTextBoxColumn
            With name
                .HeaderText = "إسم الصنف"
                .MinimumWidth = 150
                .DisplayIndex = 2
                .DefaultCellStyle.ForeColor = Color.Black
                .DataPropertyName = "name"
                .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            End With
            .Add(name)
            If checksec(210) Then
                Dim buyprice As New DataGridViewTextBoxColumn
                With buyprice
                    .HeaderText = "سعر شراء"
                    .DefaultCellStyle.Format = "0.00"
                    .DataPropertyName = "buyprice"
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DisplayIndex = 3
                    .DefaultCellStyle.ForeColor = Color.White
                    .DefaultCellStyle.BackColor = Color.SteelBlue
                End With
                .Add(buyprice)
            End If
            If checksec(211) Then
                Dim sellprice As New DataGridViewTextBoxColumn
                With sellprice
                    .HeaderText = "بيع 1"
                    .DefaultCellStyle.Format = "0.00"
                    .DataPropertyName = "sellprice"
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DisplayIndex = 4
                    .DefaultCellStyle.ForeColor = Color.Blue
                End With
                .Add(sellprice)
            End If
            If checksec(194) Then
                Dim sellprice As New DataGridViewTextBoxColumn
                With sellprice
                    .HeaderText = "بيع 2"
                    .DefaultCellStyle.Format = "0.00"
                    .DataPropertyName = "sellprice2"
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DisplayIndex = 5
                    .DefaultCellStyle.ForeColor = Color.Blue
                End With
                .Add(sellprice)
            End If
            If checksec(195) Then
                Dim sellprice As New DataGridViewTextBoxColumn
                With sellprice
                    .HeaderText = "بيع 3"
                    .DefaultCellStyle.Format = "0.00"
                    .DataPropertyName = "sellprice3"
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DisplayIndex = 6
                    .DefaultCellStyle.ForeColor = Color.Blue
                End With
                .Add(sellprice)
            End If
            If checksec(196) Then
                Dim sellprice As New DataGridViewTextBoxColumn
                With sellprice
                    .HeaderText = "بيع 4"
                    .DefaultCellStyle.Format = "0.00"
                    .DataPropertyName = "sellprice4"
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    .DisplayIndex = 7
                    .DefaultCellStyle.ForeColor = Color.Blue
                End With
                .Add(sellprice)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Layout is suspended while RowFilter changes so the grid redraws once for the new row set
    ''' rather than as rows are removed.
    ''' </summary>
    Private Sub FilterData(ByVal SQLstr As String)
        data1.SuspendLayout()
        ItemsView.RowFilter = SQLstr
        data1.ResumeLayout()
    End Sub
    ''' <summary>
    ''' A non-empty name and a non-empty part number are handled one after the other. The final
    ''' block runs only when both boxes are empty, and there it lists every active item. Whichever
    ''' block runs, the first press filters and a later press accepts through SaveData.
    ''' </summary>
    Private Sub btnfind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfind.Click
        txtname.Text = Trim(txtname.Text)
        txtpartno.Text = Trim(txtpartno.Text)
        If txtname.Text.Length > 0 Then
            Me.Cursor = Cursors.WaitCursor
            ' EnterPressed goes up only when the filter found rows, so a search with no hits
            ' leaves the next press filtering again rather than accepting.
            Try  'First time pressing => 0 second time pressing => ++
                If EnterPressed = 0 Then
                    Dim tmpsql As String = "status=1"

                    If chkcontains.Checked Then
                        ' Single quotes are doubled so the typed text stays inside the RowFilter
                        ' string literal. With "contains", the text "ab" becomes name like '%ab%'.
                        ' With "startswith" it becomes name like 'ab%'.
                        tmpsql = tmpsql & " and name like '%" & txtname.Text.Trim.Replace("'", "''") & "%'"
                    End If
                    If chkstartswith.Checked Then
                        tmpsql = tmpsql & " and name like '" & txtname.Text.Trim.Replace("'", "''") & "%'"
                    End If
                    If chkshowraw.Checked Then tmpsql &= " and israw = 1"
                    If chkshowfinal.Checked Then tmpsql &= " and isproduct = 1"
                    Call FilterData(tmpsql)
                    If DirectCast(data1.DataSource, DataView).Count <> 0 Then
                        EnterPressed += 1 : Curi = 0
                    End If
                Else
                    Call SaveData()
                End If
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                Me.Cursor = Cursors.Arrow
            End Try
        End If
        If txtpartno.Text.Length > 0 Then
            Me.Cursor = Cursors.WaitCursor
            Try  'First time pressing => 0 second time pressing => ++
                If EnterPressed = 0 Then
                    ' Part numbers are always matched by prefix. The * wildcard works like % in
                    ' DataView filters, so the text "12" yields partno like '12*'.
                    Dim tmpsql As String = "status=1" & " and partno like '" & txtpartno.Text.Trim.Replace("'", "''") & "*'"
                    If chkshowraw.Checked Then tmpsql &= " and israw=1"
                    If chkshowfinal.Checked Then tmpsql &= " and isproduct=1"
                    Call FilterData(tmpsql)
                    If DirectCast(data1.DataSource, DataView).Count <> 0 Then
                        EnterPressed += 1 : Curi = 0
                    End If
                Else
                    Call SaveData()
                End If
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                Me.Cursor = Cursors.Arrow
            End Try
        End If
        If txtpartno.Text.Length + txtname.Text.Length = 0 Then
            If EnterPressed = 0 Then
                Me.Cursor = Cursors.WaitCursor
                ' Nothing was typed, so the first press shows all rows with status 1, narrowed
                ' only by the raw/final boxes.
                ItemsView.RowFilter = "status=1" & IIf(chkshowraw.Checked, " and israw = 1", "") & IIf(chkshowfinal.Checked, " and isproduct = 1", "")
                If ItemsView.Count <> 0 Then
                    EnterPressed += 1 : Curi = 0
                End If
                Me.Cursor = Cursors.Arrow
            Else
                Call SaveData()
            End If

        End If
    End Sub

    Protected Overrides Sub SaveData()
        ' If the filter matched nothing, the search state is reset and
        ' the search text is selected so the user can retype. Otherwise a selected row is needed,
        ' IfCancel is cleared and the form is only hidden, which keeps the grid and its selection
        ' readable through GetSelectedItems.
        If data1.SelectedRows.Count > 0 Or ItemsView.Count = 0 Then
            If ItemsView.Count = 0 Then
                EnterPressed = 0
                If txtname.Text.Length Then txtname.SelectAll()
                If txtpartno.Text.Length Then txtpartno.SelectAll()
            Else
                IfCancel = False
                Me.Hide()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Puts the view back on the initial 'Serial=0' filter and clears the two-step state, so the
    ''' next find filters again instead of accepting a selection that no longer matches the text.
    ''' The Nothing check covers calls made before LoadItems.
    ''' </summary>
    Private Sub ResetSearch()
        Curi = -1
        If Not IsNothing(ItemsView) Then ItemsView.RowFilter = "Serial=0"
        EnterPressed = 0
    End Sub
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        If PanelTree.Height > 200 Then
            Call HidePanel()
        Else
            Call ShowPanel()
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Call HidePanel()
    End Sub
    ''' <summary>
    ''' Searches the children of PNode depth-first for a node whose Tag equals Codex and selects it.
    ''' Exit For stops only the current level, and outer levels keep scanning. Only nodes already
    ''' loaded into the tree can be found.
    ''' </summary>
    Private Sub LockOnNode(ByVal Codex As Integer, ByVal PNode As TreeNode)
        Try
            For Each Nodec As TreeNode In PNode.Nodes
                If CInt(Nodec.Tag) = Codex Then
                    list1.SelectedNode = Nodec : Exit For
                Else
                    If Nodec.Nodes.Count > 0 Then
                        Call LockOnNode(Codex, Nodec)
                    End If
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Entry point for the recursive search, starting at the tree's top-level nodes. Setting
    ''' SelectedNode raises list1_AfterSelect, which reloads that node's children from the database.
    ''' </summary>
    Public Sub LockOnNode(ByVal Codex As Integer)
        Try
            For Each Nodec As TreeNode In list1.Nodes
                If CInt(Nodec.Tag) = Codex Then
                    list1.SelectedNode = Nodec : Exit For
                Else
                    If Nodec.Nodes.Count > 0 Then
                        Call LockOnNode(Codex, Nodec)
                    End If
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the tree with a root " . " node tagged "0", followed by the groups whose father is 0,
    ''' sorted by name. Each node shows its name and the children count that dbo.gettreechildnodes
    ''' returns for its serial. The serial is kept in Tag for LoadNodes, LockOnNode and
    ''' Button2_Click.
    ''' </summary>
    Private Sub LoadData(ByVal TblName As String)
        Me.Cursor = Cursors.WaitCursor
        list1.BeginUpdate()
        Try
            list1.Nodes.Clear()
            Dim DataReader As SqlClient.SqlDataReader
            Dim tmpNode As New TreeNode(" . ")
            tmpNode.Tag = "0"
            list1.Nodes.Add(tmpNode)
            DataReader = StartupRoutines.DB.GetData("select name,serial,dbo.gettreechildnodes(serial) as children from " & TblName & " where father=0 order by name")
            While DataReader.Read
                Dim xNode As New TreeNode(DataReader.Item("name") & "   (" & DataReader.Item("children") & ")")
                xNode.Tag = DataReader.Item("serial")
                list1.Nodes.Add(xNode)
            End While
            DataReader.Close()
        Catch ex As Exception
            LogError(ex.ToString)
            ' A failed query also triggers Connerror, beyond the logging, and the finally block
            ' still ends the tree update and restores the cursor.
            Connerror("")
        Finally
            list1.EndUpdate()
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub
    ''' <summary>
    ''' Replaces Nodex's children with the groups whose father equals Nodex's Tag. It runs each time
    ''' a node is selected, so children are always freshly queried. For the " . " root, with Tag
    ''' "0", it lists the top-level groups again beneath it. The father value goes in as a
    ''' parameter, while the table name is concatenated into the SQL.
    ''' </summary>
    Private Sub LoadNodes(ByRef Nodex As TreeNode, ByVal TblName As String)
        Me.Cursor = Cursors.WaitCursor
        list1.BeginUpdate()
        Nodex.Nodes.Clear()
        Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim command As New SqlClient.SqlCommand("select name,serial,dbo.gettreechildnodes(serial) as children from " & TblName & " where father=@father order by name", CN)
                command.Parameters.AddWithValue("@father", CInt(Nodex.Tag))
                CN.Open()
                Dim datareader As SqlClient.SqlDataReader = command.ExecuteReader
                While datareader.Read
                    Dim ChildNode As New TreeNode(datareader.Item("name") & "   (" & datareader.Item("children") & ")")
                    ChildNode.Tag = datareader.Item("serial")
                    Nodex.Nodes.Add(ChildNode)
                    ' The node expands only if at least one child row was read, so childless
                    ' groups stay collapsed.
                    Nodex.Expand()
                End While
                datareader.Close()
                CN.Close()
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                list1.EndUpdate()
                Me.Cursor = Cursors.Arrow
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Filters items by the selected group. The group's treetext is looked up by serial, and every
    ''' active item whose treetext starts with it is kept. If no node is selected, the exception is
    ''' logged and the panel stays open. The values assigned to Startx and UserStr are left for
    ''' other code to read.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Startx = CInt(list1.SelectedNode.Tag)
            UserStr = list1.SelectedNode.Text
            Dim namex As String = StartupRoutines.DB.GetDbStr("treetext", "treegroups", " where serial = " & Startx)
            ItemsView.RowFilter = "status=1 and treetext like '" & namex.Replace("'", "''") & "*'"
            Call HidePanel()
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub
    ''' <summary>
    ''' Arrow and page keys typed in either search box are passed to the grid by focusing it,
    ''' sending the same key, and then giving focus back. The user can move through the results
    ''' while the cursor stays in the text box. Other keys reach the box as usual.
    ''' </summary>
    Private Sub txtname_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtname.KeyDown, txtpartno.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                data1.Focus()
                SendKeys.SendWait("{UP}")
                CType(sender, Control).Focus()
                e.Handled = True
            Case Keys.Down
                data1.Focus()
                SendKeys.SendWait("{DOWN}")
                CType(sender, Control).Focus()
                e.Handled = True
            Case Keys.PageDown
                data1.Focus()
                SendKeys.SendWait("{PGDN}")
                CType(sender, Control).Focus()
                e.Handled = True
            Case Keys.PageUp
                data1.Focus()
                SendKeys.SendWait("{PGUP}")
                CType(sender, Control).Focus()
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' The name and part number searches exclude each other: typing a name empties the part number
    ''' box and resets the view. An empty box does not reset, so clearing the other box here does
    ''' not undo this reset.
    ''' </summary>
    Private Sub txtname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtname.TextChanged
        If txtname.Text.Length > 0 Then
            txtpartno.Clear()
            ResetSearch()
        End If


    End Sub

    Private Sub txtpartno_TextChanged(sender As Object, e As EventArgs) Handles txtpartno.TextChanged

        If txtpartno.Text.Length > 0 Then
            txtname.Clear()
            ResetSearch()
        End If

    End Sub

    ''' <summary>
    ''' Each selection reloads the node's children. LockOnNode triggers this as well when it selects
    ''' a node.
    ''' </summary>
    Private Sub list1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles list1.AfterSelect
        Me.Cursor = Cursors.WaitCursor
        Try
            LoadNodes(list1.SelectedNode, "treegroups")
        Catch ex As Exception
            LogError(ex.ToString)
            Connerror("")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Any zero price is hidden by drawing its text in the cell's own background color, in both the
    ''' normal and the selected state. DBNull values are skipped before the comparison.
    ''' </summary>
    Private Sub data1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles data1.CellFormatting
        'Hides buy price and sell prices whose value is zero
        Select Case data1.Columns(e.ColumnIndex).DataPropertyName
            Case "buyprice", "sellprice", "sellprice2", "sellprice3", "sellprice4"
                If Not IsDBNull(e.Value) AndAlso e.Value = 0 Then
                    e.CellStyle.ForeColor = e.CellStyle.BackColor
                    e.CellStyle.SelectionForeColor = e.CellStyle.SelectionBackColor
                End If
        End Select
    End Sub
    ''' <summary>
    ''' After a click on a column header sorts the grid, focus goes back to the name box so typing
    ''' and the arrow-key passing continue.
    ''' </summary>
    Private Sub data1_Sorted(sender As Object, e As EventArgs) Handles data1.Sorted
        txtname.Focus()
    End Sub

    ''' <summary>
    ''' Forces a new search: the reset counter makes the simulated find press filter again instead
    ''' of accepting. Focus then returns to whichever search box holds text.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles btnshortcut.Click
        EnterPressed = 0
        btnfind.PerformClick()
        If txtpartno.Text.Length > 0 Then txtpartno.Focus() Else txtname.Focus()
    End Sub

    ''' <summary>
    ''' Opens a supplier picker limited to status 1 and filters items by the chosen supplier's
    ''' serial. IfCancel, which is shared, tells whether a row was chosen. EnterPressed is raised so
    ''' that a find with both boxes empty then accepts the selection.
    ''' </summary>
    Private Sub Fastsuppliersearch_Click(sender As Object, e As EventArgs) Handles Fastsuppliersearch.Click
        Using fdxuser As New FrmSelectDataRow
            fdxuser.LoadData(GetSuppliers(False), "status=1", "إسم المورد")
            fdxuser.ShowDialog()
            If Not IfCancel Then
                Me.Cursor = Cursors.WaitCursor
                FilterData("supplier=" & fdxuser.GetDataRow()("serial"))
                EnterPressed += 1
                Me.Cursor = Cursors.Arrow
            End If
            fdxuser.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern as the supplier search, but the picker lists main groups with no filter, and
    ''' items are matched on maingroup.
    ''' </summary>
    Private Sub maingroupfastsearch_Click(sender As Object, e As EventArgs) Handles maingroupfastsearch.Click
        Using fdxuser As New FrmSelectDataRow
            fdxuser.LoadData(GetMainGroups(False), "", "إسم التقسيم")
            fdxuser.ShowDialog()
            If Not IfCancel Then
                Me.Cursor = Cursors.WaitCursor
                FilterData("maingroup=" & fdxuser.GetDataRow()("serial"))
                EnterPressed += 1
                Me.Cursor = Cursors.Arrow
            End If
            fdxuser.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern, but items are filtered by the chosen subgroup serial.
    ''' </summary>
    Private Sub subgroufastsearch_Click(sender As Object, e As EventArgs) Handles subgroufastsearch.Click
        Using fdxuser As New FrmSelectDataRow
            fdxuser.LoadData(GetSubGroups(False), "", "إسم التقسيم")
            fdxuser.ShowDialog()
            If Not IfCancel Then
                Me.Cursor = Cursors.WaitCursor
                FilterData("subgroup=" & fdxuser.GetDataRow()("serial"))
                EnterPressed += 1
                Me.Cursor = Cursors.Arrow
            End If
            fdxuser.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Same pattern, but items are filtered on group3.
    ''' </summary>
    Private Sub groups3fastsearch_Click(sender As Object, e As EventArgs) Handles groups3fastsearch.Click
        Using fdxuser As New FrmSelectDataRow
            fdxuser.LoadData(GetGroups3(False), "", "إسم التقسيم")
            fdxuser.ShowDialog()
            If Not IfCancel Then
                Me.Cursor = Cursors.WaitCursor
                FilterData("group3=" & fdxuser.GetDataRow()("serial"))
                EnterPressed += 1
                Me.Cursor = Cursors.Arrow
            End If
            fdxuser.Close()
        End Using
    End Sub


    ''' <summary>
    ''' Changing any of the raw/final/all boxes empties the grid and restarts the two-step search,
    ''' because the current rows were filtered under the old choice. Load triggers this too when it
    ''' forces "show all".
    ''' </summary>
    Private Sub chkshowraw_CheckedChanged(sender As Object, e As EventArgs) Handles chkshowfinal.CheckedChanged, chkshowall.CheckedChanged, chkshowraw.CheckedChanged
        ResetSearch()
    End Sub


    ''' <summary>
    ''' Switching between contains and starts-with matching empties both search boxes. The restored
    ''' setting in Load also runs this once while the form opens.
    ''' </summary>
    Private Sub chkstartswith_CheckedChanged(sender As Object, e As EventArgs) Handles chkstartswith.CheckedChanged, chkcontains.CheckedChanged
        txtname.Clear()
        txtpartno.Clear()
    End Sub
End Class
