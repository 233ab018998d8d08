Public Class frmFreeCmd

    ''' <summary>
    ''' Called by frmMain.DataAnalyze, on the UI thread, with each reply to a line sent from here.
    ''' </summary>
    Public Sub DataReceive(ByVal str As String)
        txtOutput.AppendText(str & vbCrLf)
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        If txtCmd.Text = "" Then Exit Sub

        frmMain.SetFreeCmd(txtCmd.Text)
        txtCmd.Clear()
    End Sub

    Private Sub txtCmd_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCmd.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            btnSend.PerformClick()
        End If
    End Sub
End Class
