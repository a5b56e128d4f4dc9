''' <summary>
''' Help window opened from a report page's "How do I read Relay and Contact graphs?" link.
''' </summary>
Public Class HowToReadGraph
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the explanation text; its fixed 396×200 size does not grow, so longer wording may be
    ''' cut off.
    ''' </summary>
    Friend WithEvents lblHelp As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblHelp = New System.Windows.Forms.Label
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblHelp
        '
        Me.lblHelp.Location = New System.Drawing.Point(12, 12)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(396, 200)
        Me.lblHelp.Text = "Relays and contacts are logged as the time they were on (closed) during each log interval." & ControlChars.NewLine & ControlChars.NewLine & _
            "The graph shows that time in minutes (the ""min"" axis): a point at 15 means the relay or contact was on for 15 minutes in that log interval. " & _
            "The line is stepped: each value is held until the next reading." & ControlChars.NewLine & ControlChars.NewLine & _
            "A value of 0 is shown as OFF: the relay or contact was not on at all in that interval. " & _
            "The summary above each graph gives the minimum, maximum and average minutes per interval, and the total minutes on over the whole date span."
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnClose.Location = New System.Drawing.Point(333, 220)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 24)
        Me.btnClose.Text = "Close"
        '
        'HowToReadGraph
        '
        Me.AcceptButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(420, 256)
        Me.Controls.Add(Me.lblHelp)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "HowToReadGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "How to read Relay and Contact graphs"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Close ends the window opened either way; the button's DialogResult alone closes only a modal
    ''' one.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
