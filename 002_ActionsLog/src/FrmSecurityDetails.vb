' Shows a byte payload of serialized key/value pairs as rows in a two-column grid. The constructor
' registers localized header texts and passes the form to a language Mirror, then keeps the bytes.
' On Load the table is rebuilt with two string columns, the grid is bound to it and styled, and
' only then are the bytes turned into rows. FillTable must run before StyleGrid and ViewDetails,
' since it replaces the table the grid binds to and the rows go into.
Option Explicit On
Imports System
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Telerik.WinControls.UI
Imports System.Data
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine
Public Class FrmSecurityDetails
    Private details As Byte() = Nothing
    Private Tablex As System.Data.DataTable = New System.Data.DataTable

    Public Sub New(ByVal _Details As Byte())
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Runs after InitializeComponent because the Arabic branch reads the lbltitle control's
        ' name.
        buildCode()
        ' Add any initialization after the InitializeComponent() call.
        details = _Details

    End Sub
    Private Sub FrmTelerikDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        saveimage.Hide()
        btnsave.Hide()
        FillTable()
        StyleGrid()
        ViewDetails()

    End Sub


    Public Sub ViewDetails()
        If Not IsNothing(details) Then
            Dim Pairs As SoftexEngine.Softex_Library_Variables_and_Routines.Pairs
            Dim mDataRow As System.Data.DataRow
            Dim tablesIndex As Integer
            Dim tmpDetails As New PairsList
            Try
                Using ss As New SoftexEngine.Softex_Library_Variables_and_Routines.SerializeClass
                    Using mystream As New System.IO.MemoryStream(details)
                        ' If deserializing fails, the error is only logged and tmpDetails keeps
                        ' the PairsList created above.
                        tmpDetails = CType(ss.deserializeFunction(mystream), Softex_Library_Variables_and_Routines.PairsList)
                        mystream.Close()
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
            End Try

            tablesIndex = 0
            mDataRow = Nothing
            With tmpDetails
                ' Each pair becomes one row in list order, so a list of three pairs gives three
                ' rows.
                For Each Pairs In .Pair
                    mDataRow = Tablex.NewRow
                    With mDataRow
                        .Item("KeyName") = Pairs.KeyName
                        .Item("KeyValue") = Pairs.KeyValue
                    End With
                    Tablex.Rows.Add(mDataRow)
                    tablesIndex = tablesIndex + 1
                Next
                ' Marks the added rows as unchanged in the table.
                Call Tablex.AcceptChanges()

            End With
        End If
    End Sub

    '-----------------------------Styling
    Private Sub FillTable()
        Dim dColumns As DataColumnCollection
        ' Replaces the table made by the field initializer, so any earlier binding to that
        ' instance is dropped.
        Tablex = New System.Data.DataTable
        dColumns = Tablex.Columns
        Call dColumns.Add("KeyName", GetType(String))
        Call dColumns.Add("KeyValue", GetType(String))
        dColumns = Nothing
    End Sub

    Private Sub StyleGrid()

        With Me.Data1
            .DataSource = Me.Tablex
            Call GlobalFunctions.GetGridViewStyle(Me.Data1, False, True, True)
            With .Columns.Item("KeyName")
                ' Header texts come from the keys registered in buildCode, under index 0.
                .HeaderText = re.GetText("KeyName", 0)
                .MinWidth = 120
            End With
            With .Columns.Item("KeyValue")
                .HeaderText = re.GetText("KeyValue", 0)

            End With
        End With
    End Sub
    Private re As SoftexLangEngine.ResourcesEngine
    Private Sub buildCode()
        re = New SoftexLangEngine.ResourcesEngine(Me.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
        ' Texts are registered only when StartBuild returns True, and only for English or Arabic.
        If re.StartBuild() Then
            Select Case Lang
                Case Languages.English
                    re.BuildText("KeyName", 0, "Field Name", "")
                    re.BuildText("KeyValue", 0, "Field Value", "")
                Case Languages.Arabic
                    re.BuildText(Me.lbltitle.Name, 1, "مشاهدة بيانات منسقه", "")
                    re.BuildText("KeyName", 0, "الإسم", "")
                    re.BuildText("KeyValue", 0, "القيمة", "")
            End Select

            re.EndBuild()
        End If

        ' Uses Initilization.DefaultLang, not Lang, and is disposed once MirrorText has run.
        Using mirror As SoftexLangEngine.Mirror = New SoftexLangEngine.Mirror(Me.Name, Initilization.DefaultLang, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
            mirror.MirrorText(Me, Nothing, Nothing, Nothing, Nothing)
        End Using

    End Sub
End Class
