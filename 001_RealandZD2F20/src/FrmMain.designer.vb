<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.bPoxLogo = New System.Windows.Forms.PictureBox()
        Me.TAttendance = New System.Windows.Forms.TabControl()
        Me.TConnect = New System.Windows.Forms.TabPage()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.PanelFilterButton = New System.Windows.Forms.Panel()
        Me.btnFilter = New Telerik.WinControls.UI.RadButton()
        Me.PanelConnectButton = New System.Windows.Forms.Panel()
        Me.btnConnectAndFilter = New Telerik.WinControls.UI.RadButton()
        Me.PanelFilter = New System.Windows.Forms.Panel()
        Me.ChkAutoIdentification = New System.Windows.Forms.CheckBox()
        Me.txtToDate = New System.Windows.Forms.DateTimePicker()
        Me.lblToDate = New System.Windows.Forms.Label()
        Me.txtFromDate = New System.Windows.Forms.DateTimePicker()
        Me.lblFromDate = New System.Windows.Forms.Label()
        Me.lblFilters = New Telerik.WinControls.UI.RadLabel()
        Me.PanelConnect = New System.Windows.Forms.Panel()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.lblLogin = New System.Windows.Forms.Label()
        Me.ChckSQLAuthentication = New System.Windows.Forms.CheckBox()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.lblDatabaseName = New System.Windows.Forms.Label()
        Me.txtComputerName = New System.Windows.Forms.TextBox()
        Me.lblComputerName = New System.Windows.Forms.Label()
        Me.lblConnection = New Telerik.WinControls.UI.RadLabel()
        Me.TSheet = New System.Windows.Forms.TabPage()
        Me.Grd = New Telerik.WinControls.UI.RadGridView()
        Me.PanelButtonsAttendance = New System.Windows.Forms.Panel()
        Me.btnClearLog = New Telerik.WinControls.UI.RadButton()
        Me.btnSaveSheet = New Telerik.WinControls.UI.RadButton()
        CType(Me.bPoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAttendance.SuspendLayout()
        Me.TConnect.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.PanelFilterButton.SuspendLayout()
        Me.PanelConnectButton.SuspendLayout()
        Me.PanelFilter.SuspendLayout()
        Me.PanelConnect.SuspendLayout()
        Me.TSheet.SuspendLayout()
        Me.PanelButtonsAttendance.SuspendLayout()
        Me.SuspendLayout()
        '
        'bPoxLogo
        '
        Me.bPoxLogo.BackColor = System.Drawing.Color.White
        Me.bPoxLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bPoxLogo.Dock = System.Windows.Forms.DockStyle.Top
        Me.bPoxLogo.Location = New System.Drawing.Point(0, 0)
        Me.bPoxLogo.Name = "bPoxLogo"
        Me.bPoxLogo.Size = New System.Drawing.Size(784, 60)
        Me.bPoxLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.bPoxLogo.TabIndex = 0
        Me.bPoxLogo.TabStop = False
        '
        'TAttendance
        '
        Me.TAttendance.Controls.Add(Me.TConnect)
        Me.TAttendance.Controls.Add(Me.TSheet)
        Me.TAttendance.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TAttendance.Location = New System.Drawing.Point(0, 60)
        Me.TAttendance.Name = "TAttendance"
        Me.TAttendance.SelectedIndex = 0
        Me.TAttendance.Size = New System.Drawing.Size(784, 501)
        Me.TAttendance.TabIndex = 1
        '
        'TConnect
        '
        Me.TConnect.Controls.Add(Me.PanelButtons)
        Me.TConnect.Controls.Add(Me.PanelFilter)
        Me.TConnect.Controls.Add(Me.PanelConnect)
        Me.TConnect.Location = New System.Drawing.Point(4, 22)
        Me.TConnect.Name = "TConnect"
        Me.TConnect.Padding = New System.Windows.Forms.Padding(3)
        Me.TConnect.Size = New System.Drawing.Size(776, 475)
        Me.TConnect.TabIndex = 0
        Me.TConnect.Text = "Connect"
        Me.TConnect.UseVisualStyleBackColor = True
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.PanelFilterButton)
        Me.PanelButtons.Controls.Add(Me.PanelConnectButton)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelButtons.Location = New System.Drawing.Point(3, 338)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(770, 45)
        Me.PanelButtons.TabIndex = 2
        '
        'PanelFilterButton
        '
        Me.PanelFilterButton.Controls.Add(Me.btnFilter)
        Me.PanelFilterButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFilterButton.Location = New System.Drawing.Point(0, 0)
        Me.PanelFilterButton.Name = "PanelFilterButton"
        Me.PanelFilterButton.Size = New System.Drawing.Size(770, 45)
        Me.PanelFilterButton.TabIndex = 1
        Me.PanelFilterButton.Visible = False
        '
        'btnFilter
        '
        Me.btnFilter.Location = New System.Drawing.Point(150, 8)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(130, 30)
        Me.btnFilter.TabIndex = 0
        Me.btnFilter.Text = "Filter"
        '
        'PanelConnectButton
        '
        Me.PanelConnectButton.Controls.Add(Me.btnConnectAndFilter)
        Me.PanelConnectButton.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelConnectButton.Location = New System.Drawing.Point(0, 0)
        Me.PanelConnectButton.Name = "PanelConnectButton"
        Me.PanelConnectButton.Size = New System.Drawing.Size(770, 45)
        Me.PanelConnectButton.TabIndex = 0
        '
        'btnConnectAndFilter
        '
        Me.btnConnectAndFilter.Location = New System.Drawing.Point(150, 8)
        Me.btnConnectAndFilter.Name = "btnConnectAndFilter"
        Me.btnConnectAndFilter.Size = New System.Drawing.Size(130, 30)
        Me.btnConnectAndFilter.TabIndex = 0
        Me.btnConnectAndFilter.Text = "Connect"
        '
        'PanelFilter
        '
        Me.PanelFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelFilter.Controls.Add(Me.ChkAutoIdentification)
        Me.PanelFilter.Controls.Add(Me.txtToDate)
        Me.PanelFilter.Controls.Add(Me.lblToDate)
        Me.PanelFilter.Controls.Add(Me.txtFromDate)
        Me.PanelFilter.Controls.Add(Me.lblFromDate)
        Me.PanelFilter.Controls.Add(Me.lblFilters)
        Me.PanelFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelFilter.Location = New System.Drawing.Point(3, 213)
        Me.PanelFilter.Name = "PanelFilter"
        Me.PanelFilter.Size = New System.Drawing.Size(770, 125)
        Me.PanelFilter.TabIndex = 1
        '
        'ChkAutoIdentification
        '
        Me.ChkAutoIdentification.AutoSize = True
        Me.ChkAutoIdentification.Location = New System.Drawing.Point(150, 94)
        Me.ChkAutoIdentification.Name = "ChkAutoIdentification"
        Me.ChkAutoIdentification.Size = New System.Drawing.Size(120, 17)
        Me.ChkAutoIdentification.TabIndex = 4
        Me.ChkAutoIdentification.Text = "Auto Identification"
        Me.ChkAutoIdentification.UseVisualStyleBackColor = True
        '
        'txtToDate
        '
        Me.txtToDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.txtToDate.Location = New System.Drawing.Point(150, 64)
        Me.txtToDate.Name = "txtToDate"
        Me.txtToDate.Size = New System.Drawing.Size(130, 20)
        Me.txtToDate.TabIndex = 3
        '
        'lblToDate
        '
        Me.lblToDate.AutoSize = True
        Me.lblToDate.Location = New System.Drawing.Point(20, 67)
        Me.lblToDate.Name = "lblToDate"
        Me.lblToDate.Size = New System.Drawing.Size(49, 13)
        Me.lblToDate.TabIndex = 2
        Me.lblToDate.Text = "To Date:"
        '
        'txtFromDate
        '
        Me.txtFromDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.txtFromDate.Location = New System.Drawing.Point(150, 34)
        Me.txtFromDate.Name = "txtFromDate"
        Me.txtFromDate.Size = New System.Drawing.Size(130, 20)
        Me.txtFromDate.TabIndex = 1
        '
        'lblFromDate
        '
        Me.lblFromDate.AutoSize = True
        Me.lblFromDate.Location = New System.Drawing.Point(20, 37)
        Me.lblFromDate.Name = "lblFromDate"
        Me.lblFromDate.Size = New System.Drawing.Size(59, 13)
        Me.lblFromDate.TabIndex = 0
        Me.lblFromDate.Text = "From Date:"
        '
        'lblFilters
        '
        Me.lblFilters.AutoSize = False
        Me.lblFilters.BackColor = System.Drawing.Color.Gainsboro
        Me.lblFilters.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFilters.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFilters.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblFilters.Location = New System.Drawing.Point(0, 0)
        Me.lblFilters.Name = "lblFilters"
        Me.lblFilters.Size = New System.Drawing.Size(768, 25)
        Me.lblFilters.TabIndex = 5
        Me.lblFilters.Text = "Filters"
        '
        'PanelConnect
        '
        Me.PanelConnect.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelConnect.Controls.Add(Me.txtPassword)
        Me.PanelConnect.Controls.Add(Me.lblPassword)
        Me.PanelConnect.Controls.Add(Me.txtLogin)
        Me.PanelConnect.Controls.Add(Me.lblLogin)
        Me.PanelConnect.Controls.Add(Me.ChckSQLAuthentication)
        Me.PanelConnect.Controls.Add(Me.txtDBName)
        Me.PanelConnect.Controls.Add(Me.lblDatabaseName)
        Me.PanelConnect.Controls.Add(Me.txtComputerName)
        Me.PanelConnect.Controls.Add(Me.lblComputerName)
        Me.PanelConnect.Controls.Add(Me.lblConnection)
        Me.PanelConnect.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelConnect.Location = New System.Drawing.Point(3, 3)
        Me.PanelConnect.Name = "PanelConnect"
        Me.PanelConnect.Size = New System.Drawing.Size(770, 210)
        Me.PanelConnect.TabIndex = 0
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(150, 174)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(250, 20)
        Me.txtPassword.TabIndex = 8
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(20, 177)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(56, 13)
        Me.lblPassword.TabIndex = 7
        Me.lblPassword.Text = "Password:"
        '
        'txtLogin
        '
        Me.txtLogin.Location = New System.Drawing.Point(150, 144)
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.Size = New System.Drawing.Size(250, 20)
        Me.txtLogin.TabIndex = 6
        '
        'lblLogin
        '
        Me.lblLogin.AutoSize = True
        Me.lblLogin.Location = New System.Drawing.Point(20, 147)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.Size = New System.Drawing.Size(36, 13)
        Me.lblLogin.TabIndex = 5
        Me.lblLogin.Text = "Login:"
        '
        'ChckSQLAuthentication
        '
        Me.ChckSQLAuthentication.AutoSize = True
        Me.ChckSQLAuthentication.Checked = True
        Me.ChckSQLAuthentication.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChckSQLAuthentication.Location = New System.Drawing.Point(150, 116)
        Me.ChckSQLAuthentication.Name = "ChckSQLAuthentication"
        Me.ChckSQLAuthentication.Size = New System.Drawing.Size(120, 17)
        Me.ChckSQLAuthentication.TabIndex = 4
        Me.ChckSQLAuthentication.Text = "SQL Authentication"
        Me.ChckSQLAuthentication.UseVisualStyleBackColor = True
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(150, 84)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(250, 20)
        Me.txtDBName.TabIndex = 3
        '
        'lblDatabaseName
        '
        Me.lblDatabaseName.AutoSize = True
        Me.lblDatabaseName.Location = New System.Drawing.Point(20, 87)
        Me.lblDatabaseName.Name = "lblDatabaseName"
        Me.lblDatabaseName.Size = New System.Drawing.Size(87, 13)
        Me.lblDatabaseName.TabIndex = 2
        Me.lblDatabaseName.Text = "Database Name:"
        '
        'txtComputerName
        '
        Me.txtComputerName.Location = New System.Drawing.Point(150, 54)
        Me.txtComputerName.Name = "txtComputerName"
        Me.txtComputerName.Size = New System.Drawing.Size(250, 20)
        Me.txtComputerName.TabIndex = 1
        '
        'lblComputerName
        '
        Me.lblComputerName.AutoSize = True
        Me.lblComputerName.Location = New System.Drawing.Point(20, 57)
        Me.lblComputerName.Name = "lblComputerName"
        Me.lblComputerName.Size = New System.Drawing.Size(86, 13)
        Me.lblComputerName.TabIndex = 0
        Me.lblComputerName.Text = "Server Name:"
        '
        'lblConnection
        '
        Me.lblConnection.AutoSize = False
        Me.lblConnection.BackColor = System.Drawing.Color.Gainsboro
        Me.lblConnection.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblConnection.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblConnection.Location = New System.Drawing.Point(0, 0)
        Me.lblConnection.Name = "lblConnection"
        Me.lblConnection.Size = New System.Drawing.Size(768, 25)
        Me.lblConnection.TabIndex = 9
        Me.lblConnection.Text = "Connection"
        '
        'TSheet
        '
        Me.TSheet.Controls.Add(Me.Grd)
        Me.TSheet.Controls.Add(Me.PanelButtonsAttendance)
        Me.TSheet.Location = New System.Drawing.Point(4, 22)
        Me.TSheet.Name = "TSheet"
        Me.TSheet.Padding = New System.Windows.Forms.Padding(3)
        Me.TSheet.Size = New System.Drawing.Size(776, 475)
        Me.TSheet.TabIndex = 1
        Me.TSheet.Text = "Attendance Sheet"
        Me.TSheet.UseVisualStyleBackColor = True
        '
        'Grd
        '
        Me.Grd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grd.Location = New System.Drawing.Point(3, 3)
        Me.Grd.MasterTemplate.AutoGenerateColumns = False
        Me.Grd.Name = "Grd"
        Me.Grd.Size = New System.Drawing.Size(770, 424)
        Me.Grd.TabIndex = 0
        '
        'PanelButtonsAttendance
        '
        Me.PanelButtonsAttendance.Controls.Add(Me.btnClearLog)
        Me.PanelButtonsAttendance.Controls.Add(Me.btnSaveSheet)
        Me.PanelButtonsAttendance.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButtonsAttendance.Location = New System.Drawing.Point(3, 427)
        Me.PanelButtonsAttendance.Name = "PanelButtonsAttendance"
        Me.PanelButtonsAttendance.Size = New System.Drawing.Size(770, 45)
        Me.PanelButtonsAttendance.TabIndex = 1
        '
        'btnClearLog
        '
        Me.btnClearLog.Location = New System.Drawing.Point(150, 8)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(130, 30)
        Me.btnClearLog.TabIndex = 1
        Me.btnClearLog.Text = "Clear Log"
        '
        'btnSaveSheet
        '
        Me.btnSaveSheet.Location = New System.Drawing.Point(10, 8)
        Me.btnSaveSheet.Name = "btnSaveSheet"
        Me.btnSaveSheet.Size = New System.Drawing.Size(130, 30)
        Me.btnSaveSheet.TabIndex = 0
        Me.btnSaveSheet.Text = "Save Sheet"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.TAttendance)
        Me.Controls.Add(Me.bPoxLogo)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Realand ZD2F20 - Attendance Log"
        CType(Me.bPoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAttendance.ResumeLayout(False)
        Me.TConnect.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.PanelFilterButton.ResumeLayout(False)
        Me.PanelConnectButton.ResumeLayout(False)
        Me.PanelFilter.ResumeLayout(False)
        Me.PanelFilter.PerformLayout()
        Me.PanelConnect.ResumeLayout(False)
        Me.PanelConnect.PerformLayout()
        Me.TSheet.ResumeLayout(False)
        Me.PanelButtonsAttendance.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bPoxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents TAttendance As System.Windows.Forms.TabControl
    Friend WithEvents TConnect As System.Windows.Forms.TabPage
    Friend WithEvents PanelFilter As System.Windows.Forms.Panel
    Friend WithEvents PanelConnect As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents TSheet As System.Windows.Forms.TabPage
    Friend WithEvents txtFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblToDate As System.Windows.Forms.Label
    Friend WithEvents lblFromDate As System.Windows.Forms.Label
    Friend WithEvents btnConnectAndFilter As Telerik.WinControls.UI.RadButton
    Friend WithEvents lblFilters As Telerik.WinControls.UI.RadLabel
    Friend WithEvents lblConnection As Telerik.WinControls.UI.RadLabel
    Friend WithEvents btnFilter As Telerik.WinControls.UI.RadButton
    Friend WithEvents PanelButtonsAttendance As System.Windows.Forms.Panel
    Friend WithEvents btnSaveSheet As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnClearLog As Telerik.WinControls.UI.RadButton
    Friend WithEvents Grd As Telerik.WinControls.UI.RadGridView
    Friend WithEvents PanelFilterButton As System.Windows.Forms.Panel
    Friend WithEvents PanelConnectButton As System.Windows.Forms.Panel
    Friend WithEvents lblDatabaseName As System.Windows.Forms.Label
    Friend WithEvents txtDBName As System.Windows.Forms.TextBox
    Friend WithEvents lblComputerName As System.Windows.Forms.Label
    Friend WithEvents txtComputerName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents ChckSQLAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents lblLogin As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents ChkAutoIdentification As System.Windows.Forms.CheckBox
End Class
