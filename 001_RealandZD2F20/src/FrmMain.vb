' Lets a user connect to an attendance database, load the log for a date range into a Telerik
' grid, save what is shown as XML, and back up then clear the log. The connect and filter buttons
' both pass through ValidateMe and then GetAndDisplayAttendanceTBl. That method fetches rows into
' TblX and hands them to Styling_AndLinkingGridToDataSource for binding. The clear-log handler
' reads the same TblX and the shared DBUtility object. The startup argument in FileName_Argument
' names the XML file that the save handler writes and the constructor deletes, so the program
' needs at least one command-line argument.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports Telerik.WinControls.UI
Imports System.IO
Imports Telerik.WinControls.Data
Imports MC_Shared
Imports System.ComponentModel
Imports SoftexEngine

Partial Public Class FrmMain
    ''' <summary>
    ''' Name taken from the first command-line argument; it is the base name of the XML sheet in the
    ''' startup folder.
    ''' </summary>
    Private FileName_Argument As String = ""
    ''' <summary>
    ''' Latest result of GetAttendanceLog, replaced on each fetch; the clear-log handler backs up
    ''' this table rather than the grid.
    ''' </summary>
    Private TblX As New DataTable
    ''' <summary>
    ''' Created on first connect or fetch and then reused by filtering and clearing.
    ''' </summary>
    Private DBUtility As RealandDatabaseUtilities = Nothing
    ''' <summary>
    ''' Designer heights captured in the constructor so the collapsible panels can return to full
    ''' size after being shrunk to 25 pixels.
    ''' </summary>
    Private PanelConnectionHeight As Integer = 0
    Private PanelFilterHeight As Integer = 0

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Try
            Me.SuspendLayout()
            ' Both panels start expanded, so they show the "up" arrow that matches the
            ' lblConnection_Click and lblFilters_Click toggles.
            lblConnection.Image = SharedResources.up3
            lblFilters.Image = SharedResources.up3

            ' Must be read before any collapse, because the toggles overwrite Height with 25.
            PanelConnectionHeight = PanelConnect.Height
            PanelFilterHeight = PanelFilter.Height

            'Getting Previous Login Settings
            Me.txtDBName.Text = My.Settings.DatabaseName
            Me.txtComputerName.Text = My.Settings.ServerName
            Me.txtLogin.Text = My.Settings.Login

            'Get The Started Up Process File Name
            FileName_Argument = Environment.GetCommandLineArgs(1)

            'Delete File If Already Existed
            'If the Form Was Used Before
            Dim Str_Xml As String = (Application.StartupPath & "\" & FileName_Argument & ".xml")
            ' Removes the sheet left by an earlier run, so a file at this path can only come from
            ' this session's save.
            If My.Computer.FileSystem.FileExists(Str_Xml) Then
                My.Computer.FileSystem.DeleteFile(Str_Xml)
            End If
        Catch ex As Exception
            ' The suffix tags the log entry with the routine it came from, matching the other
            ' handlers.
            Dim Str_Message As String = ex.ToString & ": :@FrmGrid_FrmMain.New"
            LogError(Str_Message)
            ' An out-of-range argument index produces a message mentioning the array, which is how
            ' the missing-argument case is picked out and the application ended.
            If ex.ToString.Contains("array") = True Then
                MsgBox("Cannot Start Application" & vbNewLine & "No Arguments Passed!", MsgBoxStyle.Critical, "Error!")
                End
            Else
                MsgBox("Unexpected Error Occurd!")
            End If
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

#Region " Connect To DataBase"
    ''' <summary>
    ''' Always builds a fresh utility from the current text boxes, replacing any earlier one, then
    ''' loads the first range and hides the connection panel for the filter panel.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnectAndFilter.Click
        If ValidateMe() = True Then
            Try

                DBUtility = New RealandDatabaseUtilities _
                                     (txtComputerName.Text.Trim, _
                                      txtDBName.Text.Trim, _
                                      txtLogin.Text.Trim, _
                                      txtPassword.Text.Trim)

                'Getting First Attendance Log
                Call GetAndDisplayAttendanceTBl()
                PanelConnectButton.Visible = False
                PanelFilterButton.Visible = True
                PanelConnect.Visible = False

            Catch ex As TypeInitializationException
                ' Type-initialization failures show the full exception text instead of the generic
                ' message.
                MsgBox(ex.ToString)
            Catch ex As Exception
                Dim Str_Message As String = ex.ToString & ": :@FrmConnect_Main.btnConnect_Click"
                LogError(Str_Message)
                MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub
#End Region
    Private Sub bPoxLogo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bPoxLogo.Click
        Process.Start("www.vendorsite.example")
    End Sub

    ''' <summary>
    ''' Reuses the existing connection; GetAndDisplayAttendanceTBl only opens one if none exists
    ''' yet.
    ''' </summary>
    Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter.Click

        Me.Cursor = Cursors.WaitCursor
        If ValidateMe() Then
            Try
                'Filtering 
                'Filtering 
                'Filtering 
                'Filtering
                Call GetAndDisplayAttendanceTBl()

            Catch ex As Exception
                Dim Str_Message As String = ex.ToString & ": :@FrmGrid_Main.btnFilter_Click"
                LogError(Str_Message)
                MsgBox("Error while Trying To Search For Requested Data!", MsgBoxStyle.Exclamation, "Search Error!")
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

#Region " ClearLog ClearLog ClearLog"
    ''' <summary>
    ''' Requires rows in the grid and a Yes answer. It saves a copy of TblX, asks the database to
    ''' clear, and detaches the grid only when ClearTable reports success.
    ''' </summary>
    Private Sub btnClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLog.Click

        If Grd.Rows.Count > 0 Then
            If MsgBox("Clearing Log Will Clear All The Data Inside The Attendance Log." & vbNewLine & "Do You Want To Continue?", MsgBoxStyle.YesNo, "Attenntion") = MsgBoxResult.Yes Then
                Me.Cursor = Cursors.WaitCursor
                Try
                    'Saving The Attendance Log Before Deleting It
                    'Saving The Attendance Log Before Deleting It
                    'Saving The Attendance Log Before Deleting It
                    Dim Ds As New DataSet
                    Ds.Tables.Add(TblX.Copy)
                    ' The current time becomes the table name, and through Str_Name the backup
                    ' file name, so each clear writes a separate backup.
                    Ds.Tables(0).TableName = Date.Now
                    ' Slashes and colons in the time text are turned into dashes because Windows
                    ' file names cannot contain them.
                    Dim Str_Name As String = Ds.Tables(0).TableName.Replace("/", "-")
                    Str_Name = Str_Name.Replace(":", "-")

                    ' The backup is written before the clear, so the log is only emptied once
                    ' its rows are safely on disk.
                    If IO.File.Exists(Application.StartupPath & "\Backups") = False Then
                        IO.Directory.CreateDirectory(Application.StartupPath & "\Backups")
                    End If
                    Dim Str_Path As String = (Application.StartupPath & "\Backups\" & Str_Name) & ".xml"
                    ' Creating the file and disposing the stream at once frees the handle before
                    ' WriteXml reopens the path.
                    IO.File.Create(Str_Path).Dispose()

                    'Creating And Writing To The Backup File
                    'Creating And Writing To The Backup File
                    'Creating And Writing To The Backup File
                    Ds.WriteXml(Str_Path)
                    If DBUtility.ClearTable = False Then
                        MsgBox("Couldn't Delete Log!")
                    Else
                        Grd.DataSource = Nothing
                    End If
                Catch ex As UnauthorizedAccessException
                    ' Raised, for example, when the startup folder or Backups folder cannot be
                    ' written, in which case the log is not cleared.
                    MsgBox("Cannot Clear Log -Unauthorized Access Attempt!-, Please Try Again Later", MsgBoxStyle.Critical, "Unauthorized Access")
                Catch ex As Exception
                    Dim Str_Message As String = ex.ToString & ": :@FrmGrid.btnClearLog_Click"
                    LogError(Str_Message)
                    MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
                Finally
                    Me.Cursor = Cursors.Default
                End Try

            End If
        Else
            MsgBox("Nothing To Clear!", MsgBoxStyle.Exclamation, "")
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Copies the grid's bound table under the name TblX. It writes it to the startup folder as the
    ''' argument name plus ".xml", the file the constructor deletes on the next start.
    ''' </summary>
    Private Sub BtnSaveSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveSheet.Click
        If Grd.RowCount > 0 Then
            Dim SaveFileDialog As New SaveFileDialog
            Dim Ds As New DataSet
            ' Grd.RowCount above zero means a table was bound by
            ' Styling_AndLinkingGridToDataSource, so DataSource holds a DataTable here.
            Dim Tbl As DataTable = Grd.DataSource
            Ds.Tables.Add(Tbl.Copy)
            Ds.Tables(0).TableName = "TblX"
            SaveFileDialog.Filter = "XML Files(*.xml)|*.xml"
            SaveFileDialog.DefaultExt = "xml"
            SaveFileDialog.FileName = FileName_Argument & ".xml"
            Try
                Dim Str_FileName As String = SaveFileDialog.FileName
                Ds.WriteXml(Application.StartupPath & "\" & Str_FileName)
                If (File.Exists(Application.StartupPath & "\" & Str_FileName)) Then
                    MsgBox("Attendance Log Saved Successfully!")
                End If
            Catch ex As Exception
                Dim Str_Message As String = ex.ToString & ": :@FrmGrid.BtnSaveSheet_Click"
                LogError(Str_Message)
                MsgBox("Error Occurd While Trying To Save Attendance Log", MsgBoxStyle.Critical, "Error!")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Fails when the from-date, after getdatex, comes later than the to-date; equal values pass,
    ''' so a single-day range is allowed.
    ''' </summary>
    Private Function ValidateMe() As Boolean

        If getdatex(txtFromDate.Value) > getdatex(txtToDate.Value) Then
            MsgBox("Please Selected Valid Dates!")
            Return False
        Else
            Return True
        End If

    End Function

    Private Sub GetAndDisplayAttendanceTBl()
        Try
            ' The wait form is closed in Finally, so it disappears even when the fetch throws.
            FrmLoading_Wait.ShowForm_Custom()
            'Validating If There Is No Connection
            If IsNothing(DBUtility) Then
                DBUtility = New RealandDatabaseUtilities _
                                     (txtComputerName.Text.Trim, _
                                      txtDBName.Text.Trim, _
                                      txtLogin.Text.Trim, _
                                      txtPassword.Text.Trim)
            End If

            ' The grid is detached before the old table is emptied, so it never shows a
            ' half-cleared source.
            Grd.DataSource = Nothing
            TblX.Clear()
            TblX = DBUtility.GetAttendanceLog(txtFromDate.Value, txtToDate.Value, ChkAutoIdentification.Checked)

            'Checking If No Data Was Found
            If TblX.Rows.Count > 0 Then
                Call Styling_AndLinkingGridToDataSource(TblX)
            Else
                ' On an empty result the grid stays unbound and shows this text instead of rows.
                Grd.TableElement.Text = "No Data Were Found In The Selected Dates"
            End If
            TAttendance.SelectedTab = TSheet 'Show The Sheet To User 
        Catch ex As Exception
            Dim Str_Message As String = ex.ToString & ": :@FrmMain.GetAndDisplayAttendanceTBl"
            LogError(Str_Message)
            ' Rethrown after logging so the calling button handler shows its own message.
            Throw ex
        Finally
            FrmLoading_Wait.CloseForm_Custom()
        End Try
    End Sub
    ''' <summary>
    ''' Binds the given table to Grd, building its six display columns only on the first call and
    ''' resetting the sort order on every call.
    ''' </summary>
    Public Sub Styling_AndLinkingGridToDataSource(ByVal Tbl As DataTable)
        With Grd
            .TableElement.RowHeight = 25

            ' Columns persist on the grid, so later calls skip this block and reuse the first
            ' call's layout.
            If .Columns.Count <= 0 Then
                With .Columns

                    'Setting Columns
                    'Setting Columns
                    'Setting Columns

                    .Add("Count_")
                    With .Item(.Count - 1)
                        ' FieldName equal to the column name binds each grid column to the
                        ' same-named DataTable column.
                        .FieldName = .Name
                        .TextAlignment = ContentAlignment.MiddleCenter
                        .Width = 30
                    End With

                    .Add("WorkerCode_", "Employee Serial")
                    With .Item(.Count - 1)
                        .FieldName = .Name
                        .TextAlignment = ContentAlignment.MiddleCenter
                        .Width = 100
                    End With

                    .Add("VerifyMode_", "Verify Mode")
                    With .Item(.Count - 1)
                        .FieldName = .Name
                        .TextAlignment = ContentAlignment.MiddleCenter
                        .Width = 50
                    End With

                    .Add("InOutMode_", "Type Of Operation")
                    With .Item(.Count - 1)
                        .FieldName = .Name
                        .TextAlignment = ContentAlignment.MiddleCenter
                        .Width = 100
                    End With

                    .Add("DateX_Str", "Date Of Operation")
                    With .Item(.Count - 1)
                        .FieldName = .Name
                        .TextAlignment = ContentAlignment.MiddleCenter
                        .Width = 100
                    End With

                    .Add("TimeX_Str", "Time Of Operation")
                    With .Item(.Count - 1)
                        .FieldName = .Name
                        .TextAlignment = ContentAlignment.MiddleCenter
                        .Width = 100
                    End With
                    'End Setting Columns
                    'End Setting Columns
                    'End Setting Columns
                End With
            End If

            'Sorting
            'Sorting
            'Sorting
            'Sorting

            Dim SortedDscr_Worker As New SortDescriptor()
            SortedDscr_Worker.PropertyName = "WorkerCode_"
            SortedDscr_Worker.Direction = ListSortDirection.Ascending

            Dim SortedDscr_Dates As New SortDescriptor()
            SortedDscr_Dates.PropertyName = "Date_"
            SortedDscr_Dates.Direction = ListSortDirection.Ascending

            ' Clearing first keeps repeated calls from stacking duplicate descriptors; rows sort
            ' by WorkerCode_, then by Date_ within each worker.
            .MasterTemplate.SortDescriptors.Clear()
            .MasterTemplate.SortDescriptors.AddRange(New SortDescriptor() {SortedDscr_Worker, SortedDscr_Dates})

            'Sorting
            'Sorting
            'Sorting


            'Setting The Data Source
            'Setting The Data Source
            'Setting The Data Source
            .DataSource = Tbl

            'Setting The Data Source
            'Setting The Data Source
            'Setting The Data Source

        End With

    End Sub
    ''' <summary>
    ''' Keeps server, database and login for the next start, where the constructor reads them back;
    ''' the password is not stored.
    ''' </summary>
    Private Sub FrmGrid_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        With My.Settings
            .ServerName = txtComputerName.Text.Trim
            .DatabaseName = txtDBName.Text.Trim
            .Login = txtLogin.Text.Trim
        End With
    End Sub

#Region " Panels Buttons"
    Private Sub lblConnection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblConnection.Click
        ' 25 pixels is the collapsed height: a panel at or below it is restored to its saved
        ' height, any taller panel collapses.
        If PanelConnect.Height <= 25 Then
            lblConnection.Image = SharedResources.up3
            PanelConnect.Height = PanelConnectionHeight
        Else
            lblConnection.Image = SharedResources.down3
            PanelConnect.Height = 25
        End If
    End Sub
    Private Sub lblFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFilters.Click
        If PanelFilter.Height <= 25 Then
            lblFilters.Image = SharedResources.up3
            PanelFilter.Height = PanelFilterHeight
        Else
            lblFilters.Image = SharedResources.down3
            PanelFilter.Height = 25
        End If
    End Sub
#End Region
#Region "Database Connection Settings"

    ''' <summary>
    ''' Checking restores the saved login and enables both fields; unchecking disables and blanks
    ''' them, so the utility then receives empty login and password strings.
    ''' </summary>
    Private Sub ChckSQLAuthentication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChckSQLAuthentication.CheckedChanged
        If ChckSQLAuthentication.Checked Then
            lblLogin.Enabled = True
            txtLogin.Enabled = True
            txtLogin.Text = My.Settings.Login

            lblPassword.Enabled = True
            txtPassword.Enabled = True
        Else
            lblLogin.Enabled = False
            txtLogin.Enabled = False

            lblPassword.Enabled = False
            txtPassword.Enabled = False

            txtLogin.Text = ""
            txtPassword.Text = ""
        End If
    End Sub
#End Region
End Class
