' A ToolStripMenuItem that also carries a View in a public field.
Imports System.Windows.Forms
Friend Class MenuItemView
    Inherits ToolStripMenuItem
    Public View As View

End Class
