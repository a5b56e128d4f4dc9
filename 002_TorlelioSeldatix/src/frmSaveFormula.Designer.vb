Partial Class frmSaveFormula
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

    Friend WithEvents lblFormulaName As System.Windows.Forms.Label
    Friend WithEvents txtFormulaName As System.Windows.Forms.TextBox
    Friend WithEvents lblFormulaNotes As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtFormulaNotes As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblFormulaName = New System.Windows.Forms.Label
        Me.txtFormulaName = New System.Windows.Forms.TextBox
        Me.lblFormulaNotes = New System.Windows.Forms.Label
        Me.txtFormulaNotes = New System.Windows.Forms.TextBox
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFormulaName
        '
        Me.lblFormulaName.ForeColor = System.Drawing.Color.Blue
        Me.lblFormulaName.Location = New System.Drawing.Point(16, 16)
        Me.lblFormulaName.Name = "lblFormulaName"
        Me.lblFormulaName.Size = New System.Drawing.Size(80, 23)
        Me.lblFormulaName.TabIndex = 0
        Me.lblFormulaName.Text = "Formula Name"
        '
        'txtFormulaName
        '
        Me.txtFormulaName.Location = New System.Drawing.Point(120, 16)
        Me.txtFormulaName.Name = "txtFormulaName"
        Me.txtFormulaName.Size = New System.Drawing.Size(272, 20)
        Me.txtFormulaName.TabIndex = 1
        '
        'lblFormulaNotes
        '
        Me.lblFormulaNotes.ForeColor = System.Drawing.Color.Blue
        Me.lblFormulaNotes.Location = New System.Drawing.Point(16, 64)
        Me.lblFormulaNotes.Name = "lblFormulaNotes"
        Me.lblFormulaNotes.Size = New System.Drawing.Size(80, 23)
        Me.lblFormulaNotes.TabIndex = 2
        Me.lblFormulaNotes.Text = "Formula Notes"
        '
        'txtFormulaNotes
        '
        Me.txtFormulaNotes.Location = New System.Drawing.Point(120, 56)
        Me.txtFormulaNotes.Multiline = True
        Me.txtFormulaNotes.Name = "txtFormulaNotes"
        Me.txtFormulaNotes.Size = New System.Drawing.Size(272, 56)
        Me.txtFormulaNotes.TabIndex = 3
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 149)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(480, 32)
        Me.pnlButtons.TabIndex = 4
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(400, 5)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(320, 5)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'frmSaveFormula
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(480, 181)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.txtFormulaNotes)
        Me.Controls.Add(Me.lblFormulaNotes)
        Me.Controls.Add(Me.txtFormulaName)
        Me.Controls.Add(Me.lblFormulaName)
        Me.Name = "frmSaveFormula"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Save Formula"
        Me.pnlButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
