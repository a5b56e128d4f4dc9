Namespace Seldatix
Partial Class SaveReport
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
	Friend WithEvents btnSave As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents txtReportName As System.Windows.Forms.TextBox
	Friend WithEvents lblReportNotes As System.Windows.Forms.Label
	Friend WithEvents txtReportNotes As System.Windows.Forms.TextBox
	Friend WithEvents grpSaveOptions As System.Windows.Forms.GroupBox
	Friend WithEvents rbtTemplate As System.Windows.Forms.RadioButton
	Friend WithEvents lblSaveAsTemplate As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents rbtSaveAsIs As System.Windows.Forms.RadioButton
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer. 
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SaveReport))
		Me.pnlButtons = New System.Windows.Forms.Panel
		Me.btnSave = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.txtReportName = New System.Windows.Forms.TextBox
		Me.lblReportNotes = New System.Windows.Forms.Label
		Me.txtReportNotes = New System.Windows.Forms.TextBox
		Me.grpSaveOptions = New System.Windows.Forms.GroupBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.rbtSaveAsIs = New System.Windows.Forms.RadioButton
		Me.lblSaveAsTemplate = New System.Windows.Forms.Label
		Me.rbtTemplate = New System.Windows.Forms.RadioButton
		Me.pnlButtons.SuspendLayout()
		Me.grpSaveOptions.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlButtons
		'
		Me.pnlButtons.Controls.Add(Me.btnSave)
		Me.pnlButtons.Controls.Add(Me.btnCancel)
		Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlButtons.Location = New System.Drawing.Point(0, 229)
		Me.pnlButtons.Name = "pnlButtons"
		Me.pnlButtons.Size = New System.Drawing.Size(448, 32)
		Me.pnlButtons.TabIndex = 777
		'
		'btnSave
		'
		Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.btnSave.Location = New System.Drawing.Point(288, 5)
		Me.btnSave.Name = "btnSave"
		Me.btnSave.Size = New System.Drawing.Size(75, 23)
		Me.btnSave.TabIndex = 4
		Me.btnSave.Text = "Save"
		'
		'btnCancel
		'
		Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(368, 4)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(75, 23)
		Me.btnCancel.TabIndex = 5
		Me.btnCancel.Text = "Cancel"
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(8, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(80, 23)
		Me.Label1.TabIndex = 100
		Me.Label1.Text = "Report Name"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtReportName
		'
		Me.txtReportName.Location = New System.Drawing.Point(128, 8)
		Me.txtReportName.MaxLength = 50
		Me.txtReportName.Name = "txtReportName"
		Me.txtReportName.Size = New System.Drawing.Size(304, 20)
		Me.txtReportName.TabIndex = 0
		'
		'lblReportNotes
		'
		Me.lblReportNotes.Location = New System.Drawing.Point(8, 48)
		Me.lblReportNotes.Name = "lblReportNotes"
		Me.lblReportNotes.Size = New System.Drawing.Size(80, 23)
		Me.lblReportNotes.TabIndex = 99
		Me.lblReportNotes.Text = "Report Notes"
		Me.lblReportNotes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'txtReportNotes
		'
		Me.txtReportNotes.Location = New System.Drawing.Point(128, 48)
		Me.txtReportNotes.MaxLength = 255
		Me.txtReportNotes.Multiline = True
		Me.txtReportNotes.Name = "txtReportNotes"
		Me.txtReportNotes.Size = New System.Drawing.Size(304, 40)
		Me.txtReportNotes.TabIndex = 1
		'
		'grpSaveOptions
		'
		Me.grpSaveOptions.Controls.Add(Me.Label2)
		Me.grpSaveOptions.Controls.Add(Me.rbtSaveAsIs)
		Me.grpSaveOptions.Controls.Add(Me.lblSaveAsTemplate)
		Me.grpSaveOptions.Controls.Add(Me.rbtTemplate)
		Me.grpSaveOptions.Location = New System.Drawing.Point(8, 112)
		Me.grpSaveOptions.Name = "grpSaveOptions"
		Me.grpSaveOptions.Size = New System.Drawing.Size(424, 104)
		Me.grpSaveOptions.TabIndex = 10
		Me.grpSaveOptions.TabStop = False
		Me.grpSaveOptions.Text = "Save Options"
		'
		'Label2
		'
		Me.Label2.Enabled = False
		Me.Label2.Location = New System.Drawing.Point(136, 64)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(280, 32)
		Me.Label2.TabIndex = 444
		Me.Label2.Text = "This option allows others to view this report on their computer"
		Me.Label2.Visible = False
		'
		'rbtSaveAsIs
		'
		Me.rbtSaveAsIs.Enabled = False
		Me.rbtSaveAsIs.Location = New System.Drawing.Point(16, 64)
		Me.rbtSaveAsIs.Name = "rbtSaveAsIs"
		Me.rbtSaveAsIs.Size = New System.Drawing.Size(80, 24)
		Me.rbtSaveAsIs.TabIndex = 3
		Me.rbtSaveAsIs.Text = "Save as is"
		Me.rbtSaveAsIs.Visible = False
		'
		'lblSaveAsTemplate
		'
		Me.lblSaveAsTemplate.Location = New System.Drawing.Point(136, 24)
		Me.lblSaveAsTemplate.Name = "lblSaveAsTemplate"
		Me.lblSaveAsTemplate.Size = New System.Drawing.Size(280, 32)
		Me.lblSaveAsTemplate.TabIndex = 555
		Me.lblSaveAsTemplate.Text = "This option allows you to bypass the report setup process"
		'
		'rbtTemplate
		'
		Me.rbtTemplate.Checked = True
		Me.rbtTemplate.Location = New System.Drawing.Point(16, 24)
		Me.rbtTemplate.Name = "rbtTemplate"
		Me.rbtTemplate.Size = New System.Drawing.Size(112, 24)
		Me.rbtTemplate.TabIndex = 2
		Me.rbtTemplate.TabStop = True
		Me.rbtTemplate.Text = "Save as template"
		'
		'SaveReport
		'
		Me.AcceptButton = Me.btnSave
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(448, 261)
		Me.Controls.Add(Me.grpSaveOptions)
		Me.Controls.Add(Me.txtReportNotes)
		Me.Controls.Add(Me.lblReportNotes)
		Me.Controls.Add(Me.txtReportName)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.pnlButtons)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "SaveReport"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Save Report"
		Me.pnlButtons.ResumeLayout(False)
		Me.grpSaveOptions.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
End Namespace
