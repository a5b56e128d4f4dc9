Namespace Seldatix
Partial Class ReportViewer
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents tcReportPages As System.Windows.Forms.TabControl
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemReportsInsertPage As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemReports As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemReportsEditPage As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemReportsSeparator01 As System.Windows.Forms.MenuItem
    Friend WithEvents menuItemReportsDeletePage As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveBinary As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuData As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExportReportData As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportViewer))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuClose = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuSave = New System.Windows.Forms.MenuItem
        Me.mnuSaveAs = New System.Windows.Forms.MenuItem
        Me.mnuSaveBinary = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuPrint = New System.Windows.Forms.MenuItem
        Me.menuItemReports = New System.Windows.Forms.MenuItem
        Me.menuItemReportsSeparator01 = New System.Windows.Forms.MenuItem
        Me.menuItemReportsInsertPage = New System.Windows.Forms.MenuItem
        Me.menuItemReportsEditPage = New System.Windows.Forms.MenuItem
        Me.menuItemReportsDeletePage = New System.Windows.Forms.MenuItem
        Me.mnuData = New System.Windows.Forms.MenuItem
        Me.mnuExportReportData = New System.Windows.Forms.MenuItem
        Me.tcReportPages = New System.Windows.Forms.TabControl
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.menuItemReports, Me.mnuData})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClose, Me.MenuItem10, Me.mnuSave, Me.mnuSaveAs, Me.mnuSaveBinary, Me.MenuItem3, Me.mnuPrint})
        Me.MenuItem1.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.MenuItem1.Text = "&File"
        '
        'mnuClose
        '
        Me.mnuClose.Index = 0
        Me.mnuClose.MergeOrder = 4
        Me.mnuClose.MergeType = System.Windows.Forms.MenuMerge.Add
        Me.mnuClose.Text = "&Close Report"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 1
        Me.MenuItem10.MergeOrder = 19
        Me.MenuItem10.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.MenuItem10.Text = "-"
        '
        'mnuSave
        '
        Me.mnuSave.Index = 2
        Me.mnuSave.MergeOrder = 20
        Me.mnuSave.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.mnuSave.Text = "&Save Report"
        '
        'mnuSaveAs
        '
        Me.mnuSaveAs.Index = 3
        Me.mnuSaveAs.MergeOrder = 20
        Me.mnuSaveAs.MergeType = System.Windows.Forms.MenuMerge.Add
        Me.mnuSaveAs.Text = "S&ave Report As..."
        '
        'mnuSaveBinary
        '
        Me.mnuSaveBinary.Index = 4
        Me.mnuSaveBinary.MergeOrder = 21
        Me.mnuSaveBinary.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.mnuSaveBinary.Text = "Save Page As &Binary..."
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.MergeOrder = 700
        Me.MenuItem3.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.MenuItem3.Text = "-"
        '
        'mnuPrint
        '
        Me.mnuPrint.Index = 6
        Me.mnuPrint.MergeOrder = 701
        Me.mnuPrint.MergeType = System.Windows.Forms.MenuMerge.Replace
        Me.mnuPrint.Text = "&Print Report..."
        '
        'menuItemReports
        '
        Me.menuItemReports.Index = 1
        Me.menuItemReports.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.menuItemReportsSeparator01, Me.menuItemReportsInsertPage, Me.menuItemReportsEditPage, Me.menuItemReportsDeletePage})
        Me.menuItemReports.MergeOrder = 15
        Me.menuItemReports.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.menuItemReports.Text = "&Reports"
        '
        'menuItemReportsSeparator01
        '
        Me.menuItemReportsSeparator01.Index = 0
        Me.menuItemReportsSeparator01.MergeOrder = 25
        Me.menuItemReportsSeparator01.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.menuItemReportsSeparator01.Text = "-"
        '
        'menuItemReportsInsertPage
        '
        Me.menuItemReportsInsertPage.Index = 1
        Me.menuItemReportsInsertPage.MergeOrder = 25
        Me.menuItemReportsInsertPage.MergeType = System.Windows.Forms.MenuMerge.Add
        Me.menuItemReportsInsertPage.Text = "&Insert Page"
        '
        'menuItemReportsEditPage
        '
        Me.menuItemReportsEditPage.Index = 2
        Me.menuItemReportsEditPage.MergeOrder = 25
        Me.menuItemReportsEditPage.MergeType = System.Windows.Forms.MenuMerge.Add
        Me.menuItemReportsEditPage.Text = "&Edit Page"
        '
        'menuItemReportsDeletePage
        '
        Me.menuItemReportsDeletePage.Index = 3
        Me.menuItemReportsDeletePage.MergeOrder = 25
        Me.menuItemReportsDeletePage.MergeType = System.Windows.Forms.MenuMerge.Add
        Me.menuItemReportsDeletePage.Text = "&Delete Page"
        '
        'mnuData
        '
        Me.mnuData.Index = 2
        Me.mnuData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuExportReportData})
        Me.mnuData.MergeOrder = 16
        Me.mnuData.MergeType = System.Windows.Forms.MenuMerge.MergeItems
        Me.mnuData.Text = "D&ata"
        '
        'mnuExportReportData
        '
        Me.mnuExportReportData.Index = 0
        Me.mnuExportReportData.MergeOrder = 10
        Me.mnuExportReportData.MergeType = System.Windows.Forms.MenuMerge.Add
        Me.mnuExportReportData.Text = "E&xport Report Data..."
        '
        'tcReportPages
        '
        Me.tcReportPages.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.tcReportPages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tcReportPages.HotTrack = True
        Me.tcReportPages.Location = New System.Drawing.Point(0, 0)
        Me.tcReportPages.Name = "tcReportPages"
        Me.tcReportPages.SelectedIndex = 0
        Me.tcReportPages.Size = New System.Drawing.Size(792, 545)
        Me.tcReportPages.TabIndex = 4
        '
        'ReportViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Gray
        Me.ClientSize = New System.Drawing.Size(792, 545)
        Me.Controls.Add(Me.tcReportPages)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "ReportViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seldatix Report:"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
