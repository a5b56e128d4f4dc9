Partial Public Class frmFormulaSample
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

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

    Friend WithEvents lblFormula As System.Windows.Forms.Label
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents pnlCommands As System.Windows.Forms.Panel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblFormula = New System.Windows.Forms.Label
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.pnlCommands = New System.Windows.Forms.Panel
        Me.cmdClose = New System.Windows.Forms.Button
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCommands.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFormula
        '
        Me.lblFormula.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFormula.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFormula.Location = New System.Drawing.Point(0, 0)
        Me.lblFormula.Name = "lblFormula"
        Me.lblFormula.Size = New System.Drawing.Size(474, 40)
        Me.lblFormula.TabIndex = 0
        Me.lblFormula.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGrid1
        '
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(0, 40)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(474, 242)
        Me.DataGrid1.TabIndex = 1
        '
        'pnlCommands
        '
        Me.pnlCommands.Controls.Add(Me.cmdClose)
        Me.pnlCommands.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlCommands.Location = New System.Drawing.Point(0, 282)
        Me.pnlCommands.Name = "pnlCommands"
        Me.pnlCommands.Size = New System.Drawing.Size(474, 32)
        Me.pnlCommands.TabIndex = 2
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(392, 5)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        '
        'frmFormulaSample
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 314)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.lblFormula)
        Me.Controls.Add(Me.pnlCommands)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmFormulaSample"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formula Sample"
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCommands.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
