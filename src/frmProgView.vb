Public Class frmProgView
    Public Sub Clear_All_Plot()
    End Sub
    Public Sub NothingProg()
    End Sub
End Class
