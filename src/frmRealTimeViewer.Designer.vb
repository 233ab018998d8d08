<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRealTimeViewer
    Inherits System.Windows.Forms.Form
End Class
