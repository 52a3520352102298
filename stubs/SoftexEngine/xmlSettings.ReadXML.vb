' Stand-in for the maker's engine library (SoftexEngine): reading one key of a settings file (the
' rest of xmlSettings is in xmlSettings.vb).
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Partial Public Class xmlSettings

        ''' <summary>One key's value in the file; "" when the file or the key is missing.</summary>
        Public Shared Function ReadXML(ByVal FilePath As String, ByVal Key As String) As String
            Dim Values As Dictionary(Of String, String) = ReadXML(FilePath)
            If Values.ContainsKey(Key) Then Return Values(Key)
            Return ""
        End Function

    End Class

End Namespace
