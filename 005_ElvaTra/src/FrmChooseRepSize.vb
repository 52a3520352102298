' Lets the user pick a report paper size and exposes the choice through the public ReportSize
' field, which the caller reads after the form closes. The constructor runs buildCode after
' InitializeComponent, so the controls exist before their text is built and the layout is mirrored
' for the language. SaveData then turns the checked box into ReportSize and closes the form.
Imports System.Reflection
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Public Class FrmChooseRepSize
    Public ReportSize As GlobalFunctions.EnumReportSize

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        buildCode()
    End Sub
    Private Sub buildCode()        'Build Data
        Dim lr As New SoftexLangEngine.ResourcesEngine(Me.Name, [Assembly].GetExecutingAssembly.GetName.Name, [Assembly].GetExecutingAssembly.GetName.Version.ToString)
        If lr.StartBuild Then
            Select Case Lang
                Case SoftexEngine.Languages.Arabic
                    lr.BuildText(lbltitle.Name, SoftexLangEngine.ResourcesEngine.TextType.Form_Dataset, "Choose Report Size", "")
                Case Else
                    lr.BuildText(lbltitle.Name, SoftexLangEngine.ResourcesEngine.TextType.Form_Dataset, "", "")
            End Select

            lr.EndBuild()
        End If
        'Build Mirror
        Using m As New SoftexLangEngine.Mirror(Me.Name, GlobalFunctions.DefaultLang, [Assembly].GetExecutingAssembly.GetName.Name, [Assembly].GetExecutingAssembly.GetName.Version.ToString)
            m.MirrorText(Me, ToolTip1, Nothing, Nothing, Nothing)
        End Using
    End Sub

    Private Sub FrmChooseRepSize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LinkHelp.Visible = False
    End Sub

    Protected Overrides Sub SaveData()
        Me.Cursor = Cursors.WaitCursor
        ' A3 is tested first, so it wins if both boxes are checked; with neither checked,
        ' ReportSize keeps whatever value it already held.
        If chkA3.Checked Then
            ReportSize = GlobalFunctions.EnumReportSize.A3
        ElseIf chkA4.Checked Then
            ReportSize = GlobalFunctions.EnumReportSize.A4
        End If
        Me.Close()
        Me.Cursor = Cursors.Arrow
    End Sub
End Class
