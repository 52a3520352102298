' Shows serialized raw data in a Telerik grid on a form whose captions come from a resource
' builder. The constructor builds the localized texts and stores the byte array and its type; the
' Load handler then calls ViewRawData. ViewRawData deserializes the bytes into a RawDataClass and
' binds its obj by that type. A DataTable is bound directly, while a DataSet becomes a master
' table with an expandable child table. SetColumnProperties and the child-table loop share the
' same column rules: hiding, date format and decimal format.
#Region "Imports"
Imports System
Imports System.Data
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexLangEngine
Imports Telerik.WinControls.UI
#End Region

Public Class FrmSecurityRawData
#Region "Members"
    ''' <summary>
    ''' Serialized RawDataClass bytes, read only when the form loads.
    ''' </summary>
    Private rawData() As Byte = Nothing
    ''' <summary>
    ''' Chooses how the deserialized obj is cast and bound in ViewRawData.
    ''' </summary>
    Private rawDataType As GlobalFunctions.EnumRawDataType
    Private re As ResourcesEngine
#End Region
#Region "Constructors"
    Public Sub New(ByVal _rawData() As Byte, ByVal _rawDataType As GlobalFunctions.EnumRawDataType)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The texts are built before the fields are set, which is harmless because rawData is
        ' first read in the Load handler.
        buildCode()
        ' Add any initialization after the InitializeComponent() call.
        rawData = _rawData
        rawDataType = _rawDataType
    End Sub
#End Region
#Region "Events"
    Private Sub FrmTelerikRawData_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.saveimage.Hide()
        Me.btnsave.Hide()
        ViewRawData()
    End Sub
#End Region
#Region "Methods"
    ''' <summary>
    ''' Any error while deserializing is logged and ends the method with nothing bound. Casts of obj
    ''' happen after the Try, so a mismatch between rawDataType and the real object is thrown to the
    ''' caller. An unmatched rawDataType binds nothing but still runs the best-fit and style steps.
    ''' </summary>
    Public Sub ViewRawData()
        ' Starts as a new instance so rdc is not Nothing; if deserializing fails the error is
        ' logged and the grid setup below is skipped.
        Dim rdc As New RawDataClass
        Try
            Using serializer As New SerializeClass
                Using s As New System.IO.MemoryStream(rawData)
                    rdc = DirectCast(serializer.deserializeFunction(s), RawDataClass)
                    s.Close()
                End Using
            End Using
        Catch ex As Exception
            LogError(ex.ToString())
            Return
        End Try
        With rdc
            Select Case rawDataType
                ' Both DataRow and DataTable expect obj to already be a DataTable.
                Case GlobalFunctions.EnumRawDataType.DataRow, GlobalFunctions.EnumRawDataType.DataTable
                    Me.Data1.DataSource = CType(.obj, DataTable)
                    SetColumnProperties(CType(.obj, DataTable))
                Case GlobalFunctions.EnumRawDataType.DataSet
                    Dim Tbl As DataTable
                    Dim View1 As GridViewTemplate, rvRelation As GridViewRelation, col As DataColumn
                    ' Only tables named BasicTbl and DataTbl are used, and any other table in the
                    ' set is ignored.
                    For Each Tbl In CType(.obj, DataSet).Tables
                        If Tbl.TableName = "BasicTbl" Then
                            Me.Data1.DataSource = Tbl
                            SetColumnProperties(Tbl)
                        ElseIf Tbl.TableName = "DataTbl" Then
                            View1 = New GridViewTemplate()
                            View1.DataSource = Tbl
                            View1.BestFitColumns()
                            Me.Data1.Templates.Add(View1)
                            ' Both tables need a column named RelationCol, which links each master
                            ' row to its child rows.
                            rvRelation = New GridViewRelation(Me.Data1.MasterTemplate)
                            With rvRelation
                                .ChildTemplate = View1
                                .RelationName = "TableData"
                                .ParentColumnNames.Add("RelationCol")
                                .ChildColumnNames.Add("RelationCol")
                            End With
                            Me.Data1.Relations.Add(rvRelation)
                            For Each col In Tbl.Columns
                                ' Indexing by name relies on the template having created its
                                ' columns from its DataSource.
                                With View1.Columns(col.ColumnName)
                                    If col.Caption = "Invisible" Then
                                        .IsVisible = False
                                    ElseIf col.DataType Is GetType(Date) Then
                                        .FormatString = "{0:d}"
                                    ElseIf col.DataType Is GetType(Decimal) Then
                                        .FormatString = "{0:n2}"
                                    End If
                                End With
                            Next
                        End If
                    Next
                    ' Expands every master row so its child rows show without a click.
                    For Each row As GridViewRowInfo In Me.Data1.Rows
                        row.IsExpanded = True
                    Next
            End Select
            Me.Data1.BestFitColumns()
            GlobalFunctions.GetGridViewStyle(Me.Data1, False, True, False)
        End With
    End Sub
    Private Sub Data1_CreateRow(sender As System.Object, e As Telerik.WinControls.UI.GridViewCreateRowEventArgs) Handles Data1.CreateRow
        e.RowInfo.MinHeight = 35
    End Sub
    ''' <summary>
    ''' Must run after Data1.DataSource is set so the named grid columns exist. A column captioned
    ''' Invisible is hidden and skips formatting. Date columns use the short date pattern, and
    ''' Decimal columns use two decimals with group separators, so 1234.5 shows as 1,234.50 under
    ''' en-US.
    ''' </summary>
    Private Sub SetColumnProperties(ByVal Tbl As DataTable)
        Dim col As DataColumn
        For Each col In Tbl.Columns
            Dim colItem As Telerik.WinControls.UI.GridViewDataColumn = Me.Data1.Columns(col.ColumnName)
            With colItem
                If col.Caption = "Invisible" Then
                    .IsVisible = False
                ElseIf col.DataType Is GetType(Date) Then
                    .FormatString = "{0:d}"
                ElseIf col.DataType Is GetType(Decimal) Then
                    .FormatString = "{0:n2}"
                End If
            End With
        Next
    End Sub
#Region "Routines"
    ''' <summary>
    ''' The resource engine is keyed by form name, assembly name and version. Texts are added only
    ''' when StartBuild returns True. English sets only the HeaderText property, while Arabic also
    ''' sets the title label. Mirror is then applied with the default language and is disposed by
    ''' the Using block.
    ''' </summary>
    Private Sub buildCode()
        'Label Builder
        re = New ResourcesEngine(Me.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString())
        If re.StartBuild() Then
            Select Case Lang
                Case Initilization.appLanguage.English
                    re.BuildText("HeaderText", ResourcesEngine.TextType.Properities, "Table Name", "")

                Case Initilization.appLanguage.Arabic
                    re.BuildText(Me.lbltitle.Name, ResourcesEngine.TextType.Text, "مشاهدة بيانات غير منسقه", "")

                    re.BuildText("HeaderText", ResourcesEngine.TextType.Properities, "إسم الجدول", "")

            End Select
            re.EndBuild()
        End If
        'End Label Builder
        Using _Mirror As New Mirror(Me.Name, Initilization.DefaultLang, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName().Version.ToString())
            _Mirror.MirrorText(Me, Nothing, Nothing, Nothing, Nothing)
        End Using
    End Sub
#End Region
#End Region
End Class
