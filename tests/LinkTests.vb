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
End Class
