Namespace Seldatix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportSetup))
        Me.pnlOkCancelButton = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tcSetup = New System.Windows.Forms.TabControl
        Me.tpType = New System.Windows.Forms.TabPage
        Me.grpType = New System.Windows.Forms.GroupBox
        Me.rbtPieChart = New System.Windows.Forms.RadioButton
        Me.rbtTimelineChart = New System.Windows.Forms.RadioButton
        Me.tpParameters = New System.Windows.Forms.TabPage
        Me.lsbSelectedParams = New System.Windows.Forms.ListBox
        Me.pnlAddRemoveButtons = New System.Windows.Forms.Panel
        Me.btnOpenFormulaEditor = New System.Windows.Forms.Button
        Me.btnRemoveItem = New System.Windows.Forms.Button
        Me.btnAddParam = New System.Windows.Forms.Button
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.pnlParamPicker = New System.Windows.Forms.Panel
        Me.tvComponents = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.lsvFormulaList = New System.Windows.Forms.ListView
        Me.DatespanPicker1 = New Torlelio.Seldatix.DatespanPicker
        Me.tpGeneral = New System.Windows.Forms.TabPage
        Me.txtSubTitle = New System.Windows.Forms.TextBox
        Me.lblPageSubTitle = New System.Windows.Forms.Label
        Me.txtMainTitle = New System.Windows.Forms.TextBox
        Me.lblPageTitle = New System.Windows.Forms.Label
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddToReportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cmAddToReport = New System.Windows.Forms.ToolStripMenuItem
        Me.cmDeleteFormula = New System.Windows.Forms.ToolStripMenuItem
        Me.cmsFormula = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemAddFormula = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemDeleteFormula = New System.Windows.Forms.ToolStripMenuItem
        Me.pnlOkCancelButton.SuspendLayout()
        Me.tcSetup.SuspendLayout()
        Me.tpType.SuspendLayout()
        Me.grpType.SuspendLayout()
        Me.tpParameters.SuspendLayout()
        Me.pnlAddRemoveButtons.SuspendLayout()
        Me.pnlParamPicker.SuspendLayout()
        Me.tpGeneral.SuspendLayout()
        Me.cmsFormula.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlOkCancelButton
        '
        Me.pnlOkCancelButton.Controls.Add(Me.btnOK)
        Me.pnlOkCancelButton.Controls.Add(Me.btnCancel)
        Me.pnlOkCancelButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOkCancelButton.Location = New System.Drawing.Point(0, 494)
        Me.pnlOkCancelButton.Name = "pnlOkCancelButton"
        Me.pnlOkCancelButton.Size = New System.Drawing.Size(744, 32)
        Me.pnlOkCancelButton.TabIndex = 0
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(584, 5)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(664, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "Cancel"
        '
        'tcSetup
        '
        Me.tcSetup.Controls.Add(Me.tpType)
        Me.tcSetup.Controls.Add(Me.tpParameters)
        Me.tcSetup.Controls.Add(Me.tpGeneral)
        Me.tcSetup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcSetup.Location = New System.Drawing.Point(0, 0)
        Me.tcSetup.Name = "tcSetup"
        Me.tcSetup.SelectedIndex = 0
        Me.tcSetup.Size = New System.Drawing.Size(744, 494)
        Me.tcSetup.TabIndex = 1
        '
        'tpType
        '
        Me.tpType.Controls.Add(Me.grpType)
        Me.tpType.Location = New System.Drawing.Point(4, 22)
        Me.tpType.Name = "tpType"
        Me.tpType.Size = New System.Drawing.Size(825, 458)
        Me.tpType.TabIndex = 0
        Me.tpType.Text = "Type"
        Me.tpType.UseVisualStyleBackColor = True
        '
        'grpType
        '
        Me.grpType.Controls.Add(Me.rbtPieChart)
        Me.grpType.Controls.Add(Me.rbtTimelineChart)
        Me.grpType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpType.ForeColor = System.Drawing.Color.Blue
        Me.grpType.Location = New System.Drawing.Point(32, 24)
        Me.grpType.Name = "grpType"
        Me.grpType.Size = New System.Drawing.Size(464, 96)
        Me.grpType.TabIndex = 0
        Me.grpType.TabStop = False
        Me.grpType.Text = "Report Type"
        '
        'rbtPieChart
        '
        Me.rbtPieChart.Enabled = False
        Me.rbtPieChart.Location = New System.Drawing.Point(40, 56)
        Me.rbtPieChart.Name = "rbtPieChart"
        Me.rbtPieChart.Size = New System.Drawing.Size(104, 24)
        Me.rbtPieChart.TabIndex = 1
        Me.rbtPieChart.Text = "Pie Chart"
        '
        'rbtTimelineChart
        '
        Me.rbtTimelineChart.Checked = True
        Me.rbtTimelineChart.Location = New System.Drawing.Point(40, 24)
        Me.rbtTimelineChart.Name = "rbtTimelineChart"
        Me.rbtTimelineChart.Size = New System.Drawing.Size(104, 24)
        Me.rbtTimelineChart.TabIndex = 0
        Me.rbtTimelineChart.TabStop = True
        Me.rbtTimelineChart.Text = "Timeline Chart"
        '
        'tpParameters
        '
        Me.tpParameters.Controls.Add(Me.lsbSelectedParams)
        Me.tpParameters.Controls.Add(Me.pnlAddRemoveButtons)
        Me.tpParameters.Controls.Add(Me.Splitter1)
        Me.tpParameters.Controls.Add(Me.pnlParamPicker)
        Me.tpParameters.Controls.Add(Me.DatespanPicker1)
        Me.tpParameters.Location = New System.Drawing.Point(4, 22)
        Me.tpParameters.Name = "tpParameters"
        Me.tpParameters.Size = New System.Drawing.Size(736, 468)
        Me.tpParameters.TabIndex = 1
        Me.tpParameters.Text = "Parameters"
        Me.tpParameters.UseVisualStyleBackColor = True
        '
        'lsbSelectedParams
        '
        Me.lsbSelectedParams.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsbSelectedParams.Location = New System.Drawing.Point(363, 0)
        Me.lsbSelectedParams.Name = "lsbSelectedParams"
        Me.lsbSelectedParams.Size = New System.Drawing.Size(373, 420)
        Me.lsbSelectedParams.TabIndex = 3
        '
        'pnlAddRemoveButtons
        '
        Me.pnlAddRemoveButtons.BackColor = System.Drawing.Color.Transparent
        Me.pnlAddRemoveButtons.Controls.Add(Me.btnOpenFormulaEditor)
        Me.pnlAddRemoveButtons.Controls.Add(Me.btnRemoveItem)
        Me.pnlAddRemoveButtons.Controls.Add(Me.btnAddParam)
        Me.pnlAddRemoveButtons.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlAddRemoveButtons.Location = New System.Drawing.Point(290, 0)
        Me.pnlAddRemoveButtons.Name = "pnlAddRemoveButtons"
        Me.pnlAddRemoveButtons.Size = New System.Drawing.Size(73, 428)
        Me.pnlAddRemoveButtons.TabIndex = 1
        '
        'btnOpenFormulaEditor
        '
        Me.btnOpenFormulaEditor.Location = New System.Drawing.Point(4, 374)
        Me.btnOpenFormulaEditor.Name = "btnOpenFormulaEditor"
        Me.btnOpenFormulaEditor.Size = New System.Drawing.Size(66, 37)
        Me.btnOpenFormulaEditor.TabIndex = 2
        Me.btnOpenFormulaEditor.Text = "New Formula"
        '
        'btnRemoveItem
        '
        Me.btnRemoveItem.Location = New System.Drawing.Point(3, 91)
        Me.btnRemoveItem.Name = "btnRemoveItem"
        Me.btnRemoveItem.Size = New System.Drawing.Size(66, 23)
        Me.btnRemoveItem.TabIndex = 1
        Me.btnRemoveItem.Text = "< Remove"
        '
        'btnAddParam
        '
        Me.btnAddParam.Location = New System.Drawing.Point(3, 62)
        Me.btnAddParam.Name = "btnAddParam"
        Me.btnAddParam.Size = New System.Drawing.Size(66, 23)
        Me.btnAddParam.TabIndex = 0
        Me.btnAddParam.Text = "Add >"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(287, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 428)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'pnlParamPicker
        '
        Me.pnlParamPicker.Controls.Add(Me.tvComponents)
        Me.pnlParamPicker.Controls.Add(Me.Splitter2)
        Me.pnlParamPicker.Controls.Add(Me.lsvFormulaList)
        Me.pnlParamPicker.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlParamPicker.Location = New System.Drawing.Point(0, 0)
        Me.pnlParamPicker.Name = "pnlParamPicker"
        Me.pnlParamPicker.Size = New System.Drawing.Size(287, 428)
        Me.pnlParamPicker.TabIndex = 5
        '
        'tvComponents
        '
        Me.tvComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvComponents.ImageIndex = 0
        Me.tvComponents.ImageList = Me.ImageList1
        Me.tvComponents.Location = New System.Drawing.Point(0, 0)
        Me.tvComponents.Name = "tvComponents"
        Me.tvComponents.SelectedImageIndex = 0
        Me.tvComponents.Size = New System.Drawing.Size(287, 329)
        Me.tvComponents.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "AquaDrop16x16.ico")
        Me.ImageList1.Images.SetKeyName(1, "AquaDrop16x16.ico")
        Me.ImageList1.Images.SetKeyName(2, "Controller16x16.ico")
        Me.ImageList1.Images.SetKeyName(3, "Controller16x16.ico")
        Me.ImageList1.Images.SetKeyName(4, "Site16x16.ico")
        Me.ImageList1.Images.SetKeyName(5, "Site16x16.ico")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "IO16x16.ico")
        Me.ImageList1.Images.SetKeyName(9, "IO16x16.ico")
        '
        'Splitter2
        '
        Me.Splitter2.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 329)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(287, 3)
        Me.Splitter2.TabIndex = 2
        Me.Splitter2.TabStop = False
        '
        'lsvFormulaList
        '
        Me.lsvFormulaList.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lsvFormulaList.FullRowSelect = True
        Me.lsvFormulaList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lsvFormulaList.Location = New System.Drawing.Point(0, 332)
        Me.lsvFormulaList.Name = "lsvFormulaList"
        Me.lsvFormulaList.Size = New System.Drawing.Size(287, 96)
        Me.lsvFormulaList.TabIndex = 3
        Me.lsvFormulaList.UseCompatibleStateImageBehavior = False
        Me.lsvFormulaList.View = System.Windows.Forms.View.Details
        '
        'DatespanPicker1
        '
        Me.DatespanPicker1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DatespanPicker1.FormulaIDList = Nothing
        Me.DatespanPicker1.Location = New System.Drawing.Point(0, 428)
        Me.DatespanPicker1.Name = "DatespanPicker1"
        Me.DatespanPicker1.Size = New System.Drawing.Size(736, 40)
        Me.DatespanPicker1.TabIndex = 4
        Me.DatespanPicker1.TestIDList = Nothing
        '
        'tpGeneral
        '
        Me.tpGeneral.Controls.Add(Me.txtSubTitle)
        Me.tpGeneral.Controls.Add(Me.lblPageSubTitle)
        Me.tpGeneral.Controls.Add(Me.txtMainTitle)
        Me.tpGeneral.Controls.Add(Me.lblPageTitle)
        Me.tpGeneral.Location = New System.Drawing.Point(4, 22)
        Me.tpGeneral.Name = "tpGeneral"
        Me.tpGeneral.Size = New System.Drawing.Size(825, 458)
        Me.tpGeneral.TabIndex = 2
        Me.tpGeneral.Text = "General"
        Me.tpGeneral.UseVisualStyleBackColor = True
        '
        'txtSubTitle
        '
        Me.txtSubTitle.Location = New System.Drawing.Point(144, 48)
        Me.txtSubTitle.MaxLength = 250
        Me.txtSubTitle.Name = "txtSubTitle"
        Me.txtSubTitle.Size = New System.Drawing.Size(248, 20)
        Me.txtSubTitle.TabIndex = 2
        '
        'lblPageSubTitle
        '
        Me.lblPageSubTitle.ForeColor = System.Drawing.Color.Blue
        Me.lblPageSubTitle.Location = New System.Drawing.Point(32, 48)
        Me.lblPageSubTitle.Name = "lblPageSubTitle"
        Me.lblPageSubTitle.Size = New System.Drawing.Size(88, 23)
        Me.lblPageSubTitle.TabIndex = 2
        Me.lblPageSubTitle.Text = "Page Sub Title"
        Me.lblPageSubTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMainTitle
        '
        Me.txtMainTitle.Location = New System.Drawing.Point(144, 16)
        Me.txtMainTitle.MaxLength = 100
        Me.txtMainTitle.Name = "txtMainTitle"
        Me.txtMainTitle.Size = New System.Drawing.Size(248, 20)
        Me.txtMainTitle.TabIndex = 1
        '
        'lblPageTitle
        '
        Me.lblPageTitle.ForeColor = System.Drawing.Color.Blue
        Me.lblPageTitle.Location = New System.Drawing.Point(32, 16)
        Me.lblPageTitle.Name = "lblPageTitle"
        Me.lblPageTitle.Size = New System.Drawing.Size(64, 23)
        Me.lblPageTitle.TabIndex = 0
        Me.lblPageTitle.Text = "Page Title"
        Me.lblPageTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete from this list"
        '
        'AddToReportToolStripMenuItem
        '
        Me.AddToReportToolStripMenuItem.Name = "AddToReportToolStripMenuItem"
        Me.AddToReportToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.AddToReportToolStripMenuItem.Text = "Add to report"
        '
        'cmAddToReport
        '
        Me.cmAddToReport.Name = "cmAddToReport"
        Me.cmAddToReport.Size = New System.Drawing.Size(179, 22)
        Me.cmAddToReport.Text = "Add to report"
        '
        'cmDeleteFormula
        '
        Me.cmDeleteFormula.Name = "cmDeleteFormula"
        Me.cmDeleteFormula.Size = New System.Drawing.Size(179, 22)
        Me.cmDeleteFormula.Text = "Delete Permanently"
        '
        'cmsFormula
        '
        Me.cmsFormula.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemAddFormula, Me.ToolStripMenuItemDeleteFormula})
        Me.cmsFormula.Name = "cmsFormula"
        Me.cmsFormula.Size = New System.Drawing.Size(231, 48)
        '
        'ToolStripMenuItemAddFormula
        '
        Me.ToolStripMenuItemAddFormula.Name = "ToolStripMenuItemAddFormula"
        Me.ToolStripMenuItemAddFormula.Size = New System.Drawing.Size(230, 22)
        Me.ToolStripMenuItemAddFormula.Text = "Add formula to report"
        '
        'ToolStripMenuItemDeleteFormula
        '
        Me.ToolStripMenuItemDeleteFormula.Name = "ToolStripMenuItemDeleteFormula"
        Me.ToolStripMenuItemDeleteFormula.Size = New System.Drawing.Size(230, 22)
        Me.ToolStripMenuItemDeleteFormula.Text = "Delete formula permanently..."
        '
        'ReportSetup
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(744, 526)
        Me.Controls.Add(Me.tcSetup)
        Me.Controls.Add(Me.pnlOkCancelButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ReportSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Setup"
        Me.pnlOkCancelButton.ResumeLayout(False)
        Me.tcSetup.ResumeLayout(False)
        Me.tpType.ResumeLayout(False)
        Me.grpType.ResumeLayout(False)
        Me.tpParameters.ResumeLayout(False)
        Me.pnlAddRemoveButtons.ResumeLayout(False)
        Me.pnlParamPicker.ResumeLayout(False)
        Me.tpGeneral.ResumeLayout(False)
        Me.tpGeneral.PerformLayout()
        Me.cmsFormula.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlOkCancelButton As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents tcSetup As System.Windows.Forms.TabControl
    Friend WithEvents tpType As System.Windows.Forms.TabPage
    Friend WithEvents tpParameters As System.Windows.Forms.TabPage
    Friend WithEvents grpType As System.Windows.Forms.GroupBox
    Friend WithEvents rbtTimelineChart As System.Windows.Forms.RadioButton
    Friend WithEvents rbtPieChart As System.Windows.Forms.RadioButton
    Friend WithEvents pnlAddRemoveButtons As System.Windows.Forms.Panel
    Friend WithEvents txtMainTitle As System.Windows.Forms.TextBox
    Friend WithEvents txtSubTitle As System.Windows.Forms.TextBox
    Friend WithEvents tvComponents As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lsbSelectedParams As System.Windows.Forms.ListBox
    Friend WithEvents btnAddParam As System.Windows.Forms.Button
    Friend WithEvents btnRemoveItem As System.Windows.Forms.Button
    Friend WithEvents tpGeneral As System.Windows.Forms.TabPage
    Friend WithEvents lblPageSubTitle As System.Windows.Forms.Label
    Friend WithEvents lblPageTitle As System.Windows.Forms.Label
    Friend WithEvents DatespanPicker1 As Torlelio.Seldatix.DatespanPicker
    Friend WithEvents pnlParamPicker As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents btnOpenFormulaEditor As System.Windows.Forms.Button
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToReportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmAddToReport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmDeleteFormula As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsFormula As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemAddFormula As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemDeleteFormula As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lsvFormulaList As System.Windows.Forms.ListView
End Class
End Namespace
