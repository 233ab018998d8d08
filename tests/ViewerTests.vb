Imports System.Drawing
Imports System.Linq
Imports WindowsApplication
Imports PM = WindowsApplication.frmMain

<Collection("App")>
Public Class ViewerTests
    Private ReadOnly app As AppFixture

    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
    End Sub

    ''' <summary>
    ''' Reads a monitor control's text by its name, on the UI thread.
    ''' </summary>
    Private Function Mon(ByVal strName As String) As String
        Return app.Ui(Function() frmMonitor.Controls(strName).Text)
    End Function

    ''' <summary>
    ''' Waits until the monitor's control shows str, then asserts it, so a failure shows the text.
    ''' </summary>
    Private Sub WaitMon(ByVal strName As String, ByVal str As String, Optional ByVal ms As Integer = 5000)
        ' The result of WaitFor is ignored; the assertion after it reports the text actually shown
        ' if the wait ran out.
        app.WaitFor(Function() Mon(strName) = str, ms)
        Assert.Equal(str, Mon(strName))
    End Sub

    Private Sub OutputOn(ByVal dblVolt As Double, ByVal dblCurr As Double)
        app.Ui(Sub()
                   frmMain.SetCc(dblCurr)
                   frmMain.SetCv(dblVolt)
                   frmMain.SetOutput(PM.OUT_ON)
               End Sub)
    End Sub

    <Fact>
    Public Sub MonitorFollowsSetpointAndCountsElapsedTime()
        Try
            OutputOn(5, 1)
            ' The first voltage may take up to 3 s to appear; later changes get shorter waits.
            WaitMon("lblVolt", "5.00 V", 3000)
            app.Ui(Sub() frmMain.SetCv(6))
            WaitMon("lblVolt", "6.00 V", 1000)
            ' 6 V into the load draws 0.600 A, which gives 6 × 0.6 = 3.60 W.
            WaitMon("lblCurr", "0.600 A", 200)
            WaitMon("lblPow", "3.60 W", 200)
            Assert.Equal("CV", Mon("lblMode"))
            Assert.Equal("OUT ON", Mon("lblOutput"))
            Assert.Equal("停止中", Mon("lblStat"))
            ' The label counts seconds since output on; two seconds must show within 3.5 s of the
            ' 5 V reading.
            WaitMon("lblElapsedTime", "経過時間 00:00:02", 3500)
            Assert.True(app.Ui(Function() frmMain.tspnElapsedTime.TotalSeconds >= 2))
        Finally
            app.ToIdle()
        End Try
    End Sub

    <Fact>
    Public Sub MonitorShowsCcAlarmAndZeroElapsedAfterStop()
        Try
            ' 20 V into 10 ohm with a 1 A limit: CC at 10 V.
            OutputOn(20, 1)
            WaitMon("lblMode", "CC")
            ' 1 A through 10 ohm gives 10 V.
            WaitMon("lblVolt", "10.00 V")
            WaitMon("lblElapsedTime", "経過時間 00:00:01", 2500)
            ' An OVP below the measured voltage trips the unit's output.
            app.Ui(Sub() frmMain.SetOvp(5))
            Assert.True(app.WaitFor(Function() Mon("lblAlarm").Contains("OVP")))
            app.Ui(Sub() frmMain.SetOutput(PM.OUT_OFF))
            ' Stopped: a fresh run for ProgramRunOnce, while the display keeps the last time.
            Assert.True(app.WaitFor(Function() frmMain.tspnElapsedTime = TimeSpan.Zero))
            Assert.Equal("OUT OFF", Mon("lblOutput"))
            ' The label keeps the last time even though the counter is back to zero.
            Assert.NotEqual("経過時間 00:00:00", Mon("lblElapsedTime"))
        Finally
            app.Ui(Sub() frmMain.SetOvp(44))
            app.ToIdle()
        End Try
    End Sub

    <Fact>
    Public Sub MonitorShowsProgramRowAndLoop()
        ' pr(1) gives two rows, indices 0 and 1; intIndexEnd 2 with lngLoopEnd 1 runs each 1 s row
        ' once, 2 V then 4 V.
        Dim pr(1) As PM.ProgramRow
        pr(0) = New PM.ProgramRow With {.dblVolt = 2, .dblCurr = 1, .dblTime = 1, .intCtrl = PM.PRG_STEP}
        pr(1) = New PM.ProgramRow With {.dblVolt = 4, .dblCurr = 1, .dblTime = 1, .intCtrl = PM.PRG_STEP}
        Try
            app.Ui(Sub()
                       frmMain.SetProgramParam(New PM.ProgramManage With {.intIndexEnd = 2, .lngLoopEnd = 1}, pr)
                       frmMain.ProgramStart()
                   End Sub)
            ' Row and loop are shown counting from 1.
            WaitMon("lblProg", "行: 1  ループ: 1")
            Assert.Equal("実行中", Mon("lblStat"))
            WaitMon("lblProg", "行: 2  ループ: 1", 3000)
            WaitMon("lblVolt", "4.00 V", 1000)
            WaitMon("lblStat", "停止中", 3000)
            ' Once stopped, both counts read --.
            Assert.Equal("行: --  ループ: --", Mon("lblProg"))
        Finally
            app.ToIdle()
        End Try
    End Sub

    <Fact>
    Public Sub MaximumRunTimeSwitchesOutputOff()
        Try
            app.Ui(Sub() frmMain.SetStopEvent(New PM.StopEvent With {.blnElapsedTime_Ena = True, .lngElapsedTime = 3000}))
            OutputOn(5, 1)
            ' Timed from when OutputOn returns; the voltage must fall to 0.00 V 2.5 to 4.5 s
            ' later, around the 3000 set as the maximum run time.
            Dim sw As Stopwatch = Stopwatch.StartNew
            WaitMon("lblVolt", "5.00 V", 3000)
            WaitMon("lblVolt", "0.00 V", 6000)
            Assert.InRange(sw.ElapsedMilliseconds, 2500, 4500)
            ' The stop is also written to the monitor's log box.
            Assert.Contains("最大実行時間", Mon("rtbLog"))
        Finally
            app.ToIdle()
        End Try
    End Sub

    ''' <summary>
    ''' Maps time t and value v to a pixel inside 50 px side margins, 25 px below and 20 above; e.g.
    ''' a 600×400 client with t=1 of 5 and v=10 of 24 gives x = 50 + 500 × 0.2 = 150 and y = 375 −
    ''' 355 × 10/24 ≈ 227.
    ''' </summary>
    Private Function ViewPixel(ByVal t As Double, ByVal dblTimeMax As Double, ByVal v As Double, ByVal dblMax As Double) As Color
        Return app.Ui(Function()
                          Dim rc As Rectangle = frmProgView.ClientRectangle
                          Using bmp As New Bitmap(rc.Width, rc.Height)
                              frmProgView.DrawToBitmap(bmp, rc)
                              ' CInt rounds the scaled coordinates to the nearest pixel.
                              Return bmp.GetPixel(CInt(50 + (rc.Width - 100) * t / dblTimeMax), CInt(rc.Height - 25 - (rc.Height - 45) * v / dblMax))
                          End Using
                      End Function)
    End Function

    <Fact>
    Public Sub ProgramViewerDrawsRowsAndNoProgram()
        Try
            app.Ui(Sub()
                       ' A 10 V step for 2 s, a sweep up to 20 V over 2 s, then an off row for 1
                       ' s: 5 s in all, with intProgEnd 2 as the last row index.
                       frmControl.prCtrl(0) = New PM.ProgramRow With {.dblVolt = 10, .dblCurr = 2, .dblTime = 2, .intCtrl = PM.PRG_STEP}
                       frmControl.prCtrl(1) = New PM.ProgramRow With {.dblVolt = 20, .dblCurr = 2, .dblTime = 2, .intCtrl = PM.PRG_SWEEP}
                       frmControl.prCtrl(2) = New PM.ProgramRow With {.dblVolt = 5, .dblCurr = 1, .dblTime = 1, .intCtrl = PM.PRG_OFF}
                       frmControl.intProgEnd = 2
                       frmProgView.MdiParent = frmMain
                       frmProgView.Show()
                       frmProgView.Invalidate()
                   End Sub)
            ' 5 s in all, scales 24 V and 2.4 A.
            Assert.Equal(Color.Red.ToArgb, ViewPixel(1, 5, 10, 24).ToArgb)
            ' At 3 s the sweep is halfway from 10 V to 20 V, so the red voltage trace passes 15 V.
            Assert.Equal(Color.Red.ToArgb, ViewPixel(3, 5, 15, 24).ToArgb)
            Assert.Equal(Color.Blue.ToArgb, ViewPixel(1, 5, 2, 2.4).ToArgb)
            ' Voltage is drawn in red and current in blue; during the off row the current trace is
            ' at 0 A.
            Assert.Equal(Color.Blue.ToArgb, ViewPixel(4.5, 5, 0, 2.4).ToArgb)
            app.Ui(Sub()
                       ' intProgEnd −1 leaves no rows, so after clearing only the no-program
                       ' notice is drawn.
                       frmControl.intProgEnd = -1
                       frmProgView.Clear_All_Plot()
                       frmProgView.NothingProg()
                   End Sub)
            Assert.NotEqual(Color.Red.ToArgb, ViewPixel(1, 5, 10, 24).ToArgb)
            ' The notice is written near the top left, where the plot is otherwise empty.
            Assert.True(app.Ui(Function()
                                   Using bmp As New Bitmap(300, 50)
                                       frmProgView.DrawToBitmap(bmp, New Rectangle(0, 0, 300, 50))
                                       ' Looks for any dark pixel, red below 100, in the band x 60
                                       ' to 209, y 30 to 44, where the notice text falls.
                                       Return Enumerable.Range(60, 150).Any(Function(x) Enumerable.Range(30, 15).Any(Function(y) bmp.GetPixel(x, y).R < 100))
                                   End Using
                               End Function))
        Finally
            ' Closed in Finally so a failed check does not leave the viewer open for the next
            ' test.
            app.Ui(Sub() frmProgView.Close())
        End Try
    End Sub

    <Fact>
    Public Sub RealTimeTrendRisesWhenOutputGoesOn()
        Try
            ' PerformClick toggles the check, so the click in Finally turns the trend window off
            ' again.
            app.Ui(Sub() frmMain.chkRealview.PerformClick())
            ' Waits for at least three samples, the latest at 0, so the rise is seen from zero.
            Assert.True(app.WaitFor(Function() frmRealTimeViewer.lstVolt.Count >= 3 AndAlso frmRealTimeViewer.lstVolt.Last = 0))
            OutputOn(5, 1)
            ' The latest samples must reach the 5 V setpoint and the 0.5 A it draws.
            Assert.True(app.WaitFor(Function() frmRealTimeViewer.lstVolt.Last = 5 AndAlso frmRealTimeViewer.lstCurr.Last = 0.5))
        Finally
            app.Ui(Sub() frmMain.chkRealview.PerformClick())
            app.ToIdle()
        End Try
    End Sub

    <Fact>
    Public Sub CloseBoxesClearTheWindowMenuChecks()
        app.Ui(Sub()
                   frmMain.chkRealview.PerformClick()
                   frmMain.chkProgview.Checked = True
                   frmProgView.MdiParent = frmMain
                   frmProgView.Show()
                   frmRealTimeViewer.Close()
                   frmProgView.Close()
                   frmMonitor.Close()
               End Sub)
        ' Closing each window must also clear its check on the Window menu.
        Assert.False(app.Ui(Function() frmMain.chkRealview.Checked OrElse frmMain.chkProgview.Checked OrElse frmMain.chkMonitor.Checked))
        ' The monitor only hides, and the Window menu shows it again.
        Assert.False(app.Ui(Function() frmMonitor.Visible OrElse frmMonitor.IsDisposed))
        app.Ui(Sub() frmMain.chkMonitor.PerformClick())
        Assert.True(app.Ui(Function() frmMonitor.Visible AndAlso frmMain.chkMonitor.Checked))
    End Sub

    <Fact>
    Public Sub ArrangePutsWindowsInTheirPlaces()
        Try
            app.Ui(Sub()
                       frmMain.chkRealview.PerformClick()
                       frmMonitor.Location = New Point(300, 200)
                       ' DefaultLocation is the menu item that arranges the windows.
                       frmMain.DefaultLocation.PerformClick()
                   End Sub)
            ' The monitor goes to the top edge, just right of the control panel.
            Assert.Equal(app.Ui(Function() New Point(frmControl.Width, 0)), app.Ui(Function() frmMonitor.Location))
            ' The viewer, which would cover the panel and the monitor, is put away at its place.
            Assert.False(app.Ui(Function() frmRealTimeViewer.Visible OrElse frmMain.chkRealview.Checked))
            app.Ui(Sub() frmMain.chkRealview.PerformClick())
            ' Shown again, the viewer sits at the top, at half the main client width minus 2; e.g.
            ' 1000 px wide gives x = 498.
            Assert.Equal(app.Ui(Function() New Point(CInt(frmMain.ClientRectangle.Width / 2) - 2, 0)), app.Ui(Function() frmRealTimeViewer.Location))
        Finally
            ' Closed in Finally so the viewer is not left open for later tests.
            app.Ui(Sub() frmRealTimeViewer.Close())
        End Try
    End Sub
End Class
