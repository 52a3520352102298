<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClientsItemsReservations
    Inherits MC_Shared.BlankDocBase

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
        Me.components = New System.ComponentModel.Container
        Me.RadPagesControl = New Telerik.WinControls.UI.RadPageView
        Me.TabLockedItems = New Telerik.WinControls.UI.RadPageViewPage
        Me.GRD_LockedItems = New Telerik.WinControls.UI.RadGridView
        Me.PanelTopFilters_LockedItems = New System.Windows.Forms.Panel
        Me.TxtLockedItem_Filter = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.ChkAdvancedSearch_LockedItemsGrid = New Telerik.WinControls.UI.RadCheckBox
        Me.TabClientCommonItems = New Telerik.WinControls.UI.RadPageViewPage
        Me.GrdOrdersHistory = New Telerik.WinControls.UI.RadGridView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ChkAdvancedSearch_OrdersHistory = New Telerik.WinControls.UI.RadCheckBox
        Me.PanelUsualClientItems_LoadDataBTn = New System.Windows.Forms.Panel
        Me.BtnLoadOrdersHistory = New Telerik.WinControls.UI.RadButton
        Me.PanelDateFilters_UsualItems = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtorderHistory_ToDate = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtorderHistory_FromDate = New System.Windows.Forms.DateTimePicker
        Me.PanelUsualClientItems_MainFilterType = New System.Windows.Forms.Panel
        Me.txtClientOrderHistory_DateFilter = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.TabAddNewLockItem = New Telerik.WinControls.UI.RadPageViewPage
        Me.PanelFlow_ItemsStocks = New System.Windows.Forms.FlowLayoutPanel
        Me.PanelTop_AddItem = New System.Windows.Forms.Panel
        Me.BtnAddItem = New Telerik.WinControls.UI.RadButton
        Me.BtnRefereshITemsBalances = New Telerik.WinControls.UI.RadButton
        Me.MnuContext_LockedItems_Functions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MnuDeleteLockedItems = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.MnuEditLockedItemRemarks = New System.Windows.Forms.ToolStripMenuItem
        Me.TopPanel_BaseClass.SuspendLayout()
        CType(Me.btnmenu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadPagesControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RadPagesControl.SuspendLayout()
        Me.TabLockedItems.SuspendLayout()
        CType(Me.GRD_LockedItems, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GRD_LockedItems.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTopFilters_LockedItems.SuspendLayout()
        CType(Me.ChkAdvancedSearch_LockedItemsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabClientCommonItems.SuspendLayout()
        CType(Me.GrdOrdersHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GrdOrdersHistory.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.ChkAdvancedSearch_OrdersHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelUsualClientItems_LoadDataBTn.SuspendLayout()
        CType(Me.BtnLoadOrdersHistory, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelDateFilters_UsualItems.SuspendLayout()
        Me.PanelUsualClientItems_MainFilterType.SuspendLayout()
        Me.TabAddNewLockItem.SuspendLayout()
        Me.PanelTop_AddItem.SuspendLayout()
        CType(Me.BtnAddItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnRefereshITemsBalances, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MnuContext_LockedItems_Functions.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel_BaseClass
        '
        Me.TopPanel_BaseClass.Size = New System.Drawing.Size(1066, 47)
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(711, 47)
        '
        'btnmenu
        '
        Me.btnmenu.Location = New System.Drawing.Point(1034, 0)
        '
        'RadPagesControl
        '
        Me.RadPagesControl.Controls.Add(Me.TabLockedItems)
        Me.RadPagesControl.Controls.Add(Me.TabClientCommonItems)
        Me.RadPagesControl.Controls.Add(Me.TabAddNewLockItem)
        Me.RadPagesControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadPagesControl.Location = New System.Drawing.Point(0, 47)
        Me.RadPagesControl.Name = "RadPagesControl"
        Me.RadPagesControl.SelectedPage = Me.TabLockedItems
        Me.RadPagesControl.Size = New System.Drawing.Size(1066, 391)
        Me.RadPagesControl.TabIndex = 5
        Me.RadPagesControl.Text = "RadPageView1"
        CType(Me.RadPagesControl.GetChildAt(0), Telerik.WinControls.UI.RadPageViewStripElement).StripButtons = CType(-1, Telerik.WinControls.UI.StripViewButtons)
        '
        'TabLockedItems
        '
        Me.TabLockedItems.Controls.Add(Me.GRD_LockedItems)
        Me.TabLockedItems.Controls.Add(Me.PanelTopFilters_LockedItems)
        Me.TabLockedItems.Location = New System.Drawing.Point(10, 37)
        Me.TabLockedItems.Name = "TabLockedItems"
        Me.TabLockedItems.Size = New System.Drawing.Size(1045, 343)
        Me.TabLockedItems.Text = "بضائع محجوزة"
        '
        'GRD_LockedItems
        '
        Me.GRD_LockedItems.BackColor = System.Drawing.Color.SteelBlue
        Me.GRD_LockedItems.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.GRD_LockedItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRD_LockedItems.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GRD_LockedItems.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GRD_LockedItems.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.GRD_LockedItems.Location = New System.Drawing.Point(0, 30)
        '
        ' 
        ' 
        Me.GRD_LockedItems.MasterTemplate.AllowAddNewRow = False
        Me.GRD_LockedItems.MasterTemplate.AllowDeleteRow = False
        Me.GRD_LockedItems.MasterTemplate.AutoGenerateColumns = False
        Me.GRD_LockedItems.MasterTemplate.EnableAlternatingRowColor = True
        Me.GRD_LockedItems.Name = "GRD_LockedItems"
        Me.GRD_LockedItems.Size = New System.Drawing.Size(1045, 313)
        Me.GRD_LockedItems.TabIndex = 59
        Me.GRD_LockedItems.Text = "RadGridView1"
        '
        'PanelTopFilters_LockedItems
        '
        Me.PanelTopFilters_LockedItems.Controls.Add(Me.TxtLockedItem_Filter)
        Me.PanelTopFilters_LockedItems.Controls.Add(Me.ChkAdvancedSearch_LockedItemsGrid)
        Me.PanelTopFilters_LockedItems.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTopFilters_LockedItems.Location = New System.Drawing.Point(0, 0)
        Me.PanelTopFilters_LockedItems.Name = "PanelTopFilters_LockedItems"
        Me.PanelTopFilters_LockedItems.Size = New System.Drawing.Size(1045, 30)
        Me.PanelTopFilters_LockedItems.TabIndex = 0
        '
        'TxtLockedItem_Filter
        '
        Me.TxtLockedItem_Filter.AllowSelectNone = False
        Me.TxtLockedItem_Filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtLockedItem_Filter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TxtLockedItem_Filter.FreeEdit = False
        Me.TxtLockedItem_Filter.IsListLoaded = False
        Me.TxtLockedItem_Filter.Location = New System.Drawing.Point(729, 5)
        Me.TxtLockedItem_Filter.Name = "TxtLockedItem_Filter"
        Me.TxtLockedItem_Filter.Size = New System.Drawing.Size(311, 21)
        Me.TxtLockedItem_Filter.TabIndex = 15
        '
        'ChkAdvancedSearch_LockedItemsGrid
        '
        Me.ChkAdvancedSearch_LockedItemsGrid.AutoSize = False
        Me.ChkAdvancedSearch_LockedItemsGrid.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkAdvancedSearch_LockedItemsGrid.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAdvancedSearch_LockedItemsGrid.ForeColor = System.Drawing.Color.Black
        Me.ChkAdvancedSearch_LockedItemsGrid.Location = New System.Drawing.Point(0, 0)
        Me.ChkAdvancedSearch_LockedItemsGrid.Name = "ChkAdvancedSearch_LockedItemsGrid"
        Me.ChkAdvancedSearch_LockedItemsGrid.Size = New System.Drawing.Size(159, 30)
        Me.ChkAdvancedSearch_LockedItemsGrid.TabIndex = 14
        Me.ChkAdvancedSearch_LockedItemsGrid.Text = "أدوات البحث المتقدمة"
        Me.ChkAdvancedSearch_LockedItemsGrid.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabClientCommonItems
        '
        Me.TabClientCommonItems.Controls.Add(Me.GrdOrdersHistory)
        Me.TabClientCommonItems.Controls.Add(Me.Panel1)
        Me.TabClientCommonItems.Location = New System.Drawing.Point(10, 37)
        Me.TabClientCommonItems.Name = "TabClientCommonItems"
        Me.TabClientCommonItems.Size = New System.Drawing.Size(1045, 343)
        Me.TabClientCommonItems.Text = "الطلبات المعتادة"
        '
        'GrdOrdersHistory
        '
        Me.GrdOrdersHistory.BackColor = System.Drawing.Color.SteelBlue
        Me.GrdOrdersHistory.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.GrdOrdersHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdOrdersHistory.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GrdOrdersHistory.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GrdOrdersHistory.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.GrdOrdersHistory.Location = New System.Drawing.Point(0, 30)
        '
        ' 
        ' 
        Me.GrdOrdersHistory.MasterTemplate.AllowAddNewRow = False
        Me.GrdOrdersHistory.MasterTemplate.AllowDeleteRow = False
        Me.GrdOrdersHistory.MasterTemplate.AutoGenerateColumns = False
        Me.GrdOrdersHistory.MasterTemplate.EnableAlternatingRowColor = True
        Me.GrdOrdersHistory.Name = "GrdOrdersHistory"
        Me.GrdOrdersHistory.Size = New System.Drawing.Size(1045, 313)
        Me.GrdOrdersHistory.TabIndex = 60
        Me.GrdOrdersHistory.Text = "RadGridView1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ChkAdvancedSearch_OrdersHistory)
        Me.Panel1.Controls.Add(Me.PanelUsualClientItems_LoadDataBTn)
        Me.Panel1.Controls.Add(Me.PanelDateFilters_UsualItems)
        Me.Panel1.Controls.Add(Me.PanelUsualClientItems_MainFilterType)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1045, 30)
        Me.Panel1.TabIndex = 1
        '
        'ChkAdvancedSearch_OrdersHistory
        '
        Me.ChkAdvancedSearch_OrdersHistory.AutoSize = False
        Me.ChkAdvancedSearch_OrdersHistory.Dock = System.Windows.Forms.DockStyle.Left
        Me.ChkAdvancedSearch_OrdersHistory.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkAdvancedSearch_OrdersHistory.ForeColor = System.Drawing.Color.Black
        Me.ChkAdvancedSearch_OrdersHistory.Location = New System.Drawing.Point(0, 0)
        Me.ChkAdvancedSearch_OrdersHistory.Name = "ChkAdvancedSearch_OrdersHistory"
        Me.ChkAdvancedSearch_OrdersHistory.Size = New System.Drawing.Size(155, 30)
        Me.ChkAdvancedSearch_OrdersHistory.TabIndex = 18
        Me.ChkAdvancedSearch_OrdersHistory.Text = "أدوات البحث المتقدمة"
        Me.ChkAdvancedSearch_OrdersHistory.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelUsualClientItems_LoadDataBTn
        '
        Me.PanelUsualClientItems_LoadDataBTn.Controls.Add(Me.BtnLoadOrdersHistory)
        Me.PanelUsualClientItems_LoadDataBTn.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelUsualClientItems_LoadDataBTn.Location = New System.Drawing.Point(161, 0)
        Me.PanelUsualClientItems_LoadDataBTn.Name = "PanelUsualClientItems_LoadDataBTn"
        Me.PanelUsualClientItems_LoadDataBTn.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelUsualClientItems_LoadDataBTn.Size = New System.Drawing.Size(146, 30)
        Me.PanelUsualClientItems_LoadDataBTn.TabIndex = 2
        '
        'BtnLoadOrdersHistory
        '
        Me.BtnLoadOrdersHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnLoadOrdersHistory.Location = New System.Drawing.Point(3, 3)
        Me.BtnLoadOrdersHistory.Name = "BtnLoadOrdersHistory"
        Me.BtnLoadOrdersHistory.Size = New System.Drawing.Size(140, 24)
        Me.BtnLoadOrdersHistory.TabIndex = 19
        Me.BtnLoadOrdersHistory.Text = "عرض البيانات"
        '
        'PanelDateFilters_UsualItems
        '
        Me.PanelDateFilters_UsualItems.Controls.Add(Me.Label2)
        Me.PanelDateFilters_UsualItems.Controls.Add(Me.txtorderHistory_ToDate)
        Me.PanelDateFilters_UsualItems.Controls.Add(Me.Label1)
        Me.PanelDateFilters_UsualItems.Controls.Add(Me.txtorderHistory_FromDate)
        Me.PanelDateFilters_UsualItems.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelDateFilters_UsualItems.Location = New System.Drawing.Point(307, 0)
        Me.PanelDateFilters_UsualItems.Name = "PanelDateFilters_UsualItems"
        Me.PanelDateFilters_UsualItems.Size = New System.Drawing.Size(440, 30)
        Me.PanelDateFilters_UsualItems.TabIndex = 16
        Me.PanelDateFilters_UsualItems.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Location = New System.Drawing.Point(178, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 25)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "إلى"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtorderHistory_ToDate
        '
        Me.txtorderHistory_ToDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtorderHistory_ToDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtorderHistory_ToDate.Location = New System.Drawing.Point(8, 6)
        Me.txtorderHistory_ToDate.Name = "txtorderHistory_ToDate"
        Me.txtorderHistory_ToDate.Size = New System.Drawing.Size(170, 21)
        Me.txtorderHistory_ToDate.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(397, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "من"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtorderHistory_FromDate
        '
        Me.txtorderHistory_FromDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtorderHistory_FromDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtorderHistory_FromDate.Location = New System.Drawing.Point(227, 5)
        Me.txtorderHistory_FromDate.Name = "txtorderHistory_FromDate"
        Me.txtorderHistory_FromDate.Size = New System.Drawing.Size(170, 21)
        Me.txtorderHistory_FromDate.TabIndex = 1
        '
        'PanelUsualClientItems_MainFilterType
        '
        Me.PanelUsualClientItems_MainFilterType.Controls.Add(Me.txtClientOrderHistory_DateFilter)
        Me.PanelUsualClientItems_MainFilterType.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelUsualClientItems_MainFilterType.Location = New System.Drawing.Point(747, 0)
        Me.PanelUsualClientItems_MainFilterType.Name = "PanelUsualClientItems_MainFilterType"
        Me.PanelUsualClientItems_MainFilterType.Size = New System.Drawing.Size(298, 30)
        Me.PanelUsualClientItems_MainFilterType.TabIndex = 17
        '
        'txtClientOrderHistory_DateFilter
        '
        Me.txtClientOrderHistory_DateFilter.AllowSelectNone = False
        Me.txtClientOrderHistory_DateFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtClientOrderHistory_DateFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtClientOrderHistory_DateFilter.FreeEdit = False
        Me.txtClientOrderHistory_DateFilter.IsListLoaded = False
        Me.txtClientOrderHistory_DateFilter.Location = New System.Drawing.Point(8, 5)
        Me.txtClientOrderHistory_DateFilter.Name = "txtClientOrderHistory_DateFilter"
        Me.txtClientOrderHistory_DateFilter.Size = New System.Drawing.Size(286, 21)
        Me.txtClientOrderHistory_DateFilter.TabIndex = 15
        '
        'TabAddNewLockItem
        '
        Me.TabAddNewLockItem.Controls.Add(Me.PanelFlow_ItemsStocks)
        Me.TabAddNewLockItem.Controls.Add(Me.PanelTop_AddItem)
        Me.TabAddNewLockItem.Location = New System.Drawing.Point(10, 37)
        Me.TabAddNewLockItem.Name = "TabAddNewLockItem"
        Me.TabAddNewLockItem.Size = New System.Drawing.Size(1045, 343)
        Me.TabAddNewLockItem.Text = "حجز بضائع جديدة"
        '
        'PanelFlow_ItemsStocks
        '
        Me.PanelFlow_ItemsStocks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFlow_ItemsStocks.Location = New System.Drawing.Point(0, 43)
        Me.PanelFlow_ItemsStocks.Name = "PanelFlow_ItemsStocks"
        Me.PanelFlow_ItemsStocks.Size = New System.Drawing.Size(1045, 300)
        Me.PanelFlow_ItemsStocks.TabIndex = 1
        '
        'PanelTop_AddItem
        '
        Me.PanelTop_AddItem.Controls.Add(Me.BtnAddItem)
        Me.PanelTop_AddItem.Controls.Add(Me.BtnRefereshITemsBalances)
        Me.PanelTop_AddItem.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop_AddItem.Location = New System.Drawing.Point(0, 0)
        Me.PanelTop_AddItem.Name = "PanelTop_AddItem"
        Me.PanelTop_AddItem.Size = New System.Drawing.Size(1045, 43)
        Me.PanelTop_AddItem.TabIndex = 0
        '
        'BtnAddItem
        '
        Me.BtnAddItem.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BtnAddItem.Location = New System.Drawing.Point(103, 0)
        Me.BtnAddItem.Name = "BtnAddItem"
        Me.BtnAddItem.Size = New System.Drawing.Size(942, 43)
        Me.BtnAddItem.TabIndex = 20
        Me.BtnAddItem.Text = "إختيار الصنف"
        '
        'BtnRefereshITemsBalances
        '
        Me.BtnRefereshITemsBalances.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.BtnRefereshITemsBalances.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnRefereshITemsBalances.Location = New System.Drawing.Point(0, 0)
        Me.BtnRefereshITemsBalances.Name = "BtnRefereshITemsBalances"
        Me.BtnRefereshITemsBalances.Size = New System.Drawing.Size(103, 43)
        Me.BtnRefereshITemsBalances.TabIndex = 21
        Me.BtnRefereshITemsBalances.Text = "تحديث الأرصدة"
        '
        'MnuContext_LockedItems_Functions
        '
        Me.MnuContext_LockedItems_Functions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDeleteLockedItems, Me.ToolStripMenuItem1, Me.MnuEditLockedItemRemarks})
        Me.MnuContext_LockedItems_Functions.Name = "ContextMenuStrip1"
        Me.MnuContext_LockedItems_Functions.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.MnuContext_LockedItems_Functions.Size = New System.Drawing.Size(212, 54)
        '
        'MnuDeleteLockedItems
        '
        Me.MnuDeleteLockedItems.Name = "MnuDeleteLockedItems"
        Me.MnuDeleteLockedItems.Size = New System.Drawing.Size(211, 22)
        Me.MnuDeleteLockedItems.Text = "حذف الأصناف من الحجز"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(208, 6)
        '
        'MnuEditLockedItemRemarks
        '
        Me.MnuEditLockedItemRemarks.Name = "MnuEditLockedItemRemarks"
        Me.MnuEditLockedItemRemarks.Size = New System.Drawing.Size(211, 22)
        Me.MnuEditLockedItemRemarks.Text = "تعديل الملاحظات على الحجز"
        '
        'FrmClientsItemsReservations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1066, 438)
        Me.Controls.Add(Me.RadPagesControl)
        Me.Name = "FrmClientsItemsReservations"
        Me.Text = "    نظام حجز البضائع"
        Me.Controls.SetChildIndex(Me.TopPanel_BaseClass, 0)
        Me.Controls.SetChildIndex(Me.RadPagesControl, 0)
        Me.TopPanel_BaseClass.ResumeLayout(False)
        Me.TopPanel_BaseClass.PerformLayout()
        CType(Me.btnmenu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadPagesControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RadPagesControl.ResumeLayout(False)
        Me.TabLockedItems.ResumeLayout(False)
        CType(Me.GRD_LockedItems.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GRD_LockedItems, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTopFilters_LockedItems.ResumeLayout(False)
        CType(Me.ChkAdvancedSearch_LockedItemsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabClientCommonItems.ResumeLayout(False)
        CType(Me.GrdOrdersHistory.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GrdOrdersHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        CType(Me.ChkAdvancedSearch_OrdersHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelUsualClientItems_LoadDataBTn.ResumeLayout(False)
        CType(Me.BtnLoadOrdersHistory, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelDateFilters_UsualItems.ResumeLayout(False)
        Me.PanelUsualClientItems_MainFilterType.ResumeLayout(False)
        Me.TabAddNewLockItem.ResumeLayout(False)
        Me.PanelTop_AddItem.ResumeLayout(False)
        CType(Me.BtnAddItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnRefereshITemsBalances, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MnuContext_LockedItems_Functions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RadPagesControl As Telerik.WinControls.UI.RadPageView
    Friend WithEvents TabLockedItems As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents TabClientCommonItems As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents TabAddNewLockItem As Telerik.WinControls.UI.RadPageViewPage
    Friend WithEvents PanelTopFilters_LockedItems As System.Windows.Forms.Panel
    Private WithEvents GRD_LockedItems As Telerik.WinControls.UI.RadGridView
    Friend WithEvents ChkAdvancedSearch_LockedItemsGrid As Telerik.WinControls.UI.RadCheckBox
    Friend WithEvents TxtLockedItem_Filter As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtClientOrderHistory_DateFilter As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents PanelDateFilters_UsualItems As System.Windows.Forms.Panel
    Friend WithEvents PanelUsualClientItems_MainFilterType As System.Windows.Forms.Panel
    Friend WithEvents txtorderHistory_FromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtorderHistory_ToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents PanelUsualClientItems_LoadDataBTn As System.Windows.Forms.Panel
    Friend WithEvents BtnLoadOrdersHistory As Telerik.WinControls.UI.RadButton
    Friend WithEvents PanelTop_AddItem As System.Windows.Forms.Panel
    Friend WithEvents BtnAddItem As Telerik.WinControls.UI.RadButton
    Friend WithEvents PanelFlow_ItemsStocks As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents BtnRefereshITemsBalances As Telerik.WinControls.UI.RadButton
    Friend WithEvents MnuContext_LockedItems_Functions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MnuDeleteLockedItems As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuEditLockedItemRemarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChkAdvancedSearch_OrdersHistory As Telerik.WinControls.UI.RadCheckBox
    Private WithEvents GrdOrdersHistory As Telerik.WinControls.UI.RadGridView
End Class
