' Stand-in for the maker's language engine (SoftexLangEngine): puts a form's built texts on its
' controls, tool tips and menus, and mirrors the layout when the current language is not the one
' the form was designed in (Arabic forms right to left, the others left to right).
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms
Imports SoftexEngine

Namespace SoftexLangEngine

    Partial Public Class Mirror
        Implements IDisposable

#Region "Members"
        Private ReadOnly FormName As String
        Private ReadOnly DesignLanguage As Languages
        Private ReadOnly AssemblyName As String
        Private ReadOnly Version As String
#End Region

        ''' <summary>DesignLanguage_ is the language the form was laid out for.</summary>
        Public Sub New(ByVal FormName_ As String, ByVal DesignLanguage_ As Languages, ByVal AssemblyName_ As String, ByVal Version_ As String)
            FormName = FormName_
            DesignLanguage = DesignLanguage_
            AssemblyName = AssemblyName_
            Version = Version_
        End Sub

#Region "Texts and layout"
        ''' <summary>
        ''' Gives each control, menu item and tool tip of the form the text built for it (by name),
        ''' then mirrors the layout if the current language reads the other way than the design.
        ''' The last two arguments are not used here (every caller passes Nothing).
        ''' </summary>
        Public Sub MirrorText(ByVal Frm As Control, Optional ByVal Tip As ToolTip = Nothing, Optional ByVal Menus As List(Of ContextMenuStrip) = Nothing,
                              Optional ByVal Arg4 As Object = Nothing, Optional ByVal Arg5 As Object = Nothing)
            Dim Texts As Dictionary(Of String, String) = ResourcesEngine.GetTexts(FormName, AssemblyName, Version)
            If Texts IsNot Nothing Then
                ApplyTexts(Frm, Texts, Tip)
                If Menus IsNot Nothing Then
                    For Each M As ContextMenuStrip In Menus
                        If M IsNot Nothing Then ApplyTexts(M.Items, Texts)
                    Next
                End If
            End If

            If IsRightToLeft(Lang) <> IsRightToLeft(DesignLanguage) Then
                Frm.RightToLeft = If(IsRightToLeft(Lang), RightToLeft.Yes, RightToLeft.No)
                MirrorLayout(Frm)
            End If
        End Sub

        Private Shared Sub ApplyTexts(ByVal Parent As Control, ByVal Texts As Dictionary(Of String, String), ByVal Tip As ToolTip)
            Dim T As String = Nothing
            For Each Kind As ResourcesEngine.TextType In {ResourcesEngine.TextType.label, ResourcesEngine.TextType.Control, ResourcesEngine.TextType.Common_Phrase, ResourcesEngine.TextType.Mirror}
                If Texts.TryGetValue(ResourcesEngine.EntryName(Parent.Name, Kind), T) Then Parent.Text = T
            Next
            If Tip IsNot Nothing Then
                Dim TipText As New List(Of String)
                For Each Kind As ResourcesEngine.TextType In {ResourcesEngine.TextType.ToolTip, ResourcesEngine.TextType.AccsessKey}
                    If Texts.TryGetValue(ResourcesEngine.EntryName(Parent.Name, Kind), T) Then TipText.Add(T)
                Next
                If TipText.Count > 0 Then Tip.SetToolTip(Parent, String.Join(Environment.NewLine, TipText))
            End If
            For Each C As Control In Parent.Controls
                ApplyTexts(C, Texts, Tip)
            Next
        End Sub

        Private Shared Sub ApplyTexts(ByVal Items As ToolStripItemCollection, ByVal Texts As Dictionary(Of String, String))
            Dim T As String = Nothing
            For Each Item As ToolStripItem In Items
                If Texts.TryGetValue(ResourcesEngine.EntryName(Item.Name, ResourcesEngine.TextType.label), T) Then Item.Text = T
                If TypeOf Item Is ToolStripDropDownItem Then ApplyTexts(CType(Item, ToolStripDropDownItem).DropDownItems, Texts)
            Next
        End Sub

        ''' <summary>Swaps left and right for every control: docking, anchors and position.</summary>
        Private Shared Sub MirrorLayout(ByVal Parent As Control)
            Dim Width As Integer = Parent.ClientSize.Width
            For Each C As Control In Parent.Controls
                Select Case C.Dock
                    Case DockStyle.Left : C.Dock = DockStyle.Right
                    Case DockStyle.Right : C.Dock = DockStyle.Left
                    Case DockStyle.None
                        Dim A As AnchorStyles = C.Anchor
                        Dim L As Boolean = (A And AnchorStyles.Left) <> 0, R As Boolean = (A And AnchorStyles.Right) <> 0
                        If L <> R Then C.Anchor = (A And Not (AnchorStyles.Left Or AnchorStyles.Right)) Or If(L, AnchorStyles.Right, AnchorStyles.Left)
                        C.Left = Width - C.Left - C.Width
                End Select
                If C.HasChildren Then MirrorLayout(C)
            Next
        End Sub

        Friend Shared Function IsRightToLeft(ByVal L As Languages) As Boolean
            Return L = Languages.Arabic
        End Function
#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
