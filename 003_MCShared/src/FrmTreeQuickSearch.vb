' Shows a hierarchical table as a searchable tree in a pick dialog and returns the row the user
' chooses. The constructor stores the table and its column names, builds the tree by repeatedly
' filtering rows on their parent column, and can preselect a serial. Searching walks the tree
' depth-first, colors matching nodes red and selects the first match; clearing the search runs it
' again with empty text. SaveData overrides the base form: it refuses an empty selection and,
' unless allowed, a node with children; otherwise it hands back the node's serial and text and
' closes.
Imports SoftexEngine

Public Class FrmTreeQuickSearch
    Inherits AddBase
    Public Enum EnumMsgs
        ConnError1
    End Enum

    ''' <summary>
    ''' The constructor replaces these defaults. They go unquoted into DataView RowFilter
    ''' expressions, so a column name that needs escaping must arrive already bracketed, as the
    ''' constructor's default "[father]" is.
    ''' </summary>
    Dim ParentColName As String = "father"
    Dim NodeTextColName As String = "name"
    Dim NodeSerialColName As String = "serial"
    Dim TBLData As DataTable = Nothing
    Dim _AllowSelectionOfNodeWithChildren As Boolean = False
    ''' <summary>
    ''' Holds the first match of the current search in depth-first order. BtnFind_Click resets it to
    ''' Nothing before each search so that MarkNodesContaining records a new one.
    ''' </summary>
    Private FirstNodeMatch As Telerik.WinControls.UI.RadTreeNode = Nothing
    Dim re As SoftexLangEngine.ResourcesEngine
    Public Sub New(ByVal TBlData_ As DataTable, _
                   Optional ByVal ParentColName_ As String = "[father]", _
                   Optional ByVal ItemNameCol_ As String = "name", _
                   Optional ByVal ItemSerialCol_ As String = "serial", _
                   Optional ByVal SelectedSerial_ As Integer = 0)


        ' This call is required by the designer.
        InitializeComponent()
        ' Runs after InitializeComponent because it reads control names. It also has to run before
        ' any SaveData call, because SaveData takes its message from re.
        TranslateForm()
        TBLData = TBlData_
        ParentColName = ParentColName_
        NodeTextColName = ItemNameCol_
        NodeSerialColName = ItemSerialCol_

        LoadItemsTreeGroups()

        ' Zero means no preselection. The "." node also carries Tag 0, so it can never be the node
        ' selected here.
        If SelectedSerial_ <> 0 Then
            LockOnNode(SelectedSerial_, Nothing)
        End If

    End Sub

    Private Sub FrmTree_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The help link takes the title's color, and once the form loads the rows are 30 pixels
        ' high and the search box has focus.
        LinkHelp.ForeColor = lbltitle.ForeColor
        Tree1.ItemHeight = 30
        txtname.Focus()
    End Sub
    Private Sub LoadItemsTreeGroups()
        Tree1.BeginUpdate()
        Try
            Tree1.Nodes.Clear()
            ' The "." node is added as a sibling of the top-level rows, not as their parent, and
            ' it never gets children.
            Dim Rootx As New Telerik.WinControls.UI.RadTreeNode(".")
            Rootx.Tag = 0
            Tree1.Nodes.Add(Rootx)

            Dim dv As New DataView(TBLData)
            ' Rows whose parent value is 0 become top-level nodes, sorted by their text, and each
            ' one that has children is filled recursively.
            dv.RowFilter = ParentColName & "=0"
            dv.Sort = NodeTextColName
            For Each rowv As DataRowView In dv
                Dim Nodex As New Telerik.WinControls.UI.RadTreeNode(rowv.Item(NodeTextColName))
                Nodex.Tag = rowv.Item(NodeSerialColName)
                Tree1.Nodes.Add(Nodex)
                If GetChildrenCount(rowv.Item(NodeSerialColName)) <> 0 Then
                    LoadSubItems(Nodex)
                End If
            Next
        Catch ex As Exception
            ' Any failure while building, such as a missing column, is logged and reported, and
            ' the tree keeps whatever nodes were added before it.
            Dim s_ As String = ex.ToString
            LogError(s_)
            Connerror("")
        Finally
            ' EndUpdate sits in Finally so the tree repaints even after an error.
            Tree1.EndUpdate()
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub LoadSubItems(ByVal Nodex As Telerik.WinControls.UI.RadTreeNode)

        Dim dv As New DataView(TBLData)
        ' Gives, for example, "[father]=12" from the node's serial Tag. Recursion stops at rows
        ' whose serial no other row names as its parent.
        dv.RowFilter = ParentColName & "=" & Nodex.Tag.ToString
        dv.Sort = NodeTextColName
        For Each rowv As DataRowView In dv
            Dim Nodey As New Telerik.WinControls.UI.RadTreeNode(rowv.Item(NodeTextColName))
            Nodey.Tag = rowv.Item(NodeSerialColName)
            Nodex.Nodes.Add(Nodey)
            If GetChildrenCount(rowv.Item(NodeSerialColName)) <> 0 Then
                LoadSubItems(Nodey)
            End If
        Next

    End Sub

    Private Sub LockOnNode(ByVal Codex As Integer, ByVal PNode As Telerik.WinControls.UI.RadTreeNode)
        Try

            ' Nothing starts the depth-first search at the top-level nodes, while a node passed in
            ' limits the search to that node's descendants. Exit Sub leaves only the current level
            ' of recursion. A Tag that CInt cannot convert ends in the Catch and is only logged.
            If IsNothing(PNode) Then
                For Each Nodex As Telerik.WinControls.UI.RadTreeNode In Tree1.Nodes
                    If CInt(Nodex.Tag) = Codex Then
                        Nodex.Selected = True
                        Exit Sub
                    End If
                    If Nodex.Nodes.Count > 0 Then
                        LockOnNode(Codex, Nodex)
                    End If
                Next
            Else
                For Each Nodey As Telerik.WinControls.UI.RadTreeNode In PNode.Nodes
                    If CInt(Nodey.Tag) = Codex Then
                        Nodey.Selected = True
                        Exit Sub
                    End If
                    If Nodey.Nodes.Count > 0 Then
                        LockOnNode(Codex, Nodey)
                    End If
                Next
            End If

        Catch ex As Exception
            Dim s_ As String = ex.ToString
            LogError(s_)
        End Try
    End Sub
    Private Function GetChildrenCount(ByVal [Father] As Integer) As Integer
        Using dv As New DataView(TBLData)
            ' For example, a Father of 5 gives "[father]=5" with the default column, and the count
            ' is the number of rows directly under serial 5.
            dv.RowFilter = ParentColName & "=" & [Father]
            GetChildrenCount = dv.Count
        End Using
    End Function
    ''' <summary>
    ''' When True, SaveData accepts a node that has children. It defaults to False.
    ''' </summary>
    Public Property AllowSelectionOfNodeWithChildren() As Boolean
        Get
            Return _AllowSelectionOfNodeWithChildren
        End Get
        Set(ByVal value As Boolean)
            _AllowSelectionOfNodeWithChildren = value
        End Set
    End Property
    Protected Overrides Sub SaveData()
        If IsNothing(Tree1.SelectedNode) Then
            Exit Sub
        End If
        ' A node with children counts as a group, so unless the property allows it the user gets
        ' the ConnError1 message and the dialog stays open.
        If Not (AllowSelectionOfNodeWithChildren) AndAlso Tree1.SelectedNode.Nodes.Count > 0 Then
            Connerror(re.GetText(EnumMsgs.ConnError1, SoftexLangEngine.ResourcesEngine.TextType.Message))
            Exit Sub
        End If
        ' The serial in Tag goes to Startx and the shown text goes to UserStr before the form
        ' closes.
        Startx = Tree1.SelectedNode.Tag
        UserStr = Tree1.SelectedNode.Text
        Me.Close()
    End Sub
    Private Sub MarkNodesContaining(ByVal _Str As String, ByVal Pnode As Telerik.WinControls.UI.RadTreeNode)
        If IsNothing(Pnode) Then
            For Each Nodex As Telerik.WinControls.UI.RadTreeNode In Tree1.Nodes
                ' Empty text matches nothing, so every node is reset to the tree's fore color.
                ' With ChkContains checked the test is Contains, otherwise StartsWith, and both
                ' are case-sensitive. For example, "Ca" matches "Cash" either way but matches
                ' "Bank Cash" only under Contains. IIf evaluates both tests before it chooses one.
                If _Str.Length > 0 AndAlso IIf(ChkContains.Checked, Nodex.Text.Contains(_Str), Nodex.Text.StartsWith(_Str)) Then
                    If IsNothing(FirstNodeMatch) Then
                        FirstNodeMatch = Nodex
                    End If
                    Nodex.ForeColor = Color.Red
                    Nodex.EnsureVisible()
                    ' Each match is selected in turn, which leaves the last one selected, so
                    ' BtnFind_Click selects FirstNodeMatch again afterwards.
                    Nodex.Selected = True
                Else
                    Nodex.ForeColor = Tree1.ForeColor
                End If
                If Nodex.Nodes.Count > 0 Then
                    MarkNodesContaining(_Str, Nodex)
                End If
            Next
        Else
            ' Same test and marking as the top-level branch, applied to this node's children.
            For Each Nodex As Telerik.WinControls.UI.RadTreeNode In Pnode.Nodes
                If _Str.Length > 0 AndAlso IIf(ChkContains.Checked, Nodex.Text.Contains(_Str), Nodex.Text.StartsWith(_Str)) Then
                    If IsNothing(FirstNodeMatch) Then
                        FirstNodeMatch = Nodex
                    End If
                    Nodex.ForeColor = Color.Red
                    Nodex.EnsureVisible()
                    Nodex.Selected = True
                Else
                    Nodex.ForeColor = Tree1.ForeColor
                End If
                If Nodex.Nodes.Count > 0 Then
                    MarkNodesContaining(_Str, Nodex)
                End If
            Next
        End If
    End Sub

    Private Sub BtnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFind.Click
        ' Collapsing first means that only the paths opened by EnsureVisible on matches stay
        ' expanded.
        Tree1.CollapseAll()
        Tree1.SelectedNode = Nothing
        FirstNodeMatch = Nothing
        MarkNodesContaining(txtname.Text.Trim, Nothing)
        If Not IsNothing(FirstNodeMatch) Then
            FirstNodeMatch.EnsureVisible()
            FirstNodeMatch.Selected = True
        End If
        Tree1.Refresh()
    End Sub

    Private Sub BtnCancelFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancelFind.Click
        ' Searching with empty text resets all colors and leaves the tree collapsed with nothing
        ' selected.
        txtname.Text = ""
        BtnFind.PerformClick()
    End Sub

    Private Sub txtname_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtname.KeyUp
        ' Enter in the search box runs the same search as the button.
        If e.KeyCode = Keys.Enter Then
            BtnFind.PerformClick()
        End If
    End Sub
    Private Sub TranslateForm()
        re = New SoftexLangEngine.ResourcesEngine(Me.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        ' Texts are registered only when StartBuild returns True. Lang 1 supplies every control
        ' caption and the message, while Lang 0 supplies only the message.
        If re.StartBuild() Then
            Select Case Lang
                Case 1
                    re.BuildText(lbltitle.Name, SoftexLangEngine.ResourcesEngine.TextType.Control, "Please Choose", "")
                    re.BuildText(BtnCancelFind.Name, SoftexLangEngine.ResourcesEngine.TextType.Control, "Clear Search", "")
                    re.BuildText(BtnFind.Name, SoftexLangEngine.ResourcesEngine.TextType.Control, "Search", "")
                    re.BuildText(Label1.Name, SoftexLangEngine.ResourcesEngine.TextType.Control, "Search For", "")
                    re.BuildText(ChkContains.Name, SoftexLangEngine.ResourcesEngine.TextType.Control, "Contains", "")
                    re.BuildText(chkstartswith.Name, SoftexLangEngine.ResourcesEngine.TextType.Control, "Starts With", "")
                    re.BuildText(EnumMsgs.ConnError1, SoftexLangEngine.ResourcesEngine.TextType.Message, "Please Choose Child Account In The Tree . . .", "")
                Case 0
                    re.BuildText(EnumMsgs.ConnError1, SoftexLangEngine.ResourcesEngine.TextType.Message, "لا بد من إختيار طرف نهائى بالتصنيف . . . ", "")
            End Select
            re.EndBuild()
        End If
        ' Mirror then applies the texts for DefaultLang to the form's controls and ToolTip1.
        Using M As New SoftexLangEngine.Mirror(Me.Name, DefaultLang, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
            M.MirrorText(Me, ToolTip1, Nothing, Nothing, Nothing)
        End Using
    End Sub
End Class
