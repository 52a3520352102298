' Records action events and moves them between side codes through BusinessLogic. Outside the web
' environment, AddNewEvent serializes the raw data and the detail pairs to two files in a Temp
' folder under the application's start-up path. It reads each file back into a byte array and
' passes both arrays to SaveData, or to SaveDataInTrans when a transaction is given. The byte
' arrays and the files are module-wide, so each call overwrites what the previous call left. The
' module also picks the connection string and applies a shared look to grid views.
Imports System.Drawing
Imports System.IO
Imports System.IO.File
Imports Telerik.WinControls.UI
Imports SoftexEngine
Imports System.Data.SqlClient

Public Module GlobalFunctions

    Private DirPath As String = Application.StartupPath + "\Temp"
    Private RawDataFilePath As String = DirPath + "\RawData.txt"
    Private DetailsFilePath As String = DirPath + "\Details.txt"


    Private detailsSave() As Byte = Nothing
    Private rawSave() As Byte = Nothing

    Public Enum EnumRawDataType
        DataRow
        DataTable
        DataSet
    End Enum

    Public Sub AddNewEvent(ByVal actionType As Integer, ByVal desc As String, ByVal sideCode As Integer, ByVal transID As Integer,
                           ByVal rawData As Object, ByVal rawDataType As EnumRawDataType, ByVal details As List(Of Pairs), Optional ByRef DBTrans As SqlTransaction = Nothing)

        ' Cleared first, so a failed serialization, or the web environment, saves Nothing rather
        ' than the previous event's bytes.
        rawSave = Nothing
        detailsSave = Nothing

        '1- prepare raw data and details (not under the web environment)
        If Not WebAccess.Working_Under_WebEnvironment Then
            DirectoryExists()
            If Not IsNothing(rawData) Then
                Dim rawDataClass As New RawDataClass
                Select Case rawDataType
                    Case EnumRawDataType.DataRow
                        Dim tbl As New DataTable
                        ' A single row is copied into a new one-row table with the same schema, so
                        ' every raw-data type is stored as a table or data set. AcceptChanges
                        ' marks the copied row unchanged.
                        tbl = CType(rawData, DataRow).Table.Clone()
                        tbl.ImportRow(CType(rawData, DataRow))
                        tbl.AcceptChanges()
                        rawDataClass.obj = tbl

                    Case EnumRawDataType.DataTable
                        rawDataClass.obj = rawData

                    Case EnumRawDataType.DataSet
                        rawDataClass.obj = rawData

                End Select

                Using Sh As New SerializeClass
                    Try
                        Sh.serializeFunction(RawDataFilePath, rawDataClass)
                        rawSave = FileToByte(RawDataFilePath)
                    Catch ex As Exception
                        ' A serialization or read failure is logged, and the event is still saved
                        ' without raw data.
                        ZallevexDAO.LogError(ex, " :: ActionsLog.AddNewEvent")
                    End Try
                End Using
            End If

            ' Details are wrapped in a PairsList and serialized the same way; a failure here
            ' likewise leaves detailsSave as Nothing.
            If Not IsNothing(details) Then
                Dim P As New PairsList

                For Each W As Pairs In details
                    P.Pair.Add(W)
                Next

                Using Sh As New SerializeClass
                    Try
                        Sh.serializeFunction(DetailsFilePath, P)
                        detailsSave = FileToByte(DetailsFilePath)
                    Catch ex As Exception
                        ZallevexDAO.LogError(ex, " :: ActionsLog.AddNewEvent")
                    End Try
                End Using
            End If
        End If

        '2- save data
        Using B As New BusinessLogic
            ' Without a transaction, save errors are logged and swallowed. With one, exceptions
            ' from SaveDataInTrans reach the caller, who still owns the transaction.
            If IsNothing(DBTrans) Then
                Try
                    Call B.SaveData(0, actionType, desc, sideCode, transID, rawSave, rawDataType, detailsSave)

                Catch ex As Exception
                    ZallevexDAO.LogError(ex, " :: ActionsLog.AddNewEvent")
                End Try
            Else
                Call B.SaveDataInTrans(0, actionType, desc, sideCode, transID, rawSave, rawDataType, detailsSave, DBTrans)
            End If

        End Using
    End Sub

    Public Function MoveEvent(ByVal SideCode As Integer, ByVal OldSidecode As Integer, ByVal actionType As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Using BL As New BusinessLogic
            Try
                ' The result of GetActionData goes straight into MoveActionData. The function
                ' returns True only when the move reports success; any exception is logged and
                ' gives False.
                If BL.MoveActionData(BL.GetActionData(SideCode, OldSidecode, actionType, DBTrans), SideCode, DBTrans) Then Return True

                Return False


            Catch ex As Exception
                ZallevexDAO.LogError(ex, " :: ActionsLog.MoveEvent")
                Return False
            End Try
        End Using
    End Function

    Private Sub DirectoryExists()
        If Directory.Exists(DirPath) = False Then
            Try
                Directory.CreateDirectory(DirPath)
            Catch ex As Exception
                SoftexEngine.LogError(ex.ToString)
            End Try
        End If
    End Sub

    Private Function FileToByte(ByVal filePath As String) As Byte()
        Dim FS As New FileStream(filePath, FileMode.Open, FileAccess.Read)
        ' VB array bounds are upper indexes, so Length - 1 gives exactly Length bytes.
        Dim B(FS.Length - 1) As Byte
        Try
            FS.Read(B, 0, FS.Length)
        Catch ex As Exception
            SoftexEngine.LogError(ex.ToString)
        Finally
            FS.Close()
        End Try

        Return B
    End Function

    Friend Function GetConStr() As String
        ' Web use takes the web connection string; otherwise the string comes from the db object
        ' set by Initilization or MainClass.
        If WebAccess.Working_Under_WebEnvironment Then
            Return WebAccess.GetCnStr()
        End If
        Return db.ExposeDbCnString(1234)
    End Function

#Region "UI Styles"
    Public Sub GetGridViewStyle(ByRef Data1 As RadGridView, Optional ByVal MultiSelect As Boolean = True,
                                Optional ByVal FullRowSelect As Boolean = False,
                                Optional ByVal AutoFill As Boolean = True)
        With Data1
            ' Header and row heights are fixed at 40 pixels. Columns are not generated, so callers
            ' must add their own. FullRowSelect and AutoFill change settings only when True.
            .TableElement.TableHeaderHeight = 40
            .TableElement.RowHeight = 40
            .AutoGenerateColumns = False
            If AutoFill Then .AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
            .ForeColor = Color.Black
            If FullRowSelect Then .SelectionMode = Telerik.WinControls.UI.GridViewSelectionMode.FullRowSelect
            .MultiSelect = MultiSelect
        End With
    End Sub
#End Region

End Module
