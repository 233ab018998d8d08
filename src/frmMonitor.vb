Public Class frmMonitor

    ''' <summary>
    ''' Called by frmMain on every TK5 / TK4 reply. It also hands the elapsed time of sw to
    ''' frmMain.tspnElapsedTime, which is zero while sw is stopped (ProgramRunOnce reads zero as a
    ''' fresh run). The display keeps the last elapsed time after a stop.
    ''' </summary>
    Public Sub MonitorRenewal(ByVal appStat As frmMain.AppStateNum, ByVal psp As frmMain.PowerSupplyProperty, ByVal pm As frmMain.ProgramManage, ByVal sw As Stopwatch)
        lblVolt.Text = psp.dblMeasVolt.ToString("F" & psp.intVolt_Digit.ToString) & " V"
        lblCurr.Text = psp.dblMeasCurr.ToString("F" & psp.intCurr_Digit.ToString) & " A"
        lblPow.Text = psp.dblMeasPow.ToString("F" & psp.intVolt_Digit.ToString) & " W"

        If 0 < (psp.lngStatus And frmMain.STAT_CV_STS) Then
            lblMode.Text = "CV"
        ElseIf 0 < (psp.lngStatus And frmMain.STAT_CC_STS) Then
            lblMode.Text = "CC"
        Else
            lblMode.Text = "--"
        End If

        ' The alarm names DataAnalyze made from the same status reply.
        lblAlarm.Text = frmMain.sbPsStatus.ToString

        If psp.intOutput = frmMain.OUT_ON Then
            lblOutput.Text = "OUT ON"
            lblOutput.BackColor = Color.Orange
        Else
            lblOutput.Text = "OUT OFF"
            lblOutput.BackColor = SystemColors.Control
        End If

        Select Case appStat
            Case frmMain.AppStateNum.APP_INIT
                lblStat.Text = "初期化中"
            Case frmMain.AppStateNum.APP_PROGRAM_STOP
                lblStat.Text = "停止中"
            Case frmMain.AppStateNum.APP_PROGRAM_RUN
                lblStat.Text = "実行中"
            Case frmMain.AppStateNum.APP_PROGRAM_PAUSE
                lblStat.Text = "一時停止"
            Case frmMain.AppStateNum.APP_ALARM
                lblStat.Text = "アラーム"
            Case Else
                lblStat.Text = "オフライン"
        End Select

        If appStat = frmMain.AppStateNum.APP_PROGRAM_RUN Or appStat = frmMain.AppStateNum.APP_PROGRAM_PAUSE Then
            lblProg.Text = "行: " & (pm.intIndex + 1).ToString & "  ループ: " & pm.lngLoop.ToString
        Else
            lblProg.Text = "行: --  ループ: --"
        End If

        If sw.IsRunning Then
            frmMain.tspnElapsedTime = sw.Elapsed
            lblElapsedTime.Text = "経過時間 " & sw.Elapsed.ToString("hh\:mm\:ss")
        Else
            frmMain.tspnElapsedTime = TimeSpan.Zero
        End If
    End Sub

    Public Sub AddLog(ByVal text As String, ByVal color As Color)
        rtbLog.SelectionStart = rtbLog.TextLength
        rtbLog.SelectionColor = color
        rtbLog.AppendText(DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & " " & text & vbLf)
        rtbLog.ScrollToCaret()
    End Sub

    ''' <summary>
    ''' Beside frmControl, which sits at the MDI client's top left. Nothing is saved.
    ''' </summary>
    Public Sub DefaultLocation()
        Me.Location = New Point(frmControl.Width, 0)
    End Sub

    ' The close box only hides the window, as the Window menu's monitor check does.
    Private Sub frmMonitor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            frmMain.chkMonitor.Checked = False
        End If
    End Sub
End Class
