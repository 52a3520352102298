Imports System.IO, System.IO.Compression
Public Class GZip

    ''' <summary>
    ''' Decompresses the bytes and loads the XML with ReadXml, which reads an inline schema or
    ''' infers one; input that is not valid GZip or XML throws to the caller.
    ''' </summary>
    Public Shared Function UnzipDataset(ByVal CompressedData() As Byte) As DataSet
        Dim Res As New DataSet
        Using ms As New MemoryStream(CompressedData)
            Using gz As New GZipStream(ms, CompressionMode.Decompress)
                Res.ReadXml(gz, XmlReadMode.Auto)
                gz.Close()
            End Using
            ms.Close()
        End Using
        Return Res
    End Function


End Class
