Public Class frmRealTimeViewer
    ''' <summary>
    ''' Samples kept: 300 at the timer's 200 ms, the last 60 s.
    ''' </summary>
    Private Const SAMPLE_MAX As Integer = 300
    Private Const SAMPLE_SEC As Double = 0.2

    Friend lstVolt As New List(Of Double)
    Friend lstCurr As New List(Of Double)

    Private Sub frmRealTimeViewer_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        tmrRealTime.Enabled = Me.Visible
    End Sub

    ' One sample of frmMain's measured values on each tick while the window is shown.
    Private Sub tmrRealTime_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRealTime.Tick
        Dim psp As frmMain.PowerSupplyProperty = Nothing

        frmMain.GetPsParam(psp)
        lstVolt.Add(psp.dblMeasVolt)
        lstCurr.Add(psp.dblMeasCurr)
        If SAMPLE_MAX < lstVolt.Count Then
            lstVolt.RemoveAt(0)
            lstCurr.RemoveAt(0)
        End If
        Me.Invalidate()
    End Sub

    Private Sub frmRealTimeViewer_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim lstT As New List(Of Double)
        Dim i As Integer

        For i = 0 To lstVolt.Count - 1
            lstT.Add(i * SAMPLE_SEC)
        Next
        frmProgView.DrawGraph(e.Graphics, Me.ClientRectangle, lstT, lstVolt, lstCurr, SAMPLE_MAX * SAMPLE_SEC)
    End Sub

    ' The close box, the Window menu and arrange only hide it: its size and place stay for the next Show.
    Private Sub frmRealTimeViewer_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            frmMain.chkRealview.Checked = False
        End If
    End Sub
End Class
