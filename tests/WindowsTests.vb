Imports System.Linq
Imports WindowsApplication.frmMain

''' <summary>
''' The licence, settings, version, command line, manual and debug windows, reached as the program
''' reaches them: through frmMain's menus and the windows' own fields and buttons.
''' </summary>
<Collection("App")>
Public Class WindowsTests
    ''' <summary>
    ''' Every test in the "App" collection drives the same running program through this fixture, so
    ''' tests that change settings or output put them back for the tests that follow.
    ''' </summary>
    Private ReadOnly app As AppFixture

    ''' <summary>
    ''' xUnit passes the shared collection fixture in through this constructor.
    ''' </summary>
    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
    End Sub

    ''' <summary>
    ''' Opens Options > 環境設定, lets setup fill the fields and presses OK.
    ''' </summary>
    Private Sub Configure(ByVal setup As Action)
        ' Opening the window, filling it and pressing OK all happen in one UI call. Any message
        ' box OK raised would block this call, which is why the refusal test clicks through
        ' UiBegin instead.
        app.Ui(Sub()
                   frmMain.tsmiConfig.PerformClick()
                   setup()
                   frmConfig.btnOK.PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' Restores the baseline the other tests expect: log in the fixture's directory, one-second
    ''' sampling and no software voltage limit. The refusal test relies on SampSec being 1.
    ''' </summary>
    Private Sub ConfigureDefaults()
        Configure(Sub()
                      frmConfig.txtFilePath.Text = app.LogDir
                      frmConfig.txtSampSec.Text = "1"
                      frmConfig.chkSoftVoltLim.Checked = False
                  End Sub)
    End Sub

    <Fact>
    Public Sub MadeUpLicenceKeyIsRefusedAndTheWindowStays()
        Dim strLabel As String = app.Ui(Function() frmLicenseKey.GetHddLabel())
        ' Decrypt gives "0" for a key it cannot read, so the volume name must never be "0" or "".
        Assert.NotEqual("0", strLabel)
        Assert.NotEqual("", strLabel)
        ' A dash-grouped key, a base64-looking key and an empty key must all be refused the same
        ' way.
        For Each strKey As String In {"1234-5678-9ABC", "QUJDREVGR0hJSktMTU5PUA==", ""}
            ' UiBegin does not wait here, because OK raises a message box. CloseMessage, on the
            ' test thread, then reads that box and dismisses it.
            app.UiBegin(Sub()
                            frmLicenseKey.MdiParent = frmMain
                            frmLicenseKey.Show()
                            frmLicenseKey.txtLicenseKey.Text = strKey
                            frmLicenseKey.btnOK.PerformClick()
                        End Sub)
            Assert.Contains("ライセンスキーが正しくありません", app.CloseMessage())
            ' After the refusal the window is still open and the stored LicenseKey setting is
            ' still empty.
            Assert.True(app.Ui(Function() frmLicenseKey.Visible AndAlso WindowsApplication.My.MySettings.Default.LicenseKey = ""))
        Next
    End Sub

    <Fact>
    Public Sub SettingsWindowMovesTheLogAndItsPace()
        ' A fresh GUID-named folder, so the single-file assertion below can only see the CSV from
        ' this run.
        Dim strDir As String = IO.Path.Combine(app.LogDir, "config-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(strDir)
        ' Starts from the idle state, so output is switched on only by the SetOutput call below.
        app.ToIdle()
        Try
            Configure(Sub()
                          frmConfig.txtFilePath.Text = strDir
                          frmConfig.txtSampSec.Text = "2"
                      End Sub)
            ' Output stays on for 5 s, which at a 2 s pace covers sample times 0, 2 and 4 but not
            ' 6.
            app.Ui(Sub() frmMain.SetOutput(OUT_ON))
            Thread.Sleep(5000)
            app.Ui(Sub() frmMain.SetOutput(OUT_OFF))
            Thread.Sleep(1000)
        Finally
            ' Runs even when the test fails, so later tests again log into app.LogDir at one row
            ' per second.
            app.ToIdle()
            ConfigureDefaults()
        End Try

        ' One file; after the title, a row every 2 s from the start: elapsed 0:00:00, 0:00:02, 0:00:04.
        Dim strFile As String = Assert.Single(IO.Directory.GetFiles(strDir, "*.csv"))
        ' Skip(1) drops the title line; field 1 of each row is the elapsed time.
        Dim strRows As String() = IO.File.ReadAllLines(strFile).Skip(1).ToArray()
        Assert.Equal({"0:00:00", "0:00:02", "0:00:04"}, strRows.Select(Function(s) s.Split(","c)(1)).ToArray())
    End Sub

    <Fact>
    Public Sub SettingsWindowSoftwareLimitsShowInTheStatusLabel()
        Try
            Configure(Sub()
                          frmConfig.chkSoftVoltLim.Checked = True
                          frmConfig.txtSoftVoltmin.Text = "1"
                          frmConfig.txtSoftVoltMAX.Text = "12.5"
                      End Sub)
            ' Both limits are shown with three decimals, so "1" appears as 1.000 and "12.5" as
            ' 12.500.
            Assert.Contains("(1.000～12.500V)", app.Ui(Function() frmMain.ToolStripStatusLabel1.Text))
            ' The limit must also reach SWLimit, not only the label text.
            Assert.True(app.Ui(Function() frmMain.SWLimit.blnSoftVoltLim AndAlso frmMain.SWLimit.dblSoftVoltMAX = 12.5))
        Finally
            ConfigureDefaults()
        End Try
        ' ConfigureDefaults unchecked the limit, so the range must be gone from the label.
        Assert.DoesNotContain("12.500V", app.Ui(Function() frmMain.ToolStripStatusLabel1.Text))
    End Sub

    <Fact>
    Public Sub SettingsWindowRefusesANonNumberAndKeepsTheOldValues()
        ' SampSec "5" is valid and only the current field is bad. This checks that one bad field
        ' blocks the whole save.
        app.UiBegin(Sub()
                        frmMain.tsmiConfig.PerformClick()
                        frmConfig.txtSampSec.Text = "5"
                        frmConfig.txtSoftCurrMAX.Text = "1,5a"
                        frmConfig.btnOK.PerformClick()
                    End Sub)
        Assert.Equal("数値を入力してください。", app.CloseMessage())
        Dim cp As ConfigParam = Nothing
        ' GetConfig fills cp on the UI thread, and the window must still be open after the
        ' refusal.
        Assert.True(app.Ui(Function()
                               frmMain.GetConfig(cp)
                               Return frmConfig.Visible
                           End Function))
        ' The valid 5 was not applied, either to the live config or to the saved settings.
        Assert.Equal(1, cp.intSampSec)
        Assert.Equal(1, WindowsApplication.My.MySettings.Default.SampSec)
        ' Cancel closes the window without saving, so the next test opens it afresh.
        app.Ui(Sub() frmConfig.btnCancel.PerformClick())
    End Sub

    <Fact>
    Public Sub VersionWindowShowsNameAndVersion()
        ' The instance is captured in the same UI call as the click, so later checks look at this
        ' window even after it is disposed.
        Dim frm As WindowsApplication.frmAbout = app.Ui(Function()
                                                            frmMain.tsmiAbout.PerformClick()
                                                            Return frmAbout
                                                        End Function)
        Assert.True(app.Ui(Function() frm.Visible))
        Assert.Equal("WindowsApplication", app.Ui(Function() frm.lblProductName.Text))
        Assert.Equal("バージョン 1.0.0.0", app.Ui(Function() frm.lblVersion.Text))
        app.Ui(Sub() frm.btnOK.PerformClick())
        ' OK must dispose the window, not just hide it.
        Assert.True(app.Ui(Function() frm.IsDisposed))
    End Sub

    ''' <summary>
    ''' A viewer is registered by its App Paths key, here in Mono's file-backed registry. Mono has
    ''' no shell handler that opens a PDF, so there the start itself fails with its message.
    ''' </summary>
    <Fact>
    Public Sub ManualNeedsARegisteredViewer()
        Const KEY As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\AcroRd32.exe"
        ' The manual file is present, so the first message can only come from the viewer check.
        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Directory.GetCurrentDirectory(), "Manual.pdf")))

        app.UiBegin(Sub() frmMain.tsmiManual.PerformClick())
        Assert.Contains("Adobe Readerがインストールされていません。", app.CloseMessage())

        ' An empty key is enough for the viewer check. Close releases the key handle right away.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(KEY).Close()
        Try
            app.UiBegin(Sub() frmMain.tsmiManual.PerformClick())
            Assert.Equal("マニュアルのオープンに失敗しました。", app.CloseMessage())
        Finally
            ' Removed in Finally, so other tests and later runs see no registered viewer.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKey(KEY)
        End Try
    End Sub

    <Fact>
    Public Sub CommandLineSendsTK5AndShowsTheReply()
        app.Ui(Sub()
                   frmMain.tsmiFreeCmd.PerformClick()
                   frmMain.SetCv(3)
                   frmMain.SetCc(1)
                   frmMain.SetOutput(OUT_ON)
                   frmFreeCmd.txtCmd.Text = "TK5"
                   frmFreeCmd.btnSend.PerformClick()
               End Sub)
        ' 3 V into the stand-in's 10 ohm load.
        app.WaitFor(Function() frmFreeCmd.txtOutput.Text <> "", 10000)
        ' The reply gives voltage and current to three decimals, ending in CRLF. 3 V across 10 ohm
        ' gives 0.300 A, below the 1 A set by SetCc(1).
        Assert.Equal("3.000,0.300" & vbCrLf, app.Ui(Function() frmFreeCmd.txtOutput.Text))
        ' Sending a command clears the command box.
        Assert.Equal("", app.Ui(Function() frmFreeCmd.txtCmd.Text))
        app.Ui(Sub() frmFreeCmd.Close())
        ' Returns to the idle state the other tests start from, after output was switched on
        ' above.
        app.ToIdle()
    End Sub

    <Fact>
    Public Sub DebugWindowShowsTheTimerTick()
        ' Passes once the debug window's text becomes numeric, within WaitFor's default timeout.
        Assert.True(app.WaitFor(Function() IsNumeric(WindowsApplication.My.MyProject.Forms.frmDebug.txtDebug.Text)))
    End Sub
End Class
