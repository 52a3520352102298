' Registers organization-chart action types in the inherited action type table, supplies their
' captions, and forwards event logging to GlobalFunctions. BuildActionsTBl runs the base build,
' then appends one row per action with its caption, numeric code and parent code. This forms a
' two-level tree: OrgChart_All sits under AllActions, and each specific org-chart action sits
' under OrgChart_All. Captions come from GetDefText, which reads Lang when the table is built, so
' the rows take the language in effect at that moment.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports SoftexEngine
Public Class Actions_MarketControl : Inherits MainClass
    ''' <summary>
    ''' Hands the database, Scode_ and user name straight to MainClass without keeping local copies.
    ''' </summary>
    Sub New(ByVal DB_ As SoftexEngine.SoftexSQLDB, ByVal Scode_ As Integer, ByVal UserName_ As String)
        MyBase.New(DB_, Scode_, UserName_)
    End Sub
    Public Overrides Sub BuildActionsTBl()
        ' The base rows are added first, so the org-chart rows follow them in the shared table.
        MyBase.BuildActionsTBl()

        ' Each row is {caption, action code, parent code}. For example, with Lang English,
        ' OrgChart_AddChart gives {"Add Organization Chart", 1, 11}, because AddChart is the first
        ' implicit enum value after AllActions = 0 and OrgChart_All is 11.
        With Initilization.actionTypeTbl.Rows
            ' This group row is the only one whose parent is AllActions (0), which makes it the
            ' root of the org-chart branch.
            .Add(New Object() {GetDefText(EnumActions.OrgChart_All), EnumActions.OrgChart_All, EnumActions.AllActions})
            ' Every row from here to the end of the block uses OrgChart_All as its parent, so they
            ' all nest under the group row added just above.
            .Add(New Object() {GetDefText(EnumActions.OrgChart_AddChart), EnumActions.OrgChart_AddChart, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_DeleteChart), EnumActions.OrgChart_DeleteChart, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_EditChart), EnumActions.OrgChart_EditChart, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_AddLevel), EnumActions.OrgChart_AddLevel, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_DeleteLevel), EnumActions.OrgChart_DeleteLevel, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_EditLevel), EnumActions.OrgChart_EditLevel, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_AddLevelEmp), EnumActions.OrgChart_AddLevelEmp, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_DeleteLevelEmp), EnumActions.OrgChart_DeleteLevelEmp, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_EditLevelEmp), EnumActions.OrgChart_EditLevelEmp, EnumActions.OrgChart_All})
            .Add(New Object() {GetDefText(EnumActions.OrgChart_MoveLevelEmp), EnumActions.OrgChart_MoveLevelEmp, EnumActions.OrgChart_All})
        End With
    End Sub
    ''' <summary>
    ''' A thin pass-through: all arguments, including the optional transaction passed ByRef, reach
    ''' GlobalFunctions.AddNewEvent unchanged and in the same order.
    ''' </summary>
    Public Sub AddNewEvent(ByVal actionType As EnumActions, ByVal desc As String, ByVal sideCode As Integer, ByVal transID As Integer, ByVal rawData As Object, ByVal rawDataType As GlobalFunctions.EnumRawDataType, ByVal details As List(Of Pairs), Optional ByRef DBTrans As SqlTransaction = Nothing)
        GlobalFunctions.AddNewEvent(actionType, desc, sideCode, transID, rawData, rawDataType, details, DBTrans)
    End Sub
    ''' <summary>
    ''' Forwards the new side code, the old side code and the action type unchanged to
    ''' GlobalFunctions.MoveEvent, along with the caller's optional transaction.
    ''' </summary>
    Public Sub MoveEvent(ByVal sideCode As Integer, ByVal OldSidecode As Integer, ByVal actionType As EnumActions, Optional ByRef DBTrans As SqlTransaction = Nothing)
        GlobalFunctions.MoveEvent(sideCode, OldSidecode, actionType, DBTrans)
    End Sub
    ''' <summary>
    ''' Only AllActions has an explicit value, so the rest count up from 1 to 11 in declaration
    ''' order. Inserting or reordering a member renumbers every member after it and changes the
    ''' codes written to the action table.
    ''' </summary>
    Enum EnumActions As Integer
        AllActions = 0

        OrgChart_AddChart
        OrgChart_EditChart
        OrgChart_DeleteChart
        OrgChart_AddLevel
        OrgChart_EditLevel
        OrgChart_DeleteLevel
        OrgChart_AddLevelEmp
        OrgChart_EditLevelEmp
        OrgChart_DeleteLevelEmp
        OrgChart_MoveLevelEmp

        OrgChart_All
    End Enum
    ''' <summary>
    ''' Lang 1 gives English and 0 gives Arabic; any other Lang, or an action not listed here such
    ''' as AllActions, falls through to an empty caption.
    ''' </summary>
    Public Function GetDefText(ByVal A As EnumActions) As String

        ' Lang comes from the base class. `Case Is =` behaves like a plain equality Case, so only
        ' exact matches on English or Arabic pick a caption set.
        Select Case Lang
            Case Is = Languages.English
                Select Case A
                    Case Is = EnumActions.OrgChart_All
                        Return "All Organization Chart Actions"
                    Case Is = EnumActions.OrgChart_AddChart
                        Return "Add Organization Chart"
                    Case Is = EnumActions.OrgChart_DeleteChart
                        Return "Delete Organization Chart"
                    Case Is = EnumActions.OrgChart_EditChart
                        Return "Edit Organization Chart"
                    Case Is = EnumActions.OrgChart_AddLevel
                        Return "Add Org. Chart Level"
                    Case Is = EnumActions.OrgChart_DeleteLevel
                        Return "Delete Org. Chart Level"
                    Case Is = EnumActions.OrgChart_EditLevel
                        Return "Edit Org. Chart Level"
                    Case Is = EnumActions.OrgChart_AddLevelEmp
                        Return "Add Org. Chart Level Employee"
                    Case Is = EnumActions.OrgChart_DeleteLevelEmp
                        Return "Delete Org. Chart Level Employee"
                    Case Is = EnumActions.OrgChart_EditLevelEmp
                        Return "Edit Org. Chart Level Employee"
                    Case Is = EnumActions.OrgChart_MoveLevelEmp
                        Return "Move Employee From Level To Another"
                End Select
            ' The Arabic captions cover the same eleven actions as the English branch, so adding
            ' an action means adding a case to both branches.
            Case Is = Languages.Arabic
                Select Case A
                    Case Is = EnumActions.OrgChart_All
                        Return "جميع حركات الهيكل الوظيفى"
                    Case Is = EnumActions.OrgChart_AddChart
                        Return "إضافة هيكل وظيفى"
                    Case Is = EnumActions.OrgChart_DeleteChart
                        Return "حذف هيكل وظيفى"
                    Case Is = EnumActions.OrgChart_EditChart
                        Return "تعديل هيكل وظيفى"
                    Case Is = EnumActions.OrgChart_AddLevel
                        Return "إضافة مستوى لهيكل وظيفى"
                    Case Is = EnumActions.OrgChart_DeleteLevel
                        Return "حذف مستوى لهيكل وظيفى"
                    Case Is = EnumActions.OrgChart_EditLevel
                        Return "تعديل مستوى لهيكل وظيفى"
                    Case Is = EnumActions.OrgChart_AddLevelEmp
                        Return "إضافة موظف لمستوى هيكل وظيفى"
                    Case Is = EnumActions.OrgChart_DeleteLevelEmp
                        Return "حذف موظف لمستوى هيكل وظيف"
                    Case Is = EnumActions.OrgChart_EditLevelEmp
                        Return "تعديل موظف لمستوى هيكل وظيفى"
                    Case Is = EnumActions.OrgChart_MoveLevelEmp
                        Return "نقل موظف من مستوى إلى أخر"
                End Select
        End Select
        Return ""
    End Function
End Class
