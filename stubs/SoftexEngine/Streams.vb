' Stand-in for the maker's engine library (SoftexEngine): a memory stream written to a file and a
' file read back into a memory stream (the reports' cache of header and footer pictures).
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Streams and files"
        ''' <summary>
        ''' Writes the whole stream to the file, replacing it; the file's folder is made when it is
        ''' missing (temp\docs under the program's folder).
        ''' </summary>
        Public Sub WriteMemoryStreamToFile(ByVal Ms As IO.MemoryStream, ByVal FileName As String)
            Try
                Dim Folder As String = IO.Path.GetDirectoryName(FileName)
                If Not String.IsNullOrEmpty(Folder) AndAlso Not IO.Directory.Exists(Folder) Then IO.Directory.CreateDirectory(Folder)
                IO.File.WriteAllBytes(FileName, Ms.ToArray)
            Catch ex As Exception
                LogError(ex.ToString & " :: @Softex_Library_Variables_and_Routines.WriteMemoryStreamToFile")
            End Try
        End Sub

        ''' <summary>The file's bytes in a new memory stream at position 0; Nothing when it can't be read.</summary>
        Public Function GetMemStreamFromFile(ByVal FileName As String) As IO.MemoryStream
            Try
                Return New IO.MemoryStream(IO.File.ReadAllBytes(FileName))
            Catch ex As Exception
                LogError(ex.ToString & " :: @Softex_Library_Variables_and_Routines.GetMemStreamFromFile")
                Return Nothing
            End Try
        End Function
#End Region

    End Module

End Namespace
