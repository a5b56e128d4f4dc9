Partial Class frmFormulaSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnVerify As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblHorizontalRow As System.Windows.Forms.Label
    Friend WithEvents grpFormulaExpression As System.Windows.Forms.GroupBox
    Friend WithEvents btnExponent As System.Windows.Forms.Button
    Friend WithEvents btnClosingParenth As System.Windows.Forms.Button
    Friend WithEvents btnOpenParenth As System.Windows.Forms.Button
    Friend WithEvents btnDivide As System.Windows.Forms.Button
    Friend WithEvents btnSubtract As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnMultiply As System.Windows.Forms.Button
    Friend WithEvents rtbFormulaExpression As System.Windows.Forms.RichTextBox
    Friend WithEvents grpSelectedParameters As System.Windows.Forms.GroupBox
    Friend WithEvents lsvSelectedTests As System.Windows.Forms.ListView
    Friend WithEvents pnlAddRemoveButtons As System.Windows.Forms.Panel
    Friend WithEvents btnRemoveTest As System.Windows.Forms.Button
    Friend WithEvents btnAddTest As System.Windows.Forms.Button
    Friend WithEvents grpTreeView As System.Windows.Forms.GroupBox
    Friend WithEvents tvExplorer As System.Windows.Forms.TreeView
    Friend WithEvents ctmSelectedParameters As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuAddToExpression As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRemoveFromList As System.Windows.Forms.MenuItem
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnClearFormula As System.Windows.Forms.Button
    Friend WithEvents txtUOM As System.Windows.Forms.TextBox
    Friend WithEvents lblUOM As System.Windows.Forms.Label
    Friend WithEvents grpProperties As System.Windows.Forms.GroupBox
    Friend WithEvents txtFormulaNotes As System.Windows.Forms.TextBox
    Friend WithEvents lblFormulaNotes As System.Windows.Forms.Label
    Friend WithEvents txtFormulaName As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblFormulaName As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblHorizontalRow = New System.Windows.Forms.Label
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnVerify = New System.Windows.Forms.Button
        Me.grpFormulaExpression = New System.Windows.Forms.GroupBox
        Me.btnClearFormula = New System.Windows.Forms.Button
        Me.btnExponent = New System.Windows.Forms.Button
        Me.btnClosingParenth = New System.Windows.Forms.Button
        Me.btnOpenParenth = New System.Windows.Forms.Button
        Me.btnDivide = New System.Windows.Forms.Button
        Me.btnSubtract = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnMultiply = New System.Windows.Forms.Button
        Me.rtbFormulaExpression = New System.Windows.Forms.RichTextBox
        Me.grpSelectedParameters = New System.Windows.Forms.GroupBox
        Me.lsvSelectedTests = New System.Windows.Forms.ListView
        Me.ctmSelectedParameters = New System.Windows.Forms.ContextMenu
        Me.mnuAddToExpression = New System.Windows.Forms.MenuItem
        Me.mnuRemoveFromList = New System.Windows.Forms.MenuItem
        Me.pnlAddRemoveButtons = New System.Windows.Forms.Panel
        Me.btnRemoveTest = New System.Windows.Forms.Button
        Me.btnAddTest = New System.Windows.Forms.Button
        Me.grpTreeView = New System.Windows.Forms.GroupBox
        Me.tvExplorer = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.txtUOM = New System.Windows.Forms.TextBox
        Me.lblUOM = New System.Windows.Forms.Label
        Me.grpProperties = New System.Windows.Forms.GroupBox
        Me.txtFormulaNotes = New System.Windows.Forms.TextBox
        Me.lblFormulaNotes = New System.Windows.Forms.Label
        Me.txtFormulaName = New System.Windows.Forms.TextBox
        Me.lblFormulaName = New System.Windows.Forms.Label
        Me.pnlButtons.SuspendLayout()
        Me.grpFormulaExpression.SuspendLayout()
        Me.grpSelectedParameters.SuspendLayout()
        Me.pnlAddRemoveButtons.SuspendLayout()
        Me.grpTreeView.SuspendLayout()
        Me.grpProperties.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnClose)
        Me.pnlButtons.Controls.Add(Me.lblHorizontalRow)
        Me.pnlButtons.Controls.Add(Me.btnSave)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 494)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(744, 32)
        Me.pnlButtons.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(503, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 7
        Me.btnClose.Text = "Close"
        '
        'lblHorizontalRow
        '
        Me.lblHorizontalRow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHorizontalRow.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHorizontalRow.Location = New System.Drawing.Point(0, 0)
        Me.lblHorizontalRow.Name = "lblHorizontalRow"
        Me.lblHorizontalRow.Size = New System.Drawing.Size(744, 2)
        Me.lblHorizontalRow.TabIndex = 3
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Enabled = False
        Me.btnSave.Location = New System.Drawing.Point(584, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "Save"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(664, 5)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'btnVerify
        '
        Me.btnVerify.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnVerify.Location = New System.Drawing.Point(344, 56)
        Me.btnVerify.Name = "btnVerify"
        Me.btnVerify.Size = New System.Drawing.Size(48, 23)
        Me.btnVerify.TabIndex = 1
        Me.btnVerify.Text = "Verify"
        '
        'grpFormulaExpression
        '
        Me.grpFormulaExpression.Controls.Add(Me.btnClearFormula)
        Me.grpFormulaExpression.Controls.Add(Me.btnExponent)
        Me.grpFormulaExpression.Controls.Add(Me.btnClosingParenth)
        Me.grpFormulaExpression.Controls.Add(Me.btnOpenParenth)
        Me.grpFormulaExpression.Controls.Add(Me.btnDivide)
        Me.grpFormulaExpression.Controls.Add(Me.btnSubtract)
        Me.grpFormulaExpression.Controls.Add(Me.btnAdd)
        Me.grpFormulaExpression.Controls.Add(Me.btnMultiply)
        Me.grpFormulaExpression.Controls.Add(Me.rtbFormulaExpression)
        Me.grpFormulaExpression.Controls.Add(Me.btnVerify)
        Me.grpFormulaExpression.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpFormulaExpression.Location = New System.Drawing.Point(288, 294)
        Me.grpFormulaExpression.Name = "grpFormulaExpression"
        Me.grpFormulaExpression.Size = New System.Drawing.Size(456, 89)
        Me.grpFormulaExpression.TabIndex = 7
        Me.grpFormulaExpression.TabStop = False
        Me.grpFormulaExpression.Text = "Formula Expression"
        '
        'btnClearFormula
        '
        Me.btnClearFormula.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearFormula.Location = New System.Drawing.Point(400, 56)
        Me.btnClearFormula.Name = "btnClearFormula"
        Me.btnClearFormula.Size = New System.Drawing.Size(48, 23)
        Me.btnClearFormula.TabIndex = 2
        Me.btnClearFormula.TabStop = False
        Me.btnClearFormula.Text = "Clear"
        '
        'btnExponent
        '
        Me.btnExponent.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExponent.Location = New System.Drawing.Point(72, 56)
        Me.btnExponent.Name = "btnExponent"
        Me.btnExponent.Size = New System.Drawing.Size(16, 24)
        Me.btnExponent.TabIndex = 9
        Me.btnExponent.TabStop = False
        Me.btnExponent.Text = "^"
        '
        'btnClosingParenth
        '
        Me.btnClosingParenth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClosingParenth.Location = New System.Drawing.Point(112, 56)
        Me.btnClosingParenth.Name = "btnClosingParenth"
        Me.btnClosingParenth.Size = New System.Drawing.Size(16, 24)
        Me.btnClosingParenth.TabIndex = 8
        Me.btnClosingParenth.TabStop = False
        Me.btnClosingParenth.Text = ")"
        '
        'btnOpenParenth
        '
        Me.btnOpenParenth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenParenth.Location = New System.Drawing.Point(96, 56)
        Me.btnOpenParenth.Name = "btnOpenParenth"
        Me.btnOpenParenth.Size = New System.Drawing.Size(16, 24)
        Me.btnOpenParenth.TabIndex = 7
        Me.btnOpenParenth.TabStop = False
        Me.btnOpenParenth.Text = "("
        '
        'btnDivide
        '
        Me.btnDivide.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDivide.Location = New System.Drawing.Point(56, 56)
        Me.btnDivide.Name = "btnDivide"
        Me.btnDivide.Size = New System.Drawing.Size(16, 24)
        Me.btnDivide.TabIndex = 6
        Me.btnDivide.TabStop = False
        Me.btnDivide.Text = "/"
        '
        'btnSubtract
        '
        Me.btnSubtract.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSubtract.Location = New System.Drawing.Point(24, 56)
        Me.btnSubtract.Name = "btnSubtract"
        Me.btnSubtract.Size = New System.Drawing.Size(16, 24)
        Me.btnSubtract.TabIndex = 5
        Me.btnSubtract.TabStop = False
        Me.btnSubtract.Text = "-"
        '
        'btnAdd
        '
        Me.btnAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdd.Location = New System.Drawing.Point(8, 56)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(16, 24)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.TabStop = False
        Me.btnAdd.Text = "+"
        '
        'btnMultiply
        '
        Me.btnMultiply.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnMultiply.Location = New System.Drawing.Point(40, 56)
        Me.btnMultiply.Name = "btnMultiply"
        Me.btnMultiply.Size = New System.Drawing.Size(16, 24)
        Me.btnMultiply.TabIndex = 3
        Me.btnMultiply.TabStop = False
        Me.btnMultiply.Text = "*"
        '
        'rtbFormulaExpression
        '
        Me.rtbFormulaExpression.AllowDrop = True
        Me.rtbFormulaExpression.DetectUrls = False
        Me.rtbFormulaExpression.Dock = System.Windows.Forms.DockStyle.Top
        Me.rtbFormulaExpression.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbFormulaExpression.Location = New System.Drawing.Point(3, 16)
        Me.rtbFormulaExpression.MaxLength = 1000
        Me.rtbFormulaExpression.Multiline = False
        Me.rtbFormulaExpression.Name = "rtbFormulaExpression"
        Me.rtbFormulaExpression.Size = New System.Drawing.Size(450, 32)
        Me.rtbFormulaExpression.TabIndex = 0
        Me.rtbFormulaExpression.Text = ""
        '
        'grpSelectedParameters
        '
        Me.grpSelectedParameters.Controls.Add(Me.lsvSelectedTests)
        Me.grpSelectedParameters.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpSelectedParameters.Location = New System.Drawing.Point(288, 0)
        Me.grpSelectedParameters.Name = "grpSelectedParameters"
        Me.grpSelectedParameters.Size = New System.Drawing.Size(456, 294)
        Me.grpSelectedParameters.TabIndex = 13
        Me.grpSelectedParameters.TabStop = False
        Me.grpSelectedParameters.Text = "Selected I/O"
        '
        'lsvSelectedTests
        '
        Me.lsvSelectedTests.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvSelectedTests.Location = New System.Drawing.Point(3, 16)
        Me.lsvSelectedTests.MultiSelect = False
        Me.lsvSelectedTests.Name = "lsvSelectedTests"
        Me.lsvSelectedTests.Size = New System.Drawing.Size(450, 275)
        Me.lsvSelectedTests.TabIndex = 0
        Me.lsvSelectedTests.TabStop = False
        Me.lsvSelectedTests.UseCompatibleStateImageBehavior = False
        Me.lsvSelectedTests.View = System.Windows.Forms.View.Details
        '
        'ctmSelectedParameters
        '
        Me.ctmSelectedParameters.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddToExpression, Me.mnuRemoveFromList})
        '
        'mnuAddToExpression
        '
        Me.mnuAddToExpression.Index = 0
        Me.mnuAddToExpression.Text = "Add to Formula Expression"
        '
        'mnuRemoveFromList
        '
        Me.mnuRemoveFromList.Index = 1
        Me.mnuRemoveFromList.Text = "Remove from Selected Parameters"
        '
        'pnlAddRemoveButtons
        '
        Me.pnlAddRemoveButtons.Controls.Add(Me.btnRemoveTest)
        Me.pnlAddRemoveButtons.Controls.Add(Me.btnAddTest)
        Me.pnlAddRemoveButtons.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlAddRemoveButtons.Location = New System.Drawing.Point(203, 0)
        Me.pnlAddRemoveButtons.Name = "pnlAddRemoveButtons"
        Me.pnlAddRemoveButtons.Size = New System.Drawing.Size(85, 494)
        Me.pnlAddRemoveButtons.TabIndex = 14
        '
        'btnRemoveTest
        '
        Me.btnRemoveTest.Location = New System.Drawing.Point(5, 112)
        Me.btnRemoveTest.Name = "btnRemoveTest"
        Me.btnRemoveTest.Size = New System.Drawing.Size(75, 23)
        Me.btnRemoveTest.TabIndex = 1
        Me.btnRemoveTest.TabStop = False
        Me.btnRemoveTest.Text = "< Remove"
        '
        'btnAddTest
        '
        Me.btnAddTest.Location = New System.Drawing.Point(5, 80)
        Me.btnAddTest.Name = "btnAddTest"
        Me.btnAddTest.Size = New System.Drawing.Size(75, 23)
        Me.btnAddTest.TabIndex = 0
        Me.btnAddTest.TabStop = False
        Me.btnAddTest.Text = "Add >"
        '
        'grpTreeView
        '
        Me.grpTreeView.Controls.Add(Me.tvExplorer)
        Me.grpTreeView.Dock = System.Windows.Forms.DockStyle.Left
        Me.grpTreeView.Location = New System.Drawing.Point(0, 0)
        Me.grpTreeView.Name = "grpTreeView"
        Me.grpTreeView.Size = New System.Drawing.Size(200, 494)
        Me.grpTreeView.TabIndex = 12
        Me.grpTreeView.TabStop = False
        Me.grpTreeView.Text = "I/O List"
        '
        'tvExplorer
        '
        Me.tvExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvExplorer.Location = New System.Drawing.Point(3, 16)
        Me.tvExplorer.Name = "tvExplorer"
        Me.tvExplorer.Size = New System.Drawing.Size(194, 475)
        Me.tvExplorer.TabIndex = 0
        Me.tvExplorer.TabStop = False
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(200, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 494)
        Me.Splitter1.TabIndex = 15
        Me.Splitter1.TabStop = False
        '
        'txtUOM
        '
        Me.txtUOM.Location = New System.Drawing.Point(110, 79)
        Me.txtUOM.Name = "txtUOM"
        Me.txtUOM.Size = New System.Drawing.Size(48, 20)
        Me.txtUOM.TabIndex = 4
        '
        'lblUOM
        '
        Me.lblUOM.ForeColor = System.Drawing.Color.Blue
        Me.lblUOM.Location = New System.Drawing.Point(5, 80)
        Me.lblUOM.Name = "lblUOM"
        Me.lblUOM.Size = New System.Drawing.Size(88, 16)
        Me.lblUOM.TabIndex = 0
        Me.lblUOM.Text = "Unit of measure"
        '
        'grpProperties
        '
        Me.grpProperties.Controls.Add(Me.txtFormulaNotes)
        Me.grpProperties.Controls.Add(Me.lblFormulaNotes)
        Me.grpProperties.Controls.Add(Me.txtFormulaName)
        Me.grpProperties.Controls.Add(Me.lblFormulaName)
        Me.grpProperties.Controls.Add(Me.lblUOM)
        Me.grpProperties.Controls.Add(Me.txtUOM)
        Me.grpProperties.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpProperties.Location = New System.Drawing.Point(288, 383)
        Me.grpProperties.Name = "grpProperties"
        Me.grpProperties.Size = New System.Drawing.Size(456, 111)
        Me.grpProperties.TabIndex = 16
        Me.grpProperties.TabStop = False
        Me.grpProperties.Text = "Properties"
        '
        'txtFormulaNotes
        '
        Me.txtFormulaNotes.Location = New System.Drawing.Point(110, 43)
        Me.txtFormulaNotes.Multiline = True
        Me.txtFormulaNotes.Name = "txtFormulaNotes"
        Me.txtFormulaNotes.Size = New System.Drawing.Size(334, 30)
        Me.txtFormulaNotes.TabIndex = 3
        '
        'lblFormulaNotes
        '
        Me.lblFormulaNotes.ForeColor = System.Drawing.Color.Blue
        Me.lblFormulaNotes.Location = New System.Drawing.Point(6, 48)
        Me.lblFormulaNotes.Name = "lblFormulaNotes"
        Me.lblFormulaNotes.Size = New System.Drawing.Size(80, 23)
        Me.lblFormulaNotes.TabIndex = 6
        Me.lblFormulaNotes.Text = "Formula Notes"
        '
        'txtFormulaName
        '
        Me.txtFormulaName.Location = New System.Drawing.Point(110, 16)
        Me.txtFormulaName.Name = "txtFormulaName"
        Me.txtFormulaName.Size = New System.Drawing.Size(334, 20)
        Me.txtFormulaName.TabIndex = 2
        '
        'lblFormulaName
        '
        Me.lblFormulaName.ForeColor = System.Drawing.Color.Blue
        Me.lblFormulaName.Location = New System.Drawing.Point(6, 16)
        Me.lblFormulaName.Name = "lblFormulaName"
        Me.lblFormulaName.Size = New System.Drawing.Size(80, 23)
        Me.lblFormulaName.TabIndex = 4
        Me.lblFormulaName.Text = "Formula Name"
        '
        'frmFormulaSetup
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(744, 526)
        Me.Controls.Add(Me.grpSelectedParameters)
        Me.Controls.Add(Me.grpFormulaExpression)
        Me.Controls.Add(Me.grpProperties)
        Me.Controls.Add(Me.pnlAddRemoveButtons)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.grpTreeView)
        Me.Controls.Add(Me.pnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFormulaSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Formula Setup"
        Me.pnlButtons.ResumeLayout(False)
        Me.grpFormulaExpression.ResumeLayout(False)
        Me.grpSelectedParameters.ResumeLayout(False)
        Me.pnlAddRemoveButtons.ResumeLayout(False)
        Me.grpTreeView.ResumeLayout(False)
        Me.grpProperties.ResumeLayout(False)
        Me.grpProperties.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
