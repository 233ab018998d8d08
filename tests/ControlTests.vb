Imports System.Drawing
Imports System.Reflection
Imports WindowsApplication.frmMain

''' <summary>
''' frmControl, driven as a user drives it: typing into its fields and grid, pressing its buttons,
''' against the stand-in unit (KX-100 rating L: 0..40.95 V, 0..10.237 A, OVP 2..44, OCP 1..11)
''' into 10 Ω.
''' </summary>
<Collection("App")>
Public Class ControlTests
    Implements IDisposable

    ''' <summary>
    ''' One AppFixture serves every test in the "App" collection: one running program and one
    ''' StandInUnit process. Whatever a test leaves behind reaches the next test unless Dispose
    ''' resets it.
    ''' </summary>
    Private ReadOnly app As AppFixture

    ''' <summary>
    ''' xUnit hands in the collection's single fixture. Each test gets a fresh ControlTests
    ''' instance, so Dispose below runs after every test.
    ''' </summary>
    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
    End Sub

    ''' <summary>
    ''' Output off, no program, no stop conditions, the stand-in's own OVP/OCP back.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToIdle first reconnects the default KX-100 if a test left the program offline, then
        ' stops any program, clears stop conditions and alarm, and switches the output off.
        app.ToIdle()
        app.Ui(Sub()
                   With frmControl
                       ' 44 V and 2.75 A are StandInUnit's own start-up OVP and OCP, so a test
                       ' that lowered OVP to 3 leaves the protection as it was at start.
                       .txtOvp.Text = "44" : .txtOcp.Text = "2.75" : .txtPrgLoop.Text = "1"
                       .txtElapsedTime.Text = "" : .txtVoltUp.Text = "" : .txtVoltLo.Text = "" : .txtCurrUp.Text = ""
                       ' Text typed into these fields reaches frmMain only once TextBoxDataCheck
                       ' accepts it. The emptied stop fields then switch their stop conditions
                       ' off.
                       .TextBoxDataCheck()
                       ' ProgramEditNew empties the grid; Row then reads "|||" and intProgEnd
                       ' becomes -1.
                       .ProgramEditNew()
                       ' Checked is the state ThreeRowProgram relies on (output off at the
                       ' program's end); WithoutChkProgStop unchecks it.
                       .chkProgStop.Checked = True
                       ' Cleared so this test's typing does not make the next test's New ask to
                       ' save.
                       .mblnEdit = False
                   End With
               End Sub)
    End Sub

    Private Shared Function Near(ByVal a As Double, ByVal b As Double) As Boolean
        ' Tolerance for measured values: Near(1.99, 2) holds, Near(1.97, 2) does not.
        Return Math.Abs(a - b) < 0.02
    End Function

    Private Function State() As AppStateNum
        ' frmMain's state is read on its UI thread, as AppForms requires.
        Return app.Ui(Function() frmMain.intAppStat)
    End Function

    Private Sub SetVI(ByVal v As Decimal, ByVal a As Decimal)
        ' Each Value assignment raises the control's change handling, which sends the setpoint to
        ' the unit (Ps().dblVolt follows it in the range test). Voltage is set before current.
        app.Ui(Sub()
                   frmControl.nudVolt.Value = v
                   frmControl.nudCurr.Value = a
               End Sub)
    End Sub

    ''' <summary>
    ''' Presses a button; a message it raises unexpectedly is closed and fails the test.
    ''' </summary>
    Private Sub Press(ByVal btn As Func(Of Button))
        ' BeginInvoke keeps the test thread free if the click opens a MessageBox, which would
        ' block an Invoke. If the click has not returned within 5 s, a message is assumed, closed
        ' and reported in the failure.
        Dim ar As IAsyncResult = app.UiBegin(Sub() btn().PerformClick())
        If Not ar.AsyncWaitHandle.WaitOne(5000) Then Assert.Fail("message: " & app.CloseMessage())
    End Sub

    ''' <summary>
    ''' Types one grid row as cell edits: voltage, current, time, control.
    ''' </summary>
    Private Sub TypeRow(ByVal r As Integer, ByVal ParamArray cells() As String)
        ' Each assignment is its own cell edit, so the grid checks and formats every cell as it
        ' does for typing, in column order voltage, current, time, control.
        app.Ui(Sub()
                   For c As Integer = 0 To cells.Length - 1
                       ' The DataGridView indexer takes the column first, then the row.
                       frmControl.DataGridView1(c, r).Value = cells(c)
                   Next
               End Sub)
    End Sub

    Private Sub TypeProgram(ByVal strLoop As String)
        ' A step at 2 V / 1 A for 3 s, then a 5 s sweep to 8 V, then 2 s of OUT OFF. Into 10 Ω the
        ' step reads 2.00 V and 0.200 A, and one pass lasts 10 s.
        TypeRow(0, "2", "1", "3", "ステップ")
        TypeRow(1, "8", "1", "5", "スイープ")
        TypeRow(2, "0", "1", "2", "OUT OFF")
        app.Ui(Sub() frmControl.txtPrgLoop.Text = strLoop)
    End Sub

    ''' <summary>
    ''' Types text into a field and has it accepted, without waiting (it may raise a message).
    ''' </summary>
    Private Sub CheckField(ByVal txt As Func(Of TextBox), ByVal text As String)
        ' Not waited on, because a refused value raises a MessageBox. The caller closes it with
        ' CloseMessage before reading the field.
        app.UiBegin(Sub()
                        txt().Text = text
                        frmControl.TextBoxDataCheck()
                    End Sub)
    End Sub

    Private Function Row(ByVal r As Integer) As String
        ' The four cell texts joined by "|"; an empty row reads "|||".
        Return app.Ui(Function() String.Join("|", frmControl.DataGridCol0(r), frmControl.DataGridCol1(r), frmControl.DataGridCol2(r), frmControl.DataGridCol3(r)))
    End Function

    Private Function CallMain(ByVal name As String, ByVal path As String) As Object
        ' SaveEditFile and OpenEditFile are non-public instance methods of frmMain taking one
        ' path. Reflection calls them on the UI thread and returns what they return.
        Return app.Ui(Function() GetType(WindowsApplication.frmMain).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frmMain, New Object() {path}))
    End Function

    '-----------------------------------------------------------------------
    <Fact>
    Public Sub ManualOutputShowsMeasuredValuesAndOffDropsThem()
        ' 5 V into 10 Ω draws 5 / 10 = 0.5 A, under the 1 A limit, so the unit reports CV with
        ' 5.000 and 0.500. The monitor shows 2 and 3 decimals.
        SetVI(5D, 1D)
        Press(Function() frmControl.btnOutOn)

        Assert.True(app.WaitFor(Function() frmMonitor.lblVolt.Text = "5.00 V" AndAlso frmMonitor.lblCurr.Text = "0.500 A" AndAlso frmMonitor.lblMode.Text = "CV"))
        Assert.True(app.WaitFor(Function() frmControl.lblOutput.Text = "OUT ON" AndAlso Not frmControl.nudVolt.Enabled))

        Press(Function() frmControl.btnOutOff)
        ' With the output off the unit measures zero, which the monitor shows with the same
        ' digits.
        Assert.True(app.WaitFor(Function() frmMonitor.lblVolt.Text = "0.00 V" AndAlso frmMonitor.lblCurr.Text = "0.000 A"))
        Assert.True(app.WaitFor(Function() frmControl.lblOutput.Text = "OUT OFF" AndAlso frmControl.nudVolt.Enabled))
    End Sub

    <Fact>
    Public Sub SetpointsOutsideTheRangeAreRefusedAndReturnToTheUnitsValue()
        ' 5 V / 1 A is the accepted value that the refused entries below fall back to.
        SetVI(5D, 1D)

        ' 41 V is over rating L's 40.95 V. The message names the maximum, the control returns to
        ' 5, and the unit's setpoint is never changed.
        app.UiBegin(Sub() frmControl.nudVolt.Value = 41D)
        Assert.Contains("40.95V", app.CloseMessage())
        Assert.Equal(5D, app.Ui(Function() frmControl.nudVolt.Value))
        Assert.Equal(5.0, app.Ui(Function() Ps().dblVolt))

        ' 10.3 A is over the 10.237 A maximum, so the current control returns to 1.
        app.UiBegin(Sub() frmControl.nudCurr.Value = 10.3D)
        Assert.Contains("10.237A", app.CloseMessage())
        Assert.Equal(1D, app.Ui(Function() frmControl.nudCurr.Value))

        ' A software limit, where enabled, narrows the unit's range.
        app.Ui(Sub()
                   ' With the software limit on at 10 V, 12 V is refused with 10.00V in the
                   ' message, while 9 V, under it, is sent.
                   frmMain.SWLimit.blnSoftVoltLim = True
                   frmMain.SWLimit.dblSoftVoltMAX = 10
               End Sub)
        Try
            app.UiBegin(Sub() frmControl.nudVolt.Value = 12D)
            Assert.Contains("10.00V", app.CloseMessage())
            Assert.Equal(5.0, app.Ui(Function() Ps().dblVolt))
            app.Ui(Sub() frmControl.nudVolt.Value = 9D)
            Assert.Equal(9.0, app.Ui(Function() Ps().dblVolt))
        Finally
            ' In Finally so that a failed assert cannot leave the software limit on for later
            ' tests.
            app.Ui(Sub() frmMain.SWLimit.blnSoftVoltLim = False)
        End Try
    End Sub

    <Fact>
    Public Sub UpperVoltageStopBelowTheSetVoltageSwitchesTheOutputOff()
        ' The upper voltage stop of 4 V is under the 5 V output, so the first reading after OUT ON
        ' trips it. The log names the upper voltage limit and the output goes off. The field was
        ' reformatted to 4.00 when accepted.
        SetVI(5D, 1D)
        app.Ui(Sub() frmControl.txtVoltUp.Text = "4")
        Press(Function() frmControl.btnOutOn)

        Assert.True(app.WaitFor(Function() frmMonitor.rtbLog.Text.Contains("電圧上限")))
        Assert.True(app.WaitFor(Function() frmMonitor.lblOutput.Text = "OUT OFF" AndAlso frmMonitor.lblVolt.Text = "0.00 V"))
        Assert.Equal("4.00", app.Ui(Function() frmControl.txtVoltUp.Text))
    End Sub

    <Fact>
    Public Sub OvpBelowTheSetVoltageTripsTheUnitAndAlarmResetClearsIt()
        ' OVP 3 V is under 5 V, so StandInUnit latches its OVP alarm bit, switches off and
        ' measures 0. Clearing the latched alarm leaves the next status reply without alarm bits,
        ' and lblAlarm goes empty.
        SetVI(5D, 1D)
        app.Ui(Sub() frmControl.txtOvp.Text = "3")
        Press(Function() frmControl.btnOutOn)

        Assert.True(app.WaitFor(Function() frmMonitor.lblAlarm.Text.Contains("OVP") AndAlso frmMonitor.lblVolt.Text = "0.00 V"))

        Press(Function() frmControl.btnAlmCle)
        Assert.True(app.WaitFor(Function() frmMonitor.lblAlarm.Text = ""))
    End Sub

    <Fact>
    Public Sub FieldsOutsideTheirRangesAreRefusedAndEmptyStopFieldsAreOff()
        ' OVP and OCP only within the unit's protection ranges.
        app.UiBegin(Sub()
                        ' OUT ON checks the fields first. 45 V is over the 44 V OVP top, so the
                        ' field is set back to 44.00 and the output stays off.
                        frmControl.txtOvp.Text = "45"
                        frmControl.btnOutOn.PerformClick()
                    End Sub)
        Assert.Contains("44.00V", app.CloseMessage())
        Assert.Equal("44.00", app.Ui(Function() frmControl.txtOvp.Text))
        Assert.Equal(OUT_OFF, app.Ui(Function() Ps().intOutput))
        ' 0.5 A is under the 1 A OCP minimum. The message gives the whole range, and the field
        ' keeps its last accepted 2.75.
        CheckField(Function() frmControl.txtOcp, "0.5")
        Assert.Contains("1.00～11.00A", app.CloseMessage())
        Assert.Equal("2.75", app.Ui(Function() frmControl.txtOcp.Text))

        ' Stop conditions reach frmMain when accepted; h:mm:ss is checked.
        app.Ui(Sub()
                   ' 1:02:03 is 3600 + 120 + 3 = 3723 s, stored as 3723000 ms in lngElapsedTime.
                   frmControl.txtElapsedTime.Text = "1:02:03"
                   frmControl.txtCurrUp.Text = "0.8"
                   frmControl.TextBoxDataCheck()
               End Sub)
        Dim se As StopEvent = app.Ui(Function()
                                         Dim s As New StopEvent
                                         frmMain.GetStopEvent(s)
                                         Return s
                                     End Function)
        Assert.True(se.blnElapsedTime_Ena AndAlso se.blnCurrUpper_Ena)
        Assert.Equal(3723000L, se.lngElapsedTime)
        Assert.Equal(0.8, se.dblCurrUpper)
        Assert.False(se.blnVoltUpper_Ena)

        ' 60 minutes is not a valid h:mm:ss, so the field returns to the last accepted time.
        CheckField(Function() frmControl.txtElapsedTime, "1:60:00")
        Assert.Contains("h:mm:ss", app.CloseMessage())
        Assert.Equal("1:02:03", app.Ui(Function() frmControl.txtElapsedTime.Text))

        ' An empty field gives no message; the sleep lets the unawaited check finish before the
        ' condition is read.
        CheckField(Function() frmControl.txtCurrUp, "")
        Thread.Sleep(200)
        Assert.False(app.Ui(Function()
                                Dim s As New StopEvent
                                frmMain.GetStopEvent(s)
                                Return s.blnCurrUpper_Ena
                            End Function))
    End Sub

    <Fact>
    Public Sub PickingAnAddressReconnectsToIt()
        ' No unit answers at address 2: the link is lost and the list comes back.
        app.Ui(Sub() frmControl.cmbAddr.SelectedIndex = 1)
        ' cmbAddr is locked while reconnecting. Index 1 picks address 2, where StandInUnit answers
        ' no query, so the link is lost.
        Assert.False(app.Ui(Function() frmControl.cmbAddr.Enabled))
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = AppStateNum.APP_OFFLINE AndAlso frmControl.cmbAddr.Enabled, 20000))

        app.Ui(Sub() frmControl.cmbAddr.SelectedIndex = 0)
        Assert.True(app.WaitOnline())
        Assert.True(app.WaitFor(Function() frmControl.cmbAddr.Enabled))
        ' The name is the model reply (KX-100) followed by the rating letter (L).
        Assert.Equal("KX-100L", app.Ui(Function() Ps().strName))
    End Sub

    <Fact>
    Public Sub ClosingHidesTheWindowAndDefaultLocationPlacesIt()
        ' A user close only hides frmControl: it is not disposed and the Window menu check is
        ' cleared.
        app.Ui(Sub() frmControl.Close())
        Assert.False(app.Ui(Function() frmControl.Visible OrElse frmControl.IsDisposed OrElse frmMain.chkControl.Checked))

        app.Ui(Sub()
                   frmControl.Show()
                   frmMain.chkControl.Checked = True
                   frmControl.Location = New Point(50, 60)
                   ' DefaultLocation ignores the current place and puts frmControl at the MDI
                   ' client's top left, which frmMonitor's DefaultLocation sits beside.
                   frmControl.DefaultLocation()
               End Sub)
        Assert.Equal(New Point(0, 0), app.Ui(Function() frmControl.Location))
    End Sub

    '-----------------------------------------------------------------------
    <Fact>
    Public Sub ThreeRowProgramRunsItsRowsAndLoopsThenSwitchesOff()
        ' Two loops of the 10 s program, about 20 s in all, which is why the waits below allow
        ' several seconds each.
        TypeProgram("2")
        Press(Function() frmControl.btnStart)

        ' The monitor follows the rows (2 V, the sweep towards 8 V, output off) and the loops.
        For lap As Integer = 1 To 2
            Dim strLoop As String = "  ループ: " & lap.ToString
            ' The monitor's row number is intIndex + 1. While running, the grid is read-only and
            ' File Open is disabled.
            Assert.True(app.WaitFor(Function() frmMonitor.lblProg.Text = "行: 1" & strLoop AndAlso frmMonitor.lblVolt.Text = "2.00 V" AndAlso frmMonitor.lblCurr.Text = "0.200 A" AndAlso frmControl.DataGridView1.ReadOnly AndAlso Not frmMain.tsmiOpen.Enabled, 4000))
            ' A reading strictly between 2.5 V and 7.5 V during row 2 shows a ramp rather than a
            ' jump to 8 V.
            Assert.True(app.WaitFor(Function() frmMonitor.lblProg.Text = "行: 2" & strLoop AndAlso Ps().dblMeasVolt > 2.5 AndAlso Ps().dblMeasVolt < 7.5, 5000))
            Assert.True(app.WaitFor(Function() Ps().dblMeasVolt > 7.5, 6000))
            ' The OUT OFF row turns the output off and the measurement drops to 0.
            Assert.True(app.WaitFor(Function() frmMonitor.lblProg.Text = "行: 3" & strLoop AndAlso frmMonitor.lblOutput.Text = "OUT OFF" AndAlso frmMonitor.lblVolt.Text = "0.00 V", 6000))
        Next

        ' With chkProgStop checked the end switches the output off, and the buttons come back.
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = AppStateNum.APP_PROGRAM_STOP, 4000))
        ' Stop, Start and the disabled buttons return to their stopped state once the loops end.
        Assert.True(app.WaitFor(Function() frmControl.btnStart.Enabled AndAlso Not frmControl.btnStop.Enabled))
        Assert.Equal(OUT_OFF, app.Ui(Function() Ps().intOutput))

        ' Editing, locked while the program ran, is handed back.
        Assert.True(app.Ui(Function() Not frmControl.DataGridView1.ReadOnly AndAlso frmControl.txtPrgLoop.Enabled AndAlso frmControl.cmbPrgMode.Enabled AndAlso frmControl.cmbAddr.Enabled))
        ' The file menu items return with editing.
        Assert.True(app.Ui(Function() frmMain.tsmiNew.Enabled AndAlso frmMain.tsmiOpen.Enabled AndAlso frmMain.tsmiSave.Enabled AndAlso frmMain.tsmiImport.Enabled))
    End Sub

    <Fact>
    Public Sub PauseHoldsTheProgramStartResumesItAndStopEndsIt()
        TypeProgram("1")
        Press(Function() frmControl.btnStart)
        ' The first step row is running once about 2 V is measured.
        Assert.True(app.WaitFor(Function() Near(Ps().dblMeasVolt, 2), 4000))

        Press(Function() frmControl.btnPause)
        Assert.True(app.WaitFor(Function() frmMonitor.lblStat.Text = "一時停止"))
        ' 4 s is longer than the 3 s step. If the pause holds, row 1 and 2.00 V are still shown
        ' afterwards.
        Thread.Sleep(4000)
        Assert.True(app.Ui(Function() frmMonitor.lblProg.Text.StartsWith("行: 1 ") AndAlso frmMonitor.lblVolt.Text = "2.00 V" AndAlso frmControl.btnStart.Enabled))

        Press(Function() frmControl.btnStart)
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = AppStateNum.APP_PROGRAM_RUN))
        ' Resuming carries on into the sweep, so the voltage rises past 2.5 V.
        Assert.True(app.WaitFor(Function() Ps().dblMeasVolt > 2.5, 5000))

        Press(Function() frmControl.btnStop)
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = AppStateNum.APP_PROGRAM_STOP))
        ' Two readings 1 s apart are equal, so Stop froze the sweep setpoint rather than letting
        ' it keep ramping.
        Dim v As Double = app.Ui(Function() Ps().dblVolt)
        Thread.Sleep(1000)
        Assert.Equal(v, app.Ui(Function() Ps().dblVolt))
        Assert.True(app.Ui(Function() frmControl.btnStart.Enabled AndAlso Not frmControl.btnPause.Enabled AndAlso Not frmControl.btnStop.Enabled))
    End Sub

    <Fact>
    Public Sub WithoutChkProgStopTheOutputStaysOnAtTheEnd()
        app.Ui(Sub() frmControl.chkProgStop.Checked = False)
        ' blnProgOutp follows chkProgStop, so unchecking the box makes it False.
        Assert.False(app.Ui(Function() frmMain.blnProgOutp))
        ' A single 1 s step row keeps the run short.
        TypeRow(0, "2", "1", "1", "ステップ")
        Press(Function() frmControl.btnStart)

        Assert.True(app.WaitFor(Function() Near(Ps().dblMeasVolt, 2), 4000))
        Assert.True(app.WaitFor(Function() frmMain.intAppStat = AppStateNum.APP_PROGRAM_STOP, 4000))
        ' The half second gives a late switch-off time to show before the output is checked.
        Thread.Sleep(500)
        Assert.True(app.Ui(Function() Ps().intOutput = OUT_ON AndAlso Near(Ps().dblMeasVolt, 2)))
    End Sub

    <Fact>
    Public Sub StartRefusesAnEmptyOrIncompleteProgram()
        ' With an empty grid the refusal names row 1.
        app.UiBegin(Sub() frmControl.btnStart.PerformClick())
        Assert.Contains("1行目", app.CloseMessage())

        TypeRow(0, "2", "1", "3", "ステップ")
        ' Row 2 holds only a voltage, so it is incomplete. Start names row 2 and the program never
        ' leaves the stopped state.
        TypeRow(1, "8")
        app.UiBegin(Sub() frmControl.btnStart.PerformClick())
        Assert.Contains("2行目", app.CloseMessage())
        Thread.Sleep(200)
        Assert.Equal(AppStateNum.APP_PROGRAM_STOP, State())
    End Sub

    <Fact>
    Public Sub TypedCellsAreCheckedFormattedAndMarkTheProgramEdited()
        TypeRow(0, "2", "1", "3", "ステップ")
        ' Accepted cells are formatted: voltage to 2 decimals, current to 3, time to 1.
        Assert.Equal("2.00|1.000|3.0|ステップ", Row(0))
        Assert.True(app.Ui(Function() frmControl.mblnEdit))

        ' Out of the unit's range, over PRG_TIME_MAX, not a number, not a label: the cell is cleared.
        TypeRow(1, "41", "10.3", "10000", "ON")
        ' Each refused cell is emptied, so the whole row reads "|||".
        Assert.Equal("|||", Row(1))
        TypeRow(1, "x", "", "-1")
        Assert.Equal("|||", Row(1))

        ' The grid grows with the filled rows; the program ends at the first incomplete row.
        TypeRow(19, "1", "1", "1", "OUT OFF")
        ' Filling row 19 grows the grid. Check_Prog still ends the program at row 0, because row 1
        ' is incomplete.
        Assert.True(app.Ui(Function() frmControl.DataGridView1.RowCount > 20))
        app.Ui(Sub() frmControl.Check_Prog())
        Assert.Equal(0, app.Ui(Function() frmControl.intProgEnd))
        Assert.Equal(PRG_STEP, app.Ui(Function() frmControl.prCtrl(0).intCtrl))
        Assert.Equal(3.0, app.Ui(Function() frmControl.prCtrl(0).dblTime))
    End Sub

    <Fact>
    Public Sub SaveWritesTheProgramAndOpenBringsTheSameRowsBack()
        Dim path As String = IO.Path.Combine(app.LogDir, "prog.csv")
        TypeProgram("2")
        app.Ui(Sub()
                   frmControl.txtVoltUp.Text = "30"
                   frmControl.cmbPrgMode.SelectedIndex = MODE_CC
                   frmControl.TextBoxDataCheck()
               End Sub)
        ' The formatted rows are kept so the rows read back after Open can be compared with them.
        Dim rows As String() = {Row(0), Row(1), Row(2)}

        CallMain("SaveEditFile", path)
        app.Ui(Sub() frmControl.ProgramEditNew())
        Assert.Equal("|||", Row(0))

        ' OpenEditFile returns True and restores the rows, the loop count, the upper voltage and
        ' the mode, while row 3 stays empty.
        Assert.True(CType(CallMain("OpenEditFile", path), Boolean))
        Assert.Equal(rows, {Row(0), Row(1), Row(2)})
        Assert.Equal("|||", Row(3))
        Assert.Equal("2|30.00|1", app.Ui(Function() frmControl.txtPrgLoop.Text & "|" & frmControl.txtVoltUp.Text & "|" & frmControl.cmbPrgMode.SelectedIndex))
        ' The opened upper voltage also reaches frmMain's stop conditions.
        Assert.Equal(30.0, app.Ui(Function()
                                      Dim s As New StopEvent
                                      frmMain.GetStopEvent(s)
                                      Return s.dblVoltUpper
                                  End Function))
    End Sub

    <Fact>
    Public Sub OpenRefusesAFileWithoutVer1()
        Dim path As String = IO.Path.Combine(app.LogDir, "bad.csv")
        ' The header's version field is not one OpenEditFile accepts, so it returns False without
        ' filling the grid.
        IO.File.WriteAllText(path, "プログラムデータファイル" & vbTab & "VER2" & vbCrLf & "44.00" & vbCrLf)
        Assert.False(CType(CallMain("OpenEditFile", path), Boolean))
        Assert.Equal("|||", Row(0))
        ' After the refusal the grid still checks what is typed.
        TypeRow(0, "2", "1", "3", "ステップ")
        Assert.Equal("2.00|1.000|3.0|ステップ", Row(0))
    End Sub

    <Fact>
    Public Sub NewAsksToSaveEditsThenClearsTheGrid()
        TypeRow(0, "2", "1", "3", "ステップ")

        ' New raises a save prompt, so it is only begun. Answering No discards the edits, clears
        ' mblnEdit and the grid, and sets intProgEnd to -1.
        app.UiBegin(Sub() frmMain.tsmiNew.PerformClick())
        Assert.Contains("保存しますか", app.CloseMessage(DialogResult.No))
        Assert.True(app.WaitFor(Function() Not frmControl.mblnEdit))
        Assert.Equal("|||", Row(0))
        Assert.Equal(-1, app.Ui(Function() frmControl.intProgEnd))
    End Sub
End Class
