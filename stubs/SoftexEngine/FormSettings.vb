' Stand-in for the maker's engine library (SoftexEngine): a form's last settings (position, size,
' text box contents), kept in settings.xml beside the program through xmlSettings.
' Only the members that the project's files call, written from those callers.
Imports System.Drawing
Imports System.Windows.Forms

Namespace SoftexEngine

    ''' <summary>
    ''' Saves a form's position, size and text box contents to settings.xml and loads them back.
    ''' Each flag chooses one kind of setting; all three are on until the caller turns one off.
    ''' Controls tagged "dontsave" (and all they hold) are left out.
    ''' </summary>
    Partial Public Class FormSettings
        Implements IDisposable

#Region "Members"
        Public FormPosition As Boolean = True
        Public FormSize As Boolean = True
        Public TextBoxes As Boolean = True

        ''' <summary>The settings file, beside the program.</summary>
        Public Shared SettingsFile As String = IO.Path.Combine(Application.StartupPath, "settings.xml")
#End Region

#Region "Save and load"
        ''' <summary>Writes the chosen settings of the form under keys that start with its name.</summary>
        Public Sub SaveForm(ByVal Frm As Form)
            Try
                Dim Values As New Dictionary(Of String, String)
                If FormPosition Then
                    Values(Frm.Name & ".Left") = CStr(Frm.Left)
                    Values(Frm.Name & ".Top") = CStr(Frm.Top)
                End If
                If FormSize Then
                    Values(Frm.Name & ".Width") = CStr(Frm.Width)
                    Values(Frm.Name & ".Height") = CStr(Frm.Height)
                End If
                If TextBoxes Then
                    For Each T As TextBoxBase In GetTextBoxes(Frm)
                        Values(Frm.Name & "." & T.Name) = T.Text
                    Next
                End If
                xmlSettings.WriteXML(SettingsFile, Values)
            Catch ex As Exception
                ' A settings file that can't be written leaves the saved settings as they were.
            End Try
        End Sub

        ''' <summary>Puts back what SaveForm wrote for this form; a setting never saved is left as it is.</summary>
        Public Sub LoadtoForm(ByVal Frm As Form)
            Try
                Dim Values As Dictionary(Of String, String) = xmlSettings.ReadXML(SettingsFile)
                Dim V As String = Nothing
                If FormPosition AndAlso Values.ContainsKey(Frm.Name & ".Left") AndAlso Values.ContainsKey(Frm.Name & ".Top") Then
                    Frm.Location = New Point(CInt(Values(Frm.Name & ".Left")), CInt(Values(Frm.Name & ".Top")))
                End If
                If FormSize AndAlso Values.ContainsKey(Frm.Name & ".Width") AndAlso Values.ContainsKey(Frm.Name & ".Height") Then
                    Frm.Size = New Size(CInt(Values(Frm.Name & ".Width")), CInt(Values(Frm.Name & ".Height")))
                End If
                If TextBoxes Then
                    For Each T As TextBoxBase In GetTextBoxes(Frm)
                        If Values.TryGetValue(Frm.Name & "." & T.Name, V) Then T.Text = V
                    Next
                End If
            Catch ex As Exception
                ' A settings file that can't be read leaves the form as designed.
            End Try
        End Sub

        ''' <summary>The named text boxes of a control tree, skipping branches tagged "dontsave".</summary>
        Private Function GetTextBoxes(ByVal Parent As Control) As List(Of TextBoxBase)
            Dim Result As New List(Of TextBoxBase)
            For Each C As Control In Parent.Controls
                If CStr(If(C.Tag, "")).ToLower = "dontsave" Then Continue For
                If TypeOf C Is TextBoxBase AndAlso C.Name.Length > 0 Then Result.Add(CType(C, TextBoxBase))
                Result.AddRange(GetTextBoxes(C))
            Next
            Return Result
        End Function
#End Region

#Region "IDisposable Support"
        Public Sub Dispose() Implements IDisposable.Dispose
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Namespace
