' Stand-in for the maker's engine library (SoftexEngine): a settings file of key/value pairs
' (settings.xml), as <settings><setting key="..." value="..."/></settings>.
' Only the members that the project's files call, written from those callers.
Imports System.Xml.Linq

Namespace SoftexEngine

    ''' <summary>Reads and writes key/value settings in an XML file.</summary>
    Partial Public Class xmlSettings

        ''' <summary>Sets one key in the file, creating the file when it is missing.</summary>
        Public Shared Sub WriteXML(ByVal FilePath As String, ByVal Key As String, ByVal Value As String)
            Dim Values As New Dictionary(Of String, String)
            Values(Key) = Value
            WriteXML(FilePath, Values)
        End Sub

        ''' <summary>Sets several keys in the file at once; keys not given keep their values.</summary>
        Public Shared Sub WriteXML(ByVal FilePath As String, ByVal Values As Dictionary(Of String, String))
            Dim Doc As XDocument
            If IO.File.Exists(FilePath) Then
                Doc = XDocument.Load(FilePath)
            Else
                Doc = New XDocument(New XElement("settings"))
            End If
            For Each KV As KeyValuePair(Of String, String) In Values
                Dim Item As XElement = Doc.Root.Elements("setting").FirstOrDefault(Function(x) CStr(x.Attribute("key")) = KV.Key)
                If Item Is Nothing Then
                    Item = New XElement("setting", New XAttribute("key", KV.Key))
                    Doc.Root.Add(Item)
                End If
                Item.SetAttributeValue("value", If(KV.Value, ""))
            Next
            Doc.Save(FilePath)
        End Sub

        ''' <summary>All the keys of the file; an empty set when the file is missing.</summary>
        Public Shared Function ReadXML(ByVal FilePath As String) As Dictionary(Of String, String)
            Dim Values As New Dictionary(Of String, String)
            If IO.File.Exists(FilePath) Then
                For Each Item As XElement In XDocument.Load(FilePath).Root.Elements("setting")
                    Values(CStr(Item.Attribute("key"))) = CStr(Item.Attribute("value"))
                Next
            End If
            Return Values
        End Function

    End Class

End Namespace
