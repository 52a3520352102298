''' <summary>
''' The snapshot an event keeps: a DataTable (from a DataRow or a DataTable) or a DataSet, in obj.
''' AddNewEvent serializes it into the event's RawData bytes, and FrmSecurityRawData and the Excel
''' export read it back.
''' </summary>
<Serializable()>
Public Class RawDataClass
    Public obj As Object = Nothing
End Class
