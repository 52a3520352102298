' Lets the user pick one entry of a ComboX2 from a searchable list, then locks that combo onto the
' chosen key. The constructor copies the combo's items into LST and stores the combo in ActiveCTL
' together with FormMode. The search handler and SaveData both read these two fields, one to
' rebuild the list and the other to write the choice back. Each change to TxtSearch_Contains
' refills LST from the combo's items, and SaveData closes the form only after LockOnKey succeeds.
Imports System.ComponentModel
Imports Telerik.WinControls.UI
Imports SoftexEngine.TelerikSharedCode_WinFormsControls
Imports SoftexEngine.SoftexCTLS2
Imports MC_SharedTranslation.MC_Translation.Validation_CommonErrors
Imports SoftexEngine

Public Class FrmFilterComboItems
    'programmer generic notes
    'all coming with formMode, ActiveCTL

    Enum EnumFormMode
        ComboX2
    End Enum

    Dim FormMode As EnumFormMode
    Dim ActiveCTL As Windows.Forms.Control

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal CTL_ As ComboX2, ByVal OverrideTitle_Optional As String)
        Me.New()
        ' A blank or whitespace-only title keeps the title text set in the designer.
        If OverrideTitle_Optional.Trim.Length > 0 Then
            lbltitle.Text = OverrideTitle_Optional
        End If
        ' With no items, ActiveCTL stays Nothing and the form closes as soon as it is shown.
        If CTL_.Items.Count > 0 Then
            FormMode = EnumFormMode.ComboX2
            ActiveCTL = CTL_
            LST.BeginUpdate()
            For i As Integer = 0 To CTL_.Items.Count - 1
                Try
                    Dim CurItem As ListItem
                    ' An item that is not a ListItem fails this cast, and its error is logged
                    ' while the loop goes on with the next item; the search handler instead skips
                    ' such items silently through OfType.
                    CurItem = CType(CTL_.Items(i), ListItem)
                    AddRadItem(LST, CurItem.MyText, CurItem.MyValue, False)
                    CurItem = Nothing
                Catch ex As Exception
                    LogError(ex.ToString & " :: @MC_Shared." & Me.Name & ".New (Combox2)")
                End Try
            Next
            LST.EndUpdate()
        Else
            Msg(NoRecordsAvailableForSearch, "", Nothing, False)
            AddHandler Me.Shown, Sub() Close()
        End If
    End Sub

    Protected Overrides Sub SaveData()
        ' With nothing selected the form stays open and focus returns to the list.
        If IsNothing(LST.SelectedItem) Then
            Msg(PleaseSelectItem, "", Nothing, False)
            LST.Focus()
            Return
        End If

        Try
            Select Case FormMode
                Case EnumFormMode.ComboX2
                    Dim CTLX2 As ComboX2 = CType(ActiveCTL, ComboX2)
                    ' Close is reached only if LockOnKey does not throw. Any failure, including
                    ' the unsupported-mode exception below, is logged and reported through
                    ' ConnError, and the form stays open.
                    CTLX2.LockOnKey(GetCodex(LST, 0))
                    CTLX2 = Nothing
                    Close()
                    Return
                Case Else
                    Throw New Exception("UnSupported Control Type")
            End Select


        Catch ex As Exception
            LogError(ex.ToString & ":: @MC_shared." & Me.Name & ".savedata")
            ConnError("")
        End Try


    End Sub


    Private Sub TxtSearch_Contains_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSearch_Contains.TextChanged
        Try
            Cursor = Cursors.WaitCursor
            LST.BeginUpdate()
            LST.Items.Clear()
            ' The search text is lowercased here, and so is each row text below, so matching is a
            ' case-insensitive substring test: "ab" keeps "Cable".
            Dim Username As String = TxtSearch_Contains.Text.Trim.ToLower
            If Username.Length = 0 Then

                Select Case FormMode
                    Case EnumFormMode.ComboX2
                        For Each Row As ListItem In CType(ActiveCTL, ComboX2).Items.OfType(Of ListItem)()
                            AddRadItem(LST, Row.MyText, Row.MyValue, False)
                        Next
                        ' Leaving here still runs the Finally block, so EndUpdate and the cursor
                        ' reset happen on this path too.
                        Exit Sub
                End Select

            Else

                Select Case FormMode
                    Case EnumFormMode.ComboX2
                        For Each Row As ListItem In CType(ActiveCTL, ComboX2).Items.OfType(Of ListItem)()
                            If Row.MyText.ToLower.Contains(Username) Then
                                AddRadItem(LST, Row.MyText, Row.MyValue, False)
                            End If
                        Next

                End Select

            End If
        Catch ex As Exception
            LogError(ex.ToString & " :: @MC_Shared.FrmFilterComboItems.TxtSearch_Contains_TextChanged")
        Finally
            LST.EndUpdate()
            Cursor = Cursors.Arrow
        End Try
    End Sub

End Class
