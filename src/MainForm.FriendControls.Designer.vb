Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents scrollTimer As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents colorBox As ColorControllerLite.customPanel
    Friend WithEvents graphAreaPanelContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents simulateColorBox As customPanel
End Class
