' A dialog for picking a cost center and an activity. The constructor fills two lookup controls,
' Load applies the starting keys, and SaveData writes the choices back to CC and Activity for the
' caller to read.
Imports SoftexEngine.SoftexModule

Public Class FrmEditCCAndActivity
    Public CC As Integer
    Public Activity As Integer

    Public Sub New(ByVal _CC As Integer, ByVal _Activity As Integer, ByVal Title As String, ByVal CCTbl As DataTable, ByVal ActivitiesTBl As DataTable)
        MyBase.New()
        InitializeComponent()
        CC = _CC
        Activity = _Activity
        ' A blank or whitespace-only title keeps the label's designer text.
        If Title.Trim.Length > 0 Then
            Me.lbltitle.Text = Title
        End If

        ' When the caller passes Nothing, the table comes from OfflineStorageModule instead.
        If IsNothing(CCTbl) Then
            CCTbl = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.CostCenter, False)
        End If
        Me.txtCC.LoadData(CCTbl.DefaultView, "", 0)
        If IsNothing(ActivitiesTBl) Then
            ActivitiesTBl = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Activites_Analysis, False)
        End If
        Me.txtActivities.LoadData(ActivitiesTBl.DefaultView, "", 0)
    End Sub

    Private Sub FemEditCCANdActivity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        DisableLastSettings = True
        Me.txtCC.LockOnKey(CC)
        Me.txtActivities.LockOnKey(Activity)
    End Sub

    Protected Overrides Sub SaveData()
        ' The fields change only here, so closing another way leaves the constructor values.
        CC = Me.txtCC.GetCodex
        Activity = Me.txtActivities.GetCodex
        Me.Close()
    End Sub
End Class
