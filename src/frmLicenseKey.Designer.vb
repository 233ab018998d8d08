<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseKey
    Inherits System.Windows.Forms.Form
End Class
