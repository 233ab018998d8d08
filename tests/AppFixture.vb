Imports System.Reflection

<CollectionDefinition("App")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class

''' <summary>
''' The program's windows as the program itself reaches them: its My.Forms default instances. They
''' live on the program's UI thread, so read them only inside AppFixture.Ui.
''' </summary>
Public Module AppForms
    Public ReadOnly Property frmMain As WindowsApplication.frmMain
        Get
            Return WindowsApplication.My.MyProject.Forms.frmMain
        End Get
    End Property
    Public ReadOnly Property frmControl As WindowsApplication.frmControl
        Get
            Return WindowsApplication.My.MyProject.Forms.frmControl
        End Get
    End Property
    Public ReadOnly Property frmMonitor As WindowsApplication.frmMonitor
        Get
            Return WindowsApplication.My.MyProject.Forms.frmMonitor
        End Get
    End Property
    Public ReadOnly Property frmProgView As WindowsApplication.frmProgView
        Get
            Return WindowsApplication.My.MyProject.Forms.frmProgView
        End Get
    End Property
    Public ReadOnly Property frmRealTimeViewer As WindowsApplication.frmRealTimeViewer
        Get
            Return WindowsApplication.My.MyProject.Forms.frmRealTimeViewer
        End Get
    End Property
    Public ReadOnly Property frmLicenseKey As WindowsApplication.frmLicenseKey
        Get
            Return WindowsApplication.My.MyProject.Forms.frmLicenseKey
        End Get
    End Property
    Public ReadOnly Property frmConfig As WindowsApplication.frmConfig
        Get
            Return WindowsApplication.My.MyProject.Forms.frmConfig
        End Get
    End Property
    Public ReadOnly Property frmFreeCmd As WindowsApplication.frmFreeCmd
        Get
            Return WindowsApplication.My.MyProject.Forms.frmFreeCmd
        End Get
    End Property
    Public ReadOnly Property frmAbout As WindowsApplication.frmAbout
        Get
            Return WindowsApplication.My.MyProject.Forms.frmAbout
        End Get
    End Property

    ''' <summary>
    ''' A copy of the unit's properties as frmMain holds them (GetPsParam).
    ''' </summary>
    Public Function Ps() As WindowsApplication.frmMain.PowerSupplyProperty
        Dim p As New WindowsApplication.frmMain.PowerSupplyProperty
        frmMain.GetPsParam(p)
        Return p
    End Function
End Module

''' <summary>
''' One running program for all tests: frmMain started on its own UI thread as the program starts
''' it (no licence key stored, so only the licence window opens), then taken behind the licence
''' check by calling frmMain.InitializeSequence, against the stand-in unit on 127.0.0.1:PORT.
''' </summary>
Public Class AppFixture
    Implements IDisposable

    ''' <summary>
    ''' A free loopback port for this run's stand-in unit, so runs side by side don't meet.
    ''' </summary>
    Public ReadOnly PORT As Integer = FreePort()
    Public ReadOnly LogDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "psu-tests-" & Process.GetCurrentProcess().Id.ToString)
    ''' <summary>
    ''' Names of the MDI children open at the first start, before InitializeSequence.
    ''' </summary>
    Public ReadOnly StartWindows As New List(Of String)
    Private frmUi As Form
    Private prcUnit As Process

    Public Sub New()
        IO.Directory.CreateDirectory(LogDir)
        StartUnit("KX-100", "L", 10)
        With WindowsApplication.My.MySettings.Default
            .LicenseKey = ""
            .UseIF = WindowsApplication.frmMain.IF_TCPIP
            .HostIp = "127.0.0.1"
            .HostPort = PORT
            .FilePath = LogDir
            .FileSave = True
            .SampSec = 1
        End With

        Dim shown As New ManualResetEvent(False)
        Dim thUi As New Thread(Sub()
                                   frmUi = frmMain
                                   AddHandler frmUi.Shown, Sub() shown.Set()
                                   Application.Run(frmUi)
                               End Sub)
        thUi.SetApartmentState(ApartmentState.STA)
        thUi.IsBackground = True
        thUi.Start()
        shown.WaitOne(30000)

        Ui(Sub()
               For Each frm As Form In frmMain.MdiChildren
                   If frm.Visible Then StartWindows.Add(frm.GetType.Name)
               Next
               frmMain.InitializeSequence()
           End Sub)
        WaitOnline()
    End Sub

    ''' <summary>
    ''' Runs f on the program's UI thread and returns its value.
    ''' </summary>
    Public Function Ui(Of T)(ByVal f As Func(Of T)) As T
        Return CType(frmUi.Invoke(f), T)
    End Function

    Public Sub Ui(ByVal a As Action)
        frmUi.Invoke(a)
    End Sub

    ''' <summary>
    ''' Starts a on the UI thread without waiting, for calls that raise a MessageBox.
    ''' </summary>
    Public Function UiBegin(ByVal a As Action) As IAsyncResult
        Return frmUi.BeginInvoke(a)
    End Function

    ''' <summary>
    ''' Checks cond on the UI thread every 50 ms until it holds or ms pass.
    ''' </summary>
    Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 5000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do
            If Ui(cond) Then Return True
            If sw.ElapsedMilliseconds > ms Then Return False
            Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>
    ''' Waits for a MessageBox, answers it with result and returns its text (Nothing if none came).
    ''' </summary>
    Public Function CloseMessage(Optional ByVal result As DialogResult = DialogResult.OK, Optional ByVal ms As Integer = 5000) As String
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do
            Dim str As String = Ui(Function() As String
                                       For Each frm As Form In Application.OpenForms
                                           If frm.GetType.Name = "MessageBoxForm" AndAlso frm.Visible Then
                                               frm.DialogResult = result
                                               Return CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm))
                                           End If
                                       Next
                                       Return Nothing
                                   End Function)
            If str IsNot Nothing OrElse sw.ElapsedMilliseconds > ms Then Return str
            Thread.Sleep(50)
        Loop
    End Function

    ''' <summary>
    ''' (Re)starts the stand-in unit at address intAddr on PORT.
    ''' </summary>
    Public Sub StartUnit(ByVal strModel As String, ByVal strRating As String, ByVal dblLoad As Double, Optional ByVal intAddr As Integer = 1)
        StopUnit()
        prcUnit = Process.Start(New ProcessStartInfo("mono", String.Join(" ", "StandInUnit.exe", PORT, intAddr, strModel, strRating, dblLoad.ToString(Globalization.CultureInfo.InvariantCulture))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True,
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
        prcUnit.StandardOutput.ReadLine()
    End Sub

    Public Sub StopUnit()
        If prcUnit Is Nothing Then Return
        prcUnit.Kill()
        prcUnit.WaitForExit()
        prcUnit = Nothing
    End Sub

    ''' <summary>
    ''' Connects again as picking an address does, and waits for the unit to be identified.
    ''' </summary>
    Public Sub Reconnect()
        Ui(Sub()
               frmMain.thReconnect = New Thread(AddressOf frmMain.Reconnect)
               frmMain.thReconnect.Start()
           End Sub)
    End Sub

    Public Function WaitOnline() As Boolean
        Return WaitFor(Function() frmMain.intAppStat = WindowsApplication.frmMain.AppStateNum.APP_PROGRAM_STOP AndAlso frmMain.ToolStripStatusLabel1.Text.Contains("/"), 20000)
    End Function

    ''' <summary>
    ''' Leaves the program idle for the next test: the default unit online, no program, output off,
    ''' no stop conditions, no alarm.
    ''' </summary>
    Public Sub ToIdle()
        If Ui(Function() frmMain.intAppStat = WindowsApplication.frmMain.AppStateNum.APP_OFFLINE) Then
            StartUnit("KX-100", "L", 10)
            Reconnect()
            WaitOnline()
        End If
        Ui(Sub()
               frmMain.ProgramStop()
               frmMain.SetStopEvent(New WindowsApplication.frmMain.StopEvent)
               frmMain.SetOutput(WindowsApplication.frmMain.OUT_OFF)
               frmMain.SetAlmCle()
           End Sub)
        WaitFor(Function() frmMain.intAppStat = WindowsApplication.frmMain.AppStateNum.APP_PROGRAM_STOP)
        Thread.Sleep(300)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' Closes the program as its user would, so its worker threads end.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ToIdle()
        Ui(Sub() frmMain.Close())
        StopUnit()
        IO.Directory.Delete(LogDir, True)
    End Sub
End Class
