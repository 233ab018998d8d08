Public Class frmFreeCmd
    Public Sub DataReceive(ByVal str As String)
    End Sub
End Class
