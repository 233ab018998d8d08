Public Class frmProgView
    ''' <summary>
    ''' True after NothingProg: with no program (intProgEnd = -1) the view says so.
    ''' </summary>
    Private blnNothing As Boolean = True

    Public Sub Clear_All_Plot()
        blnNothing = False
        Me.Invalidate()
    End Sub

    Public Sub NothingProg()
        blnNothing = True
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' One pass of frmControl's program, rows 0 to intProgEnd: a step row holds its values over its
    ''' time, a sweep row ramps from the previous row's values to its own, OUT OFF is zero.
    ''' </summary>
    Private Sub frmProgView_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim lstT As New List(Of Double)
        Dim lstV As New List(Of Double)
        Dim lstA As New List(Of Double)
        Dim dblTime As Double = 0
        Dim dblVolt As Double = 0
        Dim dblCurr As Double = 0
        Dim i As Integer

        For i = 0 To frmControl.intProgEnd
            Dim pr As frmMain.ProgramRow = frmControl.prCtrl(i)
            Select Case pr.intCtrl
                Case frmMain.PRG_OFF
                    AddPoint(lstT, lstV, lstA, dblTime, 0, 0)
                    AddPoint(lstT, lstV, lstA, dblTime + pr.dblTime, 0, 0)
                Case frmMain.PRG_SWEEP
                    AddPoint(lstT, lstV, lstA, dblTime, dblVolt, dblCurr)
                    AddPoint(lstT, lstV, lstA, dblTime + pr.dblTime, pr.dblVolt, pr.dblCurr)
                Case Else
                    AddPoint(lstT, lstV, lstA, dblTime, pr.dblVolt, pr.dblCurr)
                    AddPoint(lstT, lstV, lstA, dblTime + pr.dblTime, pr.dblVolt, pr.dblCurr)
            End Select
            dblVolt = pr.dblVolt
            dblCurr = pr.dblCurr
            dblTime += pr.dblTime
        Next

        DrawGraph(e.Graphics, Me.ClientRectangle, lstT, lstV, lstA, dblTime)
        If frmControl.intProgEnd < 0 And blnNothing Then
            e.Graphics.DrawString("プログラムデータがありません", Me.Font, Brushes.Black, 60, 30)
        End If
    End Sub

    Private Sub AddPoint(ByVal lstT As List(Of Double), ByVal lstV As List(Of Double), ByVal lstA As List(Of Double), ByVal t As Double, ByVal v As Double, ByVal a As Double)
        lstT.Add(t)
        lstV.Add(v)
        lstA.Add(a)
    End Sub

    ''' <summary>
    ''' Voltage (red, left scale) and current (blue, right scale) against time in s, each scaled to
    ''' 1.2 times its largest value, at least 1. Also used by frmRealTimeViewer.
    ''' </summary>
    Public Shared Sub DrawGraph(ByVal g As Graphics, ByVal rc As Rectangle, ByVal lstT As List(Of Double), ByVal lstV As List(Of Double), ByVal lstA As List(Of Double), ByVal dblTimeMax As Double)
        Dim rcPlot As New Rectangle(rc.Left + 50, rc.Top + 20, rc.Width - 100, rc.Height - 45)
        Dim dblVMax As Double = 1
        Dim dblAMax As Double = 1
        Dim i As Integer
        Dim fnt As New Font("MS UI Gothic", 9)

        For i = 0 To lstT.Count - 1
            If dblVMax < lstV(i) * 1.2 Then dblVMax = lstV(i) * 1.2
            If dblAMax < lstA(i) * 1.2 Then dblAMax = lstA(i) * 1.2
        Next
        If dblTimeMax <= 0 Then dblTimeMax = 1

        g.DrawString("電圧[V]", fnt, Brushes.Red, rc.Left + 2, rc.Top + 2)
        g.DrawString("電流[A]", fnt, Brushes.Blue, rcPlot.Right, rc.Top + 2)
        g.DrawString("時間[s]", fnt, Brushes.Black, rcPlot.Right + 2, rcPlot.Bottom + 8)
        For i = 0 To 4
            Dim y As Single = CSng(rcPlot.Bottom - rcPlot.Height * i / 4)
            g.DrawLine(Pens.LightGray, rcPlot.Left, y, rcPlot.Right, y)
            g.DrawString((dblVMax * i / 4).ToString("G4"), fnt, Brushes.Red, rc.Left + 2, y - 6)
            g.DrawString((dblAMax * i / 4).ToString("G4"), fnt, Brushes.Blue, rcPlot.Right + 2, y - 6)
            g.DrawString((dblTimeMax * i / 4).ToString("G4"), fnt, Brushes.Black, CSng(rcPlot.Left + rcPlot.Width * i / 4 - 8), rcPlot.Bottom + 2)
        Next
        g.DrawRectangle(Pens.Black, rcPlot)

        If 1 < lstT.Count Then
            Dim ptV(lstT.Count - 1) As PointF
            Dim ptA(lstT.Count - 1) As PointF
            For i = 0 To lstT.Count - 1
                Dim x As Single = CSng(rcPlot.Left + rcPlot.Width * lstT(i) / dblTimeMax)
                ptV(i) = New PointF(x, CSng(rcPlot.Bottom - rcPlot.Height * lstV(i) / dblVMax))
                ptA(i) = New PointF(x, CSng(rcPlot.Bottom - rcPlot.Height * lstA(i) / dblAMax))
            Next
            g.DrawLines(Pens.Red, ptV)
            g.DrawLines(Pens.Blue, ptA)
        End If
        fnt.Dispose()
    End Sub

    ' The close box, the Window menu and arrange only hide it: its size and place stay for the next Show.
    Private Sub frmProgView_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            frmMain.chkProgview.Checked = False
        End If
    End Sub
End Class
