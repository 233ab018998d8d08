Imports WindowsApplication

<Collection("App")>
Public Class ImportTests
    Implements IDisposable
    Private ReadOnly app As AppFixture
    Private Const TITLE As String = "時刻,経過時間,アドレス,計測電圧,計測電流,計測電力,CVCC,状態,"

    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
    End Sub

    ' A failed assertion must not leave the dialog open for the next test.
    Public Sub Dispose() Implements IDisposable.Dispose
        app.CloseMessage(ms:=0)
        app.Ui(Sub() If FindImport() IsNot Nothing Then FindImport().Close())
    End Sub

    Private Function FindImport() As frmImport
        For Each frm As Form In Application.OpenForms
            If TypeOf frm Is frmImport Then Return CType(frm, frmImport)
        Next
        Return Nothing
    End Function

    ' Opens frmImport as File > 測定データよりインポート does.
    Private Sub OpenImport(ByVal strPath As String)
        app.UiBegin(Sub()
                        Dim f As New frmImport
                        f.FilePath = strPath
                        f.ShowDialog(frmMain)
                    End Sub)
    End Sub

    Private Function WriteFile(ByVal strName As String, ParamArray strLine() As String) As String
        Dim strPath As String = IO.Path.Combine(app.LogDir, strName)
        IO.File.WriteAllLines(strPath, strLine, Text.Encoding.UTF8)
        Return strPath
    End Function

    ''' <summary>
    ''' A log the program writes while output is on imports as ステップ rows of its measured voltage
    ''' and current, and that program runs on the unit.
    ''' </summary>
    <Fact>
    Public Sub LogWrittenByTheProgramImportsAndRuns()
        app.Ui(Sub()
                   frmControl.nudCurr.Value = 1
                   frmControl.nudVolt.Value = 4
                   frmControl.btnOutOn.PerformClick()
               End Sub)
        Thread.Sleep(3500)
        app.Ui(Sub() frmControl.btnOutOff.PerformClick())
        Thread.Sleep(1500)
        Dim strLog() As String = IO.Directory.GetFiles(app.LogDir, "*_0001.csv")
        Array.Sort(strLog)
        Dim strLine() As String = IO.File.ReadAllLines(strLog(strLog.Length - 1))

        OpenImport(strLog(strLog.Length - 1))
        Assert.True(app.WaitFor(Function() FindImport() IsNot Nothing AndAlso FindImport().DataGridView1.Rows.Count = strLine.Length - 1))
        app.Ui(Sub() FindImport().btnOK.PerformClick())
        Assert.True(app.WaitFor(Function() FindImport() Is Nothing))

        Assert.Equal(strLine.Length - 2, app.Ui(Function() frmControl.intProgEnd))
        Assert.True(app.Ui(Function() frmControl.mblnEdit))
        For i As Integer = 1 To strLine.Length - 1
            Dim strCell() As String = strLine(i).Split(","c)
            Dim index As Integer = i - 1
            Assert.Equal({strCell(3), strCell(4), "ステップ"}, app.Ui(Function() {frmControl.DataGridCol0(index), frmControl.DataGridCol1(index), frmControl.DataGridCol3(index)}))
        Next

        app.Ui(Sub() frmControl.btnStart.PerformClick())
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = frmMain.AppStateNum.APP_PROGRAM_RUN AndAlso Ps().dblMeasVolt = 4))
        app.ToIdle()
    End Sub

    ''' <summary>
    ''' A restart writes the title again; hours run past 24; the last row keeps the interval before
    ''' it. Cancel then leaves the program as it was.
    ''' </summary>
    <Fact>
    Public Sub ListsEachSampleWithTheSecondsToTheNextAndCancelKeepsTheProgram()
        Dim strPath As String = WriteFile("restart.csv", TITLE,
            "2024/01/01 00:00:00,0:00:00,1,1.00,0.10,0.10,CV,",
            "2024/01/01 00:00:05,0:00:05,1,2.00,0.20,0.40,CV,",
            TITLE,
            "2024/01/02 01:00:00,25:00:00,1,3.00,0.30,0.90,CC,OVP ")
        Dim strCol0 As String = app.Ui(Function() frmControl.DataGridCol0(0))
        Dim blnEdit As Boolean = app.Ui(Function() frmControl.mblnEdit)

        OpenImport(strPath)
        Assert.True(app.WaitFor(Function() FindImport() IsNot Nothing AndAlso FindImport().DataGridView1.Rows.Count = 3))
        Assert.Equal({"0:00:00 1.00 0.10 5", "0:00:05 2.00 0.20 89995", "25:00:00 3.00 0.30 89995"}, app.Ui(Function()
            Dim strRow As New List(Of String)
            For Each r As DataGridViewRow In FindImport().DataGridView1.Rows
                strRow.Add(String.Join(" ", r.Cells(1).Value, r.Cells(2).Value, r.Cells(3).Value, r.Cells(4).Value))
            Next
            Return strRow.ToArray
        End Function))

        app.Ui(Sub() FindImport().btnCancel.PerformClick())
        Assert.True(app.WaitFor(Function() FindImport() Is Nothing))
        Assert.Equal(strCol0, app.Ui(Function() frmControl.DataGridCol0(0)))
        Assert.Equal(blnEdit, app.Ui(Function() frmControl.mblnEdit))
    End Sub

    ''' <summary>
    ''' A text file that is not a log, and a log with only its title, are refused with a message and
    ''' the program stays as it was.
    ''' </summary>
    <Fact>
    Public Sub FileWithoutMeasurementRowsIsRefused()
        Dim strCol0 As String = app.Ui(Function() frmControl.DataGridCol0(0))
        Dim blnEdit As Boolean = app.Ui(Function() frmControl.mblnEdit)

        For Each strPath As String In {WriteFile("memo.txt", "電圧,電流", "5,1", "a,b,c,d,e"), WriteFile("title.csv", TITLE)}
            OpenImport(strPath)
            Assert.Contains("測定データがありません", app.CloseMessage())
            Assert.True(app.WaitFor(Function() FindImport() Is Nothing))
            Assert.Equal(strCol0, app.Ui(Function() frmControl.DataGridCol0(0)))
            Assert.Equal(blnEdit, app.Ui(Function() frmControl.mblnEdit))
        Next
    End Sub
End Class
