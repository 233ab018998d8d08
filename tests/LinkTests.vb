<Collection("App")>
Public Class LinkTests
    Implements IDisposable

    Private ReadOnly app As AppFixture

    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        app.ToIdle()
    End Sub

    <Fact>
    Public Sub IdentificationShowsModelAddressAndRanges()
        Dim strLabel As String = app.Ui(Function() frmMain.ToolStripStatusLabel1.Text)

        Assert.StartsWith("KX-100 (アドレス:1) / 0.00～40.95V", strLabel)
        Assert.Contains("0.000～10.237A", strLabel)
        Assert.Equal("KX-100L", app.Ui(Function() Ps().strName))
        Assert.Equal(44.0, app.Ui(Function() Ps().dblOvp))
    End Sub

    <Fact>
    Public Sub LostLinkGoesOfflineAndReconnectRefusesAnotherFamily()
        app.StopUnit()
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_OFFLINE, 30000))
        Assert.True(app.WaitFor(Function() frmControl.cmbAddr.Enabled))

        app.StartUnit("PX-200", "L", 10)
        app.Reconnect()
        Assert.Contains("KXシリーズ専用", app.CloseMessage(ms:=15000))
        Assert.Equal(frmMain.AppStateNum.APP_OFFLINE, app.Ui(Function() frmMain.intAppStat))

        ' Reconnect runs on its own thread; the status bar is still only set on the UI thread.
        Dim main As frmMain = app.Ui(Function() frmMain)
        Dim blnOffThread As Boolean = False
        Dim handler As New EventHandler(Sub() blnOffThread = blnOffThread OrElse main.InvokeRequired)
        app.Ui(Sub() AddHandler main.ToolStripStatusLabel1.TextChanged, handler)
        app.StartUnit("KX-100", "L", 10)
        app.Reconnect()
        Assert.True(app.WaitOnline())
        app.Ui(Sub() RemoveHandler main.ToolStripStatusLabel1.TextChanged, handler)
        Assert.False(blnOffThread)
    End Sub

    <Fact>
    Public Sub PickingTheUnitsAddressAfterAnUnansweredIdentificationReachesIt()
        app.StopUnit()
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_OFFLINE AndAlso frmControl.cmbAddr.Enabled, 30000))
        ' The unit at address 3 stays silent while address 1 is asked for, so a receive is still
        ' pending on the open link when the identification times out.
        app.StartUnit("KX-210", "L", 10, intAddr:=3)
        app.Reconnect()
        Assert.True(app.WaitFor(Function() frmMain.intAppStat <> frmMain.AppStateNum.APP_OFFLINE))
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_OFFLINE, 60000))
        Assert.Equal("(接続処理...)", app.Ui(Function() frmMain.ToolStripStatusLabel1.Text))

        ' Picking closes that link. Its pending receive must end on the closed socket: ended on the
        ' new one, Mono marks the new one not connected and nothing is sent (a race, which the
        ' first such close in a run loses).
        app.Ui(Sub() frmControl.cmbAddr.SelectedIndex = 2)
        Assert.True(app.WaitOnline())
        Assert.StartsWith("KX-210 (アドレス:3) / 0.00～61.42V", app.Ui(Function() frmMain.ToolStripStatusLabel1.Text))

        ' A lost link, then address 1 picked again, brings the default unit back.
        app.StartUnit("KX-100", "L", 10)
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_OFFLINE AndAlso frmControl.cmbAddr.Enabled, 30000))
        app.Ui(Sub() frmControl.cmbAddr.SelectedIndex = 0)
        Assert.True(app.WaitOnline())
        Assert.StartsWith("KX-100 (アドレス:1)", app.Ui(Function() frmMain.ToolStripStatusLabel1.Text))
    End Sub
End Class
