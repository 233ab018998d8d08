Imports System.IO

<Collection("App")>
Public Class LogTests
    Implements IDisposable

    Private ReadOnly app As AppFixture
    ''' <summary>
    ''' Snapshot of the log directory, taken when the instance for a test is built; NewLog compares
    ''' against it, so only files created during that test count.
    ''' </summary>
    Private ReadOnly lstBefore As List(Of String)

    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
        lstBefore = Directory.GetFiles(app.LogDir).ToList()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        app.ToIdle()
    End Sub

    ''' <summary>
    ''' The one log file this test made, and its rows split into columns.
    ''' </summary>
    Private Function NewLog(ByRef strName As String) As String()()
        Dim lstNew As List(Of String) = Directory.GetFiles(app.LogDir).Except(lstBefore).ToList()
        ' Fails when the test produced no log or more than one, so a run that opened a second file
        ' is caught here.
        Assert.Single(lstNew)
        strName = Path.GetFileName(lstNew(0))
        Dim strLines() As String = File.ReadAllLines(lstNew(0))
        Assert.Equal("時刻,経過時間,アドレス,計測電圧,計測電流,計測電力,CVCC,状態,", strLines(0))
        ' The title is checked and dropped; each row then splits into 0 time, 1 elapsed, 2
        ' address, 3 voltage, 4 current, 5 power, 6 CV/CC, 7 state.
        Return strLines.Skip(1).Select(Function(str) str.Split(","c)).ToArray()
    End Function

    Private Shared Sub AssertNamedFrom(ByVal dtStart As DateTime, ByVal strName As String)
        ' The name starts with its start time as yyyyMMdd_HHmmss, which must lie within a second
        ' of when the test began.
        Dim dtName As DateTime = DateTime.ParseExact(strName.Substring(0, 15), "yyyyMMdd_HHmmss", Nothing)
        Assert.InRange((dtName - dtStart).TotalSeconds, -1.0, 1.0)
        Assert.EndsWith("_0001.csv", strName)
    End Sub

    <Fact>
    Public Sub OutputOnLogsFromItsOwnStartUntilOutputOff()
        Dim dtOn As DateTime = DateTime.Now
        app.Ui(Sub()
                   frmMain.SetCv(5)
                   frmMain.SetCc(1)
                   frmMain.SetOutput(frmMain.OUT_ON)
               End Sub)
        Thread.Sleep(4500)
        app.Ui(Sub() frmMain.SetOutput(frmMain.OUT_OFF))
        Thread.Sleep(1500)

        Dim strName As String = Nothing
        Dim rows()() As String = NewLog(strName)
        AssertNamedFrom(dtOn, strName)
        Assert.InRange(rows.Length, 4, 6)
        ' Elapsed times count whole seconds from 0:00:00, so row i reads 0:00:0i; this holds only
        ' while the log stays under ten rows.
        Assert.Equal(Enumerable.Range(0, rows.Length).Select(Function(i) "0:00:0" & i), rows.Select(Function(r) r(1)))
        Assert.Equal("1", rows(1)(2))
        ' Third row, once settled: 5.00 V at 0.500 A gives 2.50 W in CV mode.
        Assert.Equal({"5.00", "0.500", "2.50", "CV"}, rows(2).Skip(3).Take(4))

        ' With output off, 1.5 s later the single file still has the same row count.
        Thread.Sleep(1500)
        Assert.Equal(rows.Length, NewLog(strName).Length)
    End Sub

    <Fact>
    Public Sub AlarmsShowInTheStateColumn()
        app.Ui(Sub()
                   frmMain.SetCv(5)
                   frmMain.SetCc(1)
                   frmMain.SetOvp(3)
                   frmMain.SetOutput(frmMain.OUT_ON)
               End Sub)
        Thread.Sleep(2500)
        app.Ui(Sub()
                   frmMain.SetOutput(frmMain.OUT_OFF)
                   frmMain.SetOvp(44)
               End Sub)
        Thread.Sleep(500)

        Dim rows()() As String = NewLog(Nothing)
        ' OVP at 3 V, below the 5 V setpoint, trips the unit; the state column is padded, hence
        ' Trim, and CV/CC reads --.
        Assert.Equal("OVP", rows.Last()(7).Trim())
        Assert.Equal("--", rows.Last()(6))
    End Sub

    <Fact>
    Public Sub ProgramRunLogsFromItsStart()
        Dim prRows() As frmMain.ProgramRow = {New frmMain.ProgramRow With {.dblVolt = 3, .dblCurr = 1, .intCtrl = frmMain.PRG_STEP, .dblTime = 2.5}}
        Dim pm As New frmMain.ProgramManage With {.intMode = frmMain.MODE_CV, .intIndexEnd = 1, .lngLoopEnd = 1}
        Dim dtStart As DateTime = DateTime.Now
        app.Ui(Sub()
                   frmMain.SetProgramParam(pm, prRows)
                   frmMain.ProgramStart()
               End Sub)
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_PROGRAM_RUN))
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_PROGRAM_STOP))
        app.Ui(Sub() frmMain.SetOutput(frmMain.OUT_OFF))
        Thread.Sleep(500)

        Dim strName As String = Nothing
        Dim rows()() As String = NewLog(strName)
        AssertNamedFrom(dtStart, strName)
        ' The first row at 0:00:00 and the last at the step's 3.00 V show the log spans the
        ' program from its start.
        Assert.Equal("0:00:00", rows(0)(1))
        Assert.Equal("3.00", rows.Last()(3))
    End Sub
End Class
