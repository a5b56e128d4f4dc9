Namespace Seldatix
Partial Class ReportPage_Timeline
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

    Friend WithEvents pnlTools As System.Windows.Forms.Panel
    Friend WithEvents Pesgo1 As Gigasoft.ProEssentials.Pesgo
    Friend WithEvents grpMultiYAxes As System.Windows.Forms.GroupBox
    Friend WithEvents rbtMultYDisable As System.Windows.Forms.RadioButton
    Friend WithEvents rbtYAxesSplit As System.Windows.Forms.RadioButton
    Friend WithEvents grpYAxis As System.Windows.Forms.GroupBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents pnlDatespanPicker As System.Windows.Forms.Panel
    Friend WithEvents DatespanPicker_Timeline As DatespanPicker
    Friend WithEvents btnUpdateDatespan As System.Windows.Forms.Button
    Friend WithEvents DatespanPicker1 As DatespanPicker
    Friend WithEvents rbtYAxesOverlap As System.Windows.Forms.RadioButton
    Friend WithEvents rbtYAxisMinMax As System.Windows.Forms.RadioButton
    Friend WithEvents rbtYAxisMax As System.Windows.Forms.RadioButton
    Friend WithEvents rbtYAxisMin As System.Windows.Forms.RadioButton
    Friend WithEvents rbtYAxisAuto As System.Windows.Forms.RadioButton
    Friend WithEvents grpSetpointsAndAlarms As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowSetpoints As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectedDate As System.Windows.Forms.Label
    Friend WithEvents lblSelectedValue As System.Windows.Forms.Label
    Friend WithEvents lnkHowToReadGraph As System.Windows.Forms.LinkLabel
    Friend WithEvents chkScaleToSetpoints As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents chkScaleToAlarms As System.Windows.Forms.CheckBox
    Friend WithEvents lblSubsetName As System.Windows.Forms.Label
    Friend WithEvents pnlBottomSpacer As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlTools = New System.Windows.Forms.Panel
        Me.lnkHowToReadGraph = New System.Windows.Forms.LinkLabel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblSelectedDate = New System.Windows.Forms.Label
        Me.lblSelectedValue = New System.Windows.Forms.Label
        Me.grpSetpointsAndAlarms = New System.Windows.Forms.GroupBox
        Me.chkScaleToAlarms = New System.Windows.Forms.CheckBox
        Me.chkShowAlarms = New System.Windows.Forms.CheckBox
        Me.chkScaleToSetpoints = New System.Windows.Forms.CheckBox
        Me.chkShowSetpoints = New System.Windows.Forms.CheckBox
        Me.grpMultiYAxes = New System.Windows.Forms.GroupBox
        Me.rbtMultYDisable = New System.Windows.Forms.RadioButton
        Me.rbtYAxesOverlap = New System.Windows.Forms.RadioButton
        Me.rbtYAxesSplit = New System.Windows.Forms.RadioButton
        Me.grpYAxis = New System.Windows.Forms.GroupBox
        Me.lblMax = New System.Windows.Forms.Label
        Me.lblMin = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.rbtYAxisMinMax = New System.Windows.Forms.RadioButton
        Me.rbtYAxisMax = New System.Windows.Forms.RadioButton
        Me.rbtYAxisMin = New System.Windows.Forms.RadioButton
        Me.rbtYAxisAuto = New System.Windows.Forms.RadioButton
        Me.Pesgo1 = New Gigasoft.ProEssentials.Pesgo
        Me.pnlDatespanPicker = New System.Windows.Forms.Panel
        Me.btnUpdateDatespan = New System.Windows.Forms.Button
        Me.pnlBottomSpacer = New System.Windows.Forms.Panel
        Me.lblSubsetName = New System.Windows.Forms.Label
        Me.DatespanPicker1 = New Torlelio.Seldatix.DatespanPicker
        Me.pnlTools.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpSetpointsAndAlarms.SuspendLayout()
        Me.grpMultiYAxes.SuspendLayout()
        Me.grpYAxis.SuspendLayout()
        Me.pnlDatespanPicker.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTools
        '
        Me.pnlTools.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTools.Controls.Add(Me.lnkHowToReadGraph)
        Me.pnlTools.Controls.Add(Me.GroupBox1)
        Me.pnlTools.Controls.Add(Me.grpSetpointsAndAlarms)
        Me.pnlTools.Controls.Add(Me.grpMultiYAxes)
        Me.pnlTools.Controls.Add(Me.grpYAxis)
        Me.pnlTools.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlTools.Location = New System.Drawing.Point(579, 32)
        Me.pnlTools.Name = "pnlTools"
        Me.pnlTools.Size = New System.Drawing.Size(176, 518)
        Me.pnlTools.TabIndex = 0
        '
        'lnkHowToReadGraph
        '
        Me.lnkHowToReadGraph.Location = New System.Drawing.Point(10, 377)
        Me.lnkHowToReadGraph.Name = "lnkHowToReadGraph"
        Me.lnkHowToReadGraph.Size = New System.Drawing.Size(146, 36)
        Me.lnkHowToReadGraph.TabIndex = 23
        Me.lnkHowToReadGraph.TabStop = True
        Me.lnkHowToReadGraph.Text = "How do I read Relay and Contact graphs?"
        Me.lnkHowToReadGraph.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblSubsetName)
        Me.GroupBox1.Controls.Add(Me.lblSelectedDate)
        Me.GroupBox1.Controls.Add(Me.lblSelectedValue)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(5, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(167, 124)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selected Data Point"
        '
        'lblSelectedDate
        '
        Me.lblSelectedDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSelectedDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedDate.ForeColor = System.Drawing.Color.Blue
        Me.lblSelectedDate.Location = New System.Drawing.Point(6, 65)
        Me.lblSelectedDate.Name = "lblSelectedDate"
        Me.lblSelectedDate.Size = New System.Drawing.Size(155, 22)
        Me.lblSelectedDate.TabIndex = 9
        Me.lblSelectedDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSelectedValue
        '
        Me.lblSelectedValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSelectedValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedValue.ForeColor = System.Drawing.Color.Blue
        Me.lblSelectedValue.Location = New System.Drawing.Point(6, 90)
        Me.lblSelectedValue.Name = "lblSelectedValue"
        Me.lblSelectedValue.Size = New System.Drawing.Size(155, 22)
        Me.lblSelectedValue.TabIndex = 8
        Me.lblSelectedValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpSetpointsAndAlarms
        '
        Me.grpSetpointsAndAlarms.Controls.Add(Me.chkScaleToAlarms)
        Me.grpSetpointsAndAlarms.Controls.Add(Me.chkShowAlarms)
        Me.grpSetpointsAndAlarms.Controls.Add(Me.chkScaleToSetpoints)
        Me.grpSetpointsAndAlarms.Controls.Add(Me.chkShowSetpoints)
        Me.grpSetpointsAndAlarms.ForeColor = System.Drawing.Color.Blue
        Me.grpSetpointsAndAlarms.Location = New System.Drawing.Point(5, 241)
        Me.grpSetpointsAndAlarms.Name = "grpSetpointsAndAlarms"
        Me.grpSetpointsAndAlarms.Size = New System.Drawing.Size(167, 133)
        Me.grpSetpointsAndAlarms.TabIndex = 4
        Me.grpSetpointsAndAlarms.TabStop = False
        Me.grpSetpointsAndAlarms.Text = "Sensor Setpoints / Alarms"
        '
        'chkScaleToAlarms
        '
        Me.chkScaleToAlarms.ForeColor = System.Drawing.Color.Blue
        Me.chkScaleToAlarms.Location = New System.Drawing.Point(5, 98)
        Me.chkScaleToAlarms.Name = "chkScaleToAlarms"
        Me.chkScaleToAlarms.Size = New System.Drawing.Size(156, 27)
        Me.chkScaleToAlarms.TabIndex = 3
        Me.chkScaleToAlarms.Text = "Scale Y-Axes to Alarms"
        Me.chkScaleToAlarms.UseVisualStyleBackColor = True
        '
        'chkShowAlarms
        '
        Me.chkShowAlarms.ForeColor = System.Drawing.Color.Blue
        Me.chkShowAlarms.Location = New System.Drawing.Point(5, 43)
        Me.chkShowAlarms.Name = "chkShowAlarms"
        Me.chkShowAlarms.Size = New System.Drawing.Size(90, 28)
        Me.chkShowAlarms.TabIndex = 2
        Me.chkShowAlarms.Text = "Show Alarms"
        Me.chkShowAlarms.UseVisualStyleBackColor = True
        '
        'chkScaleToSetpoints
        '
        Me.chkScaleToSetpoints.ForeColor = System.Drawing.Color.Blue
        Me.chkScaleToSetpoints.Location = New System.Drawing.Point(5, 71)
        Me.chkScaleToSetpoints.Name = "chkScaleToSetpoints"
        Me.chkScaleToSetpoints.Size = New System.Drawing.Size(156, 27)
        Me.chkScaleToSetpoints.TabIndex = 1
        Me.chkScaleToSetpoints.Text = "Scale Y-Axes to Setpoints"
        Me.chkScaleToSetpoints.UseVisualStyleBackColor = True
        '
        'chkShowSetpoints
        '
        Me.chkShowSetpoints.ForeColor = System.Drawing.Color.Blue
        Me.chkShowSetpoints.Location = New System.Drawing.Point(5, 19)
        Me.chkShowSetpoints.Name = "chkShowSetpoints"
        Me.chkShowSetpoints.Size = New System.Drawing.Size(107, 24)
        Me.chkShowSetpoints.TabIndex = 0
        Me.chkShowSetpoints.Text = "Show Setpoints"
        Me.chkShowSetpoints.UseVisualStyleBackColor = True
        '
        'grpMultiYAxes
        '
        Me.grpMultiYAxes.Controls.Add(Me.rbtMultYDisable)
        Me.grpMultiYAxes.Controls.Add(Me.rbtYAxesOverlap)
        Me.grpMultiYAxes.Controls.Add(Me.rbtYAxesSplit)
        Me.grpMultiYAxes.ForeColor = System.Drawing.Color.Blue
        Me.grpMultiYAxes.Location = New System.Drawing.Point(5, 139)
        Me.grpMultiYAxes.Name = "grpMultiYAxes"
        Me.grpMultiYAxes.Size = New System.Drawing.Size(167, 96)
        Me.grpMultiYAxes.TabIndex = 2
        Me.grpMultiYAxes.TabStop = False
        Me.grpMultiYAxes.Text = "Multi Y-Axes"
        '
        'rbtMultYDisable
        '
        Me.rbtMultYDisable.Location = New System.Drawing.Point(16, 64)
        Me.rbtMultYDisable.Name = "rbtMultYDisable"
        Me.rbtMultYDisable.Size = New System.Drawing.Size(72, 24)
        Me.rbtMultYDisable.TabIndex = 3
        Me.rbtMultYDisable.Text = "Disable"
        '
        'rbtYAxesOverlap
        '
        Me.rbtYAxesOverlap.Location = New System.Drawing.Point(16, 16)
        Me.rbtYAxesOverlap.Name = "rbtYAxesOverlap"
        Me.rbtYAxesOverlap.Size = New System.Drawing.Size(72, 24)
        Me.rbtYAxesOverlap.TabIndex = 1
        Me.rbtYAxesOverlap.Text = "Overlap"
        '
        'rbtYAxesSplit
        '
        Me.rbtYAxesSplit.Location = New System.Drawing.Point(16, 40)
        Me.rbtYAxesSplit.Name = "rbtYAxesSplit"
        Me.rbtYAxesSplit.Size = New System.Drawing.Size(72, 24)
        Me.rbtYAxesSplit.TabIndex = 2
        Me.rbtYAxesSplit.Text = "Split"
        '
        'grpYAxis
        '
        Me.grpYAxis.Controls.Add(Me.lblMax)
        Me.grpYAxis.Controls.Add(Me.lblMin)
        Me.grpYAxis.Controls.Add(Me.txtMax)
        Me.grpYAxis.Controls.Add(Me.txtMin)
        Me.grpYAxis.Controls.Add(Me.rbtYAxisMinMax)
        Me.grpYAxis.Controls.Add(Me.rbtYAxisMax)
        Me.grpYAxis.Controls.Add(Me.rbtYAxisMin)
        Me.grpYAxis.Controls.Add(Me.rbtYAxisAuto)
        Me.grpYAxis.ForeColor = System.Drawing.Color.Blue
        Me.grpYAxis.Location = New System.Drawing.Point(13, 422)
        Me.grpYAxis.Name = "grpYAxis"
        Me.grpYAxis.Size = New System.Drawing.Size(144, 80)
        Me.grpYAxis.TabIndex = 17
        Me.grpYAxis.TabStop = False
        Me.grpYAxis.Text = "Y-Axis Range"
        Me.grpYAxis.Visible = False
        '
        'lblMax
        '
        Me.lblMax.Location = New System.Drawing.Point(8, 72)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(48, 23)
        Me.lblMax.TabIndex = 7
        Me.lblMax.Text = "Max"
        Me.lblMax.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMin
        '
        Me.lblMin.Location = New System.Drawing.Point(8, 96)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(32, 23)
        Me.lblMin.TabIndex = 6
        Me.lblMin.Text = "Min"
        Me.lblMin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMax
        '
        Me.txtMax.Location = New System.Drawing.Point(56, 72)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(80, 20)
        Me.txtMax.TabIndex = 5
        '
        'txtMin
        '
        Me.txtMin.Location = New System.Drawing.Point(56, 96)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(80, 20)
        Me.txtMin.TabIndex = 4
        '
        'rbtYAxisMinMax
        '
        Me.rbtYAxisMinMax.Location = New System.Drawing.Point(8, 40)
        Me.rbtYAxisMinMax.Name = "rbtYAxisMinMax"
        Me.rbtYAxisMinMax.Size = New System.Drawing.Size(80, 24)
        Me.rbtYAxisMinMax.TabIndex = 1
        Me.rbtYAxisMinMax.Text = "Min/Max"
        '
        'rbtYAxisMax
        '
        Me.rbtYAxisMax.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtYAxisMax.Location = New System.Drawing.Point(88, 40)
        Me.rbtYAxisMax.Name = "rbtYAxisMax"
        Me.rbtYAxisMax.Size = New System.Drawing.Size(48, 24)
        Me.rbtYAxisMax.TabIndex = 3
        Me.rbtYAxisMax.Text = "Max"
        Me.rbtYAxisMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbtYAxisMin
        '
        Me.rbtYAxisMin.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rbtYAxisMin.Location = New System.Drawing.Point(88, 16)
        Me.rbtYAxisMin.Name = "rbtYAxisMin"
        Me.rbtYAxisMin.Size = New System.Drawing.Size(48, 24)
        Me.rbtYAxisMin.TabIndex = 2
        Me.rbtYAxisMin.Text = "Min"
        Me.rbtYAxisMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbtYAxisAuto
        '
        Me.rbtYAxisAuto.Location = New System.Drawing.Point(8, 16)
        Me.rbtYAxisAuto.Name = "rbtYAxisAuto"
        Me.rbtYAxisAuto.Size = New System.Drawing.Size(64, 24)
        Me.rbtYAxisAuto.TabIndex = 0
        Me.rbtYAxisAuto.Text = "Auto"
        '
        'Pesgo1
        '
        Me.Pesgo1.BackColor = System.Drawing.Color.LightGray
        Me.Pesgo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pesgo1.Location = New System.Drawing.Point(0, 32)
        Me.Pesgo1.Name = "Pesgo1"
        Me.Pesgo1.Size = New System.Drawing.Size(579, 510)
        Me.Pesgo1.TabIndex = 0
        Me.Pesgo1.Text = "Ersatz"
        '
        'pnlDatespanPicker
        '
        Me.pnlDatespanPicker.BackColor = System.Drawing.SystemColors.Control
        Me.pnlDatespanPicker.Controls.Add(Me.btnUpdateDatespan)
        Me.pnlDatespanPicker.Controls.Add(Me.DatespanPicker1)
        Me.pnlDatespanPicker.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDatespanPicker.Location = New System.Drawing.Point(0, 0)
        Me.pnlDatespanPicker.Name = "pnlDatespanPicker"
        Me.pnlDatespanPicker.Size = New System.Drawing.Size(755, 32)
        Me.pnlDatespanPicker.TabIndex = 2
        '
        'btnUpdateDatespan
        '
        Me.btnUpdateDatespan.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdateDatespan.Location = New System.Drawing.Point(616, 4)
        Me.btnUpdateDatespan.Name = "btnUpdateDatespan"
        Me.btnUpdateDatespan.Size = New System.Drawing.Size(64, 24)
        Me.btnUpdateDatespan.TabIndex = 1
        Me.btnUpdateDatespan.Text = "Update"
        '
        'pnlBottomSpacer
        '
        Me.pnlBottomSpacer.BackColor = System.Drawing.Color.LightGray
        Me.pnlBottomSpacer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomSpacer.Location = New System.Drawing.Point(0, 542)
        Me.pnlBottomSpacer.Name = "pnlBottomSpacer"
        Me.pnlBottomSpacer.Size = New System.Drawing.Size(579, 8)
        Me.pnlBottomSpacer.TabIndex = 3
        '
        'lblSubsetName
        '
        Me.lblSubsetName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSubsetName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubsetName.ForeColor = System.Drawing.Color.Blue
        Me.lblSubsetName.Location = New System.Drawing.Point(6, 16)
        Me.lblSubsetName.Name = "lblSubsetName"
        Me.lblSubsetName.Size = New System.Drawing.Size(155, 46)
        Me.lblSubsetName.TabIndex = 11
        Me.lblSubsetName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DatespanPicker1
        '
        Me.DatespanPicker1.BackColor = System.Drawing.SystemColors.Control
        Me.DatespanPicker1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DatespanPicker1.FormulaIDList = Nothing
        Me.DatespanPicker1.Location = New System.Drawing.Point(0, 0)
        Me.DatespanPicker1.Name = "DatespanPicker1"
        Me.DatespanPicker1.Size = New System.Drawing.Size(755, 40)
        Me.DatespanPicker1.TabIndex = 1
        Me.DatespanPicker1.TestIDList = Nothing
        '
        'ReportPage_Timeline
        '
        Me.Controls.Add(Me.Pesgo1)
        Me.Controls.Add(Me.pnlBottomSpacer)
        Me.Controls.Add(Me.pnlTools)
        Me.Controls.Add(Me.pnlDatespanPicker)
        Me.Name = "ReportPage_Timeline"
        Me.Size = New System.Drawing.Size(755, 550)
        Me.pnlTools.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.grpSetpointsAndAlarms.ResumeLayout(False)
        Me.grpMultiYAxes.ResumeLayout(False)
        Me.grpYAxis.ResumeLayout(False)
        Me.grpYAxis.PerformLayout()
        Me.pnlDatespanPicker.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
