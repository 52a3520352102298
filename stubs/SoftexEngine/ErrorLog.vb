' Stand-in for the maker's engine library (SoftexEngine): its error log and error message.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Error log"
        ''' <summary>The file that LogError appends to, beside the program.</summary>
        Public ErrorLogFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ErrorLog.txt")

        ''' <summary>
        ''' Appends one entry, stamped with the time, to the error log file. A log that can't be
        ''' written is left alone: the caller is already handling an error.
        ''' </summary>
        Public Sub LogError(ByVal ErrTxt As String)
            Try
                IO.File.AppendAllText(ErrorLogFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & ErrTxt & Environment.NewLine & Environment.NewLine)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Tells the user that the last operation failed (a database or connection error), with
        ''' the caller's text when it gives one.
        ''' </summary>
        Public Sub Connerror(Optional ByVal Txt As String = "")
            If Txt Is Nothing OrElse Txt.Trim.Length = 0 Then
                Txt = If(Lang = Languages.Arabic, "حدث خطأ أثناء الاتصال بقاعدة البيانات", "An error occurred while working with the database")
            End If
            MessageBox.Show(Txt, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
#End Region

    End Module

End Namespace
