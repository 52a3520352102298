' Stand-in for the maker's engine library (SoftexEngine): its error log.
' Written from the callers: LogError(text) records an error text and never throws.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Error Log"
        ''' <summary>
        ''' Appends the text, stamped with the current time, to ErrorsLog.txt beside the running program.
        ''' </summary>
        Public Sub LogError(ByVal Str_Error As String)
            Try
                Dim Str_Path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrorsLog.txt")
                IO.File.AppendAllText(Str_Path, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Str_Error & Environment.NewLine)
            Catch ex As Exception
                ' The log is the last place an error can go, so a failure to write it is dropped.
            End Try
        End Sub
#End Region

    End Module

End Namespace
