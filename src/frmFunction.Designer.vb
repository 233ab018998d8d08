<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFunction
    Inherits System.Windows.Forms.Form
End Class
