<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFreeCmd
    Inherits System.Windows.Forms.Form
End Class
