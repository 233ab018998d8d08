Public Class frmImport
    Public Property FilePath As String
End Class
