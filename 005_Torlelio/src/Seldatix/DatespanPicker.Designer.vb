Namespace Seldatix

Partial Public Class DatespanPicker
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cboAutoDateSelect As System.Windows.Forms.ComboBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents dtpEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtpStartDate As System.Windows.Forms.DateTimePicker
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dtpEndDate = New System.Windows.Forms.DateTimePicker
        Me.dtpStartDate = New System.Windows.Forms.DateTimePicker
        Me.cboAutoDateSelect = New System.Windows.Forms.ComboBox
        Me.lblFrom = New System.Windows.Forms.Label
        Me.lblTo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'dtpEndDate
        '
        Me.dtpEndDate.CustomFormat = "ddd, MMMM d, yyyy h:mmtt"
        Me.dtpEndDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEndDate.Location = New System.Drawing.Point(408, 8)
        Me.dtpEndDate.Name = "dtpEndDate"
        Me.dtpEndDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpEndDate.TabIndex = 2
        '
        'dtpStartDate
        '
        Me.dtpStartDate.CustomFormat = "ddd, MMMM d, yyyy h:mmtt"
        Me.dtpStartDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStartDate.Location = New System.Drawing.Point(176, 8)
        Me.dtpStartDate.MaxDate = New Date(2050, 12, 31, 0, 0, 0, 0)
        Me.dtpStartDate.MinDate = New Date(1980, 1, 1, 0, 0, 0, 0)
        Me.dtpStartDate.Name = "dtpStartDate"
        Me.dtpStartDate.Size = New System.Drawing.Size(200, 20)
        Me.dtpStartDate.TabIndex = 1
        '
        'cboAutoDateSelect
        '
        Me.cboAutoDateSelect.AccessibleDescription = ""
        Me.cboAutoDateSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAutoDateSelect.Items.AddRange(New Object() {"All Available Dates", "Earliest To Date", "Year To Date", "Quarter To Date", "Month To Date", "Last Year", "Last 12 Months", "Last Month", "Last Quarter", "Last 2 Weeks", "Last 7 Days", "Yesterday", "Yesterday To Today", "Today", "Custom"})
        Me.cboAutoDateSelect.Location = New System.Drawing.Point(8, 8)
        Me.cboAutoDateSelect.MaxDropDownItems = 20
        Me.cboAutoDateSelect.Name = "cboAutoDateSelect"
        Me.cboAutoDateSelect.Size = New System.Drawing.Size(128, 21)
        Me.cboAutoDateSelect.TabIndex = 0
        Me.cboAutoDateSelect.Tag = ""
        '
        'lblFrom
        '
        Me.lblFrom.ForeColor = System.Drawing.Color.Blue
        Me.lblFrom.Location = New System.Drawing.Point(136, 8)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(40, 23)
        Me.lblFrom.TabIndex = 3
        Me.lblFrom.Text = "From:"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTo
        '
        Me.lblTo.ForeColor = System.Drawing.Color.Blue
        Me.lblTo.Location = New System.Drawing.Point(384, 8)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(24, 23)
        Me.lblTo.TabIndex = 4
        Me.lblTo.Text = "To:"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DatespanPicker
        '
        Me.Controls.Add(Me.cboAutoDateSelect)
        Me.Controls.Add(Me.dtpStartDate)
        Me.Controls.Add(Me.dtpEndDate)
        Me.Controls.Add(Me.lblTo)
        Me.Controls.Add(Me.lblFrom)
        Me.Name = "DatespanPicker"
        Me.Size = New System.Drawing.Size(608, 40)
        Me.ResumeLayout(False)

    End Sub

End Class

End Namespace
