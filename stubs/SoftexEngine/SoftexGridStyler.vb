' Stand-in for the maker's engine library (SoftexEngine): a RadGridView's layout (the order, width
' and visibility of its columns) kept per user in settings.xml, through xmlSettings.
' Only the members that the project's files call, written from those callers.
Imports Telerik.WinControls.UI

Namespace SoftexEngine

    ''' <summary>
    ''' Saves a grid's column layout under the form's name, the grid's name and the user's code
    ''' (Scode), and puts it back. A column never saved keeps its place and width.
    ''' </summary>
    Public Class SoftexGridStyler

#Region "Members"
        Private ReadOnly Grid As RadGridView
        Private ReadOnly Scode As Integer
#End Region

        Public Sub New(ByVal Grid_ As RadGridView, ByVal Scode_ As Integer)
            Grid = Grid_
            Scode = Scode_
        End Sub

        ''' <summary>The start of this grid's keys: GridStyle.form.grid.scode.</summary>
        Private Function KeyPrefix() As String
            Dim Frm As Windows.Forms.Form = Grid.FindForm
            Return "GridStyle." & If(Frm Is Nothing, "", Frm.Name) & "." & Grid.Name & "." & Scode & "."
        End Function

#Region "Save and load"
        ''' <summary>Writes each column's index, width and visibility.</summary>
        Public Sub SaveTelerikStyles()
            Try
                Dim Values As New Dictionary(Of String, String)
                Dim Prefix As String = KeyPrefix()
                For Each Col As GridViewColumn In Grid.Columns
                    Values(Prefix & Col.Name & ".Index") = CStr(Col.Index)
                    Values(Prefix & Col.Name & ".Width") = CStr(Col.Width)
                    Values(Prefix & Col.Name & ".Visible") = CStr(Col.IsVisible)
                Next
                xmlSettings.WriteXML(FormSettings.SettingsFile, Values)
            Catch ex As Exception
                LogError(ex.ToString & " :: @SoftexGridStyler.SaveTelerikStyles")
            End Try
        End Sub

        ''' <summary>Puts back what SaveTelerikStyles wrote for this grid and user.</summary>
        Public Sub LoadTelerikStyles()
            Try
                Dim Values As Dictionary(Of String, String) = xmlSettings.ReadXML(FormSettings.SettingsFile)
                Dim Prefix As String = KeyPrefix()
                Dim V As String = Nothing
                ' Columns are put in their saved places from the first place to the last.
                Dim Saved As New List(Of KeyValuePair(Of Integer, String))
                For Each Col As GridViewColumn In Grid.Columns
                    If Values.TryGetValue(Prefix & Col.Name & ".Index", V) Then Saved.Add(New KeyValuePair(Of Integer, String)(CInt(V), Col.Name))
                    If Values.TryGetValue(Prefix & Col.Name & ".Width", V) Then Col.Width = CInt(V)
                    If Values.TryGetValue(Prefix & Col.Name & ".Visible", V) Then Col.IsVisible = CBool(V)
                Next
                For Each KV As KeyValuePair(Of Integer, String) In Saved.OrderBy(Function(x) x.Key)
                    If KV.Key < Grid.Columns.Count Then Grid.Columns.Move(Grid.Columns(KV.Value).Index, KV.Key)
                Next
            Catch ex As Exception
                LogError(ex.ToString & " :: @SoftexGridStyler.LoadTelerikStyles")
            End Try
        End Sub
#End Region

    End Class

End Namespace
