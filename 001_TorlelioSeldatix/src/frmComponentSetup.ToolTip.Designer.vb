Partial Class frmComponentSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTipSeldatixExplorer As System.Windows.Forms.ToolTip
End Class
