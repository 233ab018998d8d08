Public Class frmDebug

    ''' <summary>
    ''' Shows TP06, the length of frmMain's last timer tick in ms.
    ''' </summary>
    Public Sub RenewalTextBox()
        txtDebug.Text = frmMain.TP06()
    End Sub
End Class
