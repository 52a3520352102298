' Stand-in for the maker's engine library (SoftexEngine): key/value details that travel serialized
' (Pairs, PairsList), and the serializer that writes them to a file and reads them back.
' Only the members that the project's files call, written from those callers.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Pairs"
        ''' <summary>One named value, e.g. KeyName "Price", KeyValue "120".</summary>
        <Serializable()>
        Partial Public Class Pairs
            Public KeyName As String = ""
            Public KeyValue As String = ""
        End Class

        ''' <summary>A list of Pairs that serializes as one object.</summary>
        <Serializable()>
        Partial Public Class PairsList
            Public Pair As New List(Of Pairs)
        End Class
#End Region

#Region "Serialization"
        ''' <summary>
        ''' Writes a serializable object to a file in binary form and reads one back from a stream
        ''' (the file's bytes, e.g. as kept in a database column).
        ''' </summary>
        Partial Public Class SerializeClass
            Implements IDisposable

            ''' <summary>Writes Obj to FilePath, replacing the file.</summary>
            Public Sub serializeFunction(ByVal FilePath As String, ByVal Obj As Object)
                Using FS As New FileStream(FilePath, FileMode.Create, FileAccess.Write)
                    Dim BF As New BinaryFormatter
                    BF.Serialize(FS, Obj)
                End Using
            End Sub

            ''' <summary>Reads back an object that serializeFunction wrote.</summary>
            Public Function deserializeFunction(ByVal Stream As Stream) As Object
                Dim BF As New BinaryFormatter
                Return BF.Deserialize(Stream)
            End Function

            Public Sub Dispose() Implements IDisposable.Dispose
                GC.SuppressFinalize(Me)
            End Sub
        End Class
#End Region

    End Module

End Namespace
