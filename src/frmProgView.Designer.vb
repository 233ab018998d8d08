<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgView
    Inherits System.Windows.Forms.Form
End Class
