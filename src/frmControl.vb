Public Class frmControl
    Public intProgEnd As Integer = -1
    Public blnCheckCell As Boolean = True
    Public blnGlobalOutp As Boolean = False
    Public mblnEdit As Boolean = False
    Public intCol As Integer
    Public intRow As Integer
    Public DataGridCol0(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public DataGridCol1(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public DataGridCol2(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    Public DataGridCol3(frmMain.PRG_ROW_SHOW_MAX - 1) As String
    ''' <summary>
    ''' Rows 0 to intProgEnd hold the program built by Check_Prog. Timer_Tick reads prCtrl(0).
    ''' </summary>
    Public prCtrl(frmMain.PRG_ROW_SHOW_MAX - 1) As frmMain.ProgramRow

    ''' <summary>
    ''' Empty rows shown below the last filled one. A Mono DataGridView slows badly with many rows.
    ''' </summary>
    Private Const PRG_ROW_ADD As Integer = 20
    ''' <summary>
    ''' Control labels, indexed by PRG_OFF (0), PRG_STEP (1) and PRG_SWEEP (2).
    ''' </summary>
    Private ReadOnly strCtrl() As String = {"OUT OFF", "ステップ", "スイープ"}
    ''' <summary>
    ''' Set while the panel itself writes its fields, so no setting is sent to the unit.
    ''' </summary>
    Private blnInit As Boolean = False

    '-----------------------------------------------------------------------
    Private Sub frmControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataGridView1.RowCount = PRG_ROW_ADD
        cmbPrgMode.SelectedIndex = frmMain.MODE_CV
    End Sub

    ''' <summary>
    ''' The window only hides, as the Window menu's toggle expects.
    ''' </summary>
    Private Sub frmControl_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
            frmMain.chkControl.Checked = False
        End If
    End Sub

    Public Sub DefaultLocation()
        Me.Location = New Point(0, 0)
    End Sub

    ''' <summary>
    ''' Called before the first Show and again once the unit's limits and values are in.
    ''' </summary>
    Public Sub frmControlInitialize(ByVal psp As frmMain.PowerSupplyProperty)
        blnInit = True

        frmMain.dblVoltStep = My.Settings.VoltStep
        frmMain.dblCurrStep = My.Settings.CurrStep

        nudVolt.DecimalPlaces = psp.intVolt_Digit
        nudVolt.Increment = frmMain.dblVoltStep
        nudVolt.Value = CDec(psp.dblVolt)
        nudCurr.DecimalPlaces = psp.intCurr_Digit
        nudCurr.Increment = frmMain.dblCurrStep
        nudCurr.Value = CDec(psp.dblCurr)

        txtOvp.Text = psp.dblOvp.ToString("F" & psp.intOvp_Digit.ToString)
        txtOvp.Tag = txtOvp.Text
        txtOcp.Text = psp.dblOcp.ToString("F" & psp.intOcp_Digit.ToString)
        txtOcp.Tag = txtOcp.Text

        chkProgStop.Checked = frmMain.blnProgOutp
        CheckBox1.Checked = My.Settings.chkGrobalOutp

        ' The list is filled once. Address 1 is the one InitPsParam starts with.
        If cmbAddr.Items.Count = 0 Then
            For i As Integer = 1 To frmMain.DEV_ADDR_MAX
                cmbAddr.Items.Add(i.ToString)
            Next
            cmbAddr.SelectedIndex = 0
        End If

        ' A window already shown keeps the place the user gave it.
        If Not Me.Visible Then
            Me.Location = My.Settings.frmControlLocation
        End If

        blnInit = False
    End Sub

    '-----------------------------------------------------------------------
    ' 手動設定
    '-----------------------------------------------------------------------
    ''' <summary>
    ''' Returns "" when min &lt;= dbl &lt;= max, else the refusal message.
    ''' </summary>
    Private Function ChkRange(ByVal dbl As Double, ByVal min As Double, ByVal max As Double, ByVal digit As Integer, ByVal unit As String) As String
        If (min <= dbl) AndAlso (dbl <= max) Then Return ""
        Return "設定範囲外です。" & vbCrLf & min.ToString("F" & digit.ToString) & "～" & max.ToString("F" & digit.ToString) & unit & " の範囲で入力してください。"
    End Function

    ''' <summary>
    ''' Checks a typed number. On success str becomes the value formatted with digit decimals.
    ''' </summary>
    Private Function ChkText(ByRef str As String, ByVal min As Double, ByVal max As Double, ByVal digit As Integer, ByVal unit As String) As String
        Dim dbl As Double

        If Not Double.TryParse(str, dbl) Then dbl = Double.NaN
        Dim strMsg As String = ChkRange(dbl, min, max, digit, unit)
        If strMsg = "" Then str = dbl.ToString("F" & digit.ToString)
        Return strMsg
    End Function

    ''' <summary>
    ''' h:mm:ss, with any number of hours. On success str is written back as h:mm:ss.
    ''' </summary>
    Private Function ChkTime(ByRef str As String) As String
        Dim s() As String = str.Split(":"c)
        Dim h, m, sec As Integer

        If (s.Length = 3) AndAlso Integer.TryParse(s(0), h) AndAlso Integer.TryParse(s(1), m) AndAlso Integer.TryParse(s(2), sec) _
           AndAlso (0 <= h) AndAlso (0 <= m) AndAlso (m < 60) AndAlso (0 <= sec) AndAlso (sec < 60) Then
            str = h.ToString & ":" & m.ToString("00") & ":" & sec.ToString("00")
            Return ""
        End If
        Return "時間は h:mm:ss の形式で入力してください。"
    End Function

    Private Sub SetNud(ByVal nud As NumericUpDown, ByVal dbl As Double)
        blnInit = True
        nud.Value = CDec(dbl)
        blnInit = False
    End Sub

    ''' <summary>
    ''' A setpoint outside the unit's range, or outside an enabled software limit, is refused and
    ''' the field returns to the value the unit holds.
    ''' </summary>
    Private Sub nudVolt_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudVolt.ValueChanged, nudCurr.ValueChanged
        Dim psp As frmMain.PowerSupplyProperty = Nothing
        Dim strMsg As String
        Dim dbl As Double = CDbl(CType(sender, NumericUpDown).Value)

        If blnInit Then Return

        frmMain.GetPsParam(psp)

        If sender Is nudVolt Then
            strMsg = ChkRange(dbl, psp.dblVolt_min, psp.dblVolt_MAX, psp.intVolt_Digit, "V")
            If (strMsg = "") AndAlso frmMain.SWLimit.blnSoftVoltLim Then
                strMsg = ChkRange(dbl, frmMain.SWLimit.dblSoftVoltmin, frmMain.SWLimit.dblSoftVoltMAX, psp.intVolt_Digit, "V")
            End If
            If strMsg = "" Then
                frmMain.SetCv(dbl)
                Return
            End If
            SetNud(nudVolt, frmMain.ResetCv())
        Else
            strMsg = ChkRange(dbl, psp.dblCurr_min, psp.dblCurr_MAX, psp.intCurr_Digit, "A")
            If (strMsg = "") AndAlso frmMain.SWLimit.blnSoftCurrLim Then
                strMsg = ChkRange(dbl, frmMain.SWLimit.dblSoftCurrmin, frmMain.SWLimit.dblSoftCurrMAX, psp.intCurr_Digit, "A")
            End If
            If strMsg = "" Then
                frmMain.SetCc(dbl)
                Return
            End If
            SetNud(nudCurr, frmMain.ResetCc())
        End If

        MessageBox.Show(strMsg, Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub

    ''' <summary>
    ''' Checks one text field. Tag holds its last accepted text: a refused entry returns to it.
    ''' OVP and OCP go to the unit, the stop conditions to SetStopEvent. An empty stop condition is
    ''' off.
    ''' </summary>
    Private Function CheckText(ByVal txt As TextBox) As Boolean
        Dim psp As frmMain.PowerSupplyProperty = Nothing
        Dim str As String = txt.Text.Trim
        Dim strMsg As String = ""

        frmMain.GetPsParam(psp)

        If txt Is txtOvp Then
            strMsg = ChkText(str, psp.dblOvp_min, psp.dblOvp_MAX, psp.intOvp_Digit, "V")
            If strMsg = "" Then frmMain.SetOvp(CDbl(str))
        ElseIf txt Is txtOcp Then
            strMsg = ChkText(str, psp.dblOcp_min, psp.dblOcp_MAX, psp.intOcp_Digit, "A")
            If strMsg = "" Then frmMain.SetOcp(CDbl(str))
        ElseIf txt Is txtPrgLoop Then
            strMsg = ChkText(str, 0, frmMain.PRG_LOOP_MAX, 0, "回")
        ElseIf str = "" Then
        ElseIf txt Is txtElapsedTime Then
            strMsg = ChkTime(str)
        ElseIf txt Is txtCurrUp Then
            strMsg = ChkText(str, psp.dblCurr_min, psp.dblCurr_MAX, psp.intCurr_Digit, "A")
        Else
            strMsg = ChkText(str, psp.dblVolt_min, psp.dblVolt_MAX, psp.intVolt_Digit, "V")
        End If

        If strMsg <> "" Then
            ' The text goes back before the message, so the Leave raised by the message box
            ' finds nothing left to check.
            txt.Text = CStr(txt.Tag)
            MessageBox.Show(strMsg, Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        txt.Text = str
        txt.Tag = str
        If (txt IsNot txtOvp) AndAlso (txt IsNot txtOcp) AndAlso (txt IsNot txtPrgLoop) Then
            frmMain.SetStopEvent(GetStopParam())
        End If
        Return True
    End Function

    Private Function TextFields() As TextBox()
        Return New TextBox() {txtOvp, txtOcp, txtPrgLoop, txtElapsedTime, txtVoltUp, txtVoltLo, txtCurrUp}
    End Function

    ''' <summary>
    ''' Accepts edits not yet accepted (a button pressed without leaving the field).
    ''' </summary>
    Private Function TextBoxAccept() As Boolean
        For Each txt As TextBox In TextFields()
            If (txt.Text <> CStr(txt.Tag)) AndAlso Not CheckText(txt) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Checks and hands on the fields OpenEditFile has filled, as typed entries would be.
    ''' </summary>
    Public Sub TextBoxDataCheck()
        For Each txt As TextBox In TextFields()
            CheckText(txt)
        Next
    End Sub

    Private Sub txtOvp_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtOvp.Leave, txtOcp.Leave, txtPrgLoop.Leave, txtElapsedTime.Leave, txtVoltUp.Leave, txtVoltLo.Leave, txtCurrUp.Leave
        Dim txt As TextBox = CType(sender, TextBox)
        If txt.Text <> CStr(txt.Tag) Then CheckText(txt)
    End Sub

    Private Sub txtOvp_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtOvp.KeyDown, txtOcp.KeyDown, txtPrgLoop.KeyDown, txtElapsedTime.KeyDown, txtVoltUp.KeyDown, txtVoltLo.KeyDown, txtCurrUp.KeyDown
        If e.KeyCode = Keys.Enter Then txtOvp_Leave(sender, e)
    End Sub

    ''' <summary>
    ''' The stop conditions from the accepted texts (Tag).
    ''' </summary>
    Private Function GetStopParam() As frmMain.StopEvent
        Dim se As frmMain.StopEvent = Nothing
        Dim s() As String

        se.blnElapsedTime_Ena = (CStr(txtElapsedTime.Tag) <> "")
        If se.blnElapsedTime_Ena Then
            s = CStr(txtElapsedTime.Tag).Split(":"c)
            se.tsElapsedTime = New TimeSpan(CInt(s(0)), CInt(s(1)), CInt(s(2)))
            se.lngElapsedTime = CLng(se.tsElapsedTime.TotalMilliseconds)
        End If
        se.blnVoltUpper_Ena = (CStr(txtVoltUp.Tag) <> "")
        If se.blnVoltUpper_Ena Then se.dblVoltUpper = CDbl(txtVoltUp.Tag)
        se.blnVoltLower_Ena = (CStr(txtVoltLo.Tag) <> "")
        If se.blnVoltLower_Ena Then se.dblVoltLower = CDbl(txtVoltLo.Tag)
        se.blnCurrUpper_Ena = (CStr(txtCurrUp.Tag) <> "")
        If se.blnCurrUpper_Ena Then se.dblCurrUpper = CDbl(txtCurrUp.Tag)
        Return se
    End Function

    Private Sub btnOutOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutOn.Click
        If Not TextBoxAccept() Then Return
        frmMain.SetStopEvent(GetStopParam())
        frmMain.SetOutput(frmMain.OUT_ON)
    End Sub

    Private Sub btnOutOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutOff.Click
        frmMain.SetOutput(frmMain.OUT_OFF)
    End Sub

    Private Sub btnAlmCle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAlmCle.Click
        frmMain.SetAlmCle()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        blnGlobalOutp = CheckBox1.Checked
    End Sub

    Private Sub chkProgStop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkProgStop.CheckedChanged
        frmMain.chkProgStop_CheckedChanged(chkProgStop.Checked)
    End Sub

    ''' <summary>
    ''' Timer_Tick calls these every 10 ms, so only a change is written.
    ''' </summary>
    Public Sub Get_OutOn()
        If lblOutput.Text <> "OUT ON" Then
            lblOutput.Text = "OUT ON"
            lblOutput.BackColor = Color.Orange
        End If
    End Sub

    Public Sub Get_OutOff()
        If lblOutput.Text <> "OUT OFF" Then
            lblOutput.Text = "OUT OFF"
            lblOutput.BackColor = SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Picking an address reconnects to it, as ToolStripStatusLabel1_Click does.
    ''' </summary>
    Private Sub cmbAddr_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAddr.SelectedIndexChanged
        If blnInit Then Return

        frmMain.SetDevAddr(cmbAddr.SelectedIndex + 1)
        cmbAddr.Enabled = False

        frmMain.thReconnect = New System.Threading.Thread(AddressOf frmMain.Reconnect)
        frmMain.thReconnect.Name = "thReconnect"
        frmMain.thReconnect.Priority = Threading.ThreadPriority.Lowest
        frmMain.thReconnect.Start()
    End Sub

    Public Sub cmbAddr_Enab_True()
        cmbAddr.Enabled = True
    End Sub

    ''' <summary>
    ''' Manual entries are locked while stop monitoring or a program holds the output.
    ''' </summary>
    Public Sub Control_Enable_True()
        Control_Enable(True)
    End Sub

    Public Sub Control_Enable_False()
        Control_Enable(False)
    End Sub

    Private Sub Control_Enable(ByVal bln As Boolean)
        For Each c As Control In New Control() {nudVolt, nudCurr, txtOvp, txtOcp, CheckBox1, txtElapsedTime, txtVoltUp, txtVoltLo, txtCurrUp}
            c.Enabled = bln
        Next
    End Sub

    '-----------------------------------------------------------------------
    ' プログラム
    '-----------------------------------------------------------------------
    Private Function GridCol(ByVal col As Integer) As String()
        Return (New String()() {DataGridCol0, DataGridCol1, DataGridCol2, DataGridCol3})(col)
    End Function

    Public Sub ProgramEditNew()
        Array.Clear(DataGridCol0, 0, DataGridCol0.Length)
        Array.Clear(DataGridCol1, 0, DataGridCol1.Length)
        Array.Clear(DataGridCol2, 0, DataGridCol2.Length)
        Array.Clear(DataGridCol3, 0, DataGridCol3.Length)
        DataGridView1.Rows.Clear()
        DataGridView1.RowCount = PRG_ROW_ADD
        DataGridView1.Invalidate()

        txtPrgLoop.Text = "1"
        txtPrgLoop.Tag = "1"
        cmbPrgMode.SelectedIndex = frmMain.MODE_CV

        Check_Prog()
    End Sub

    ''' <summary>
    ''' Checks str for cell (intCol, intRow) and stores it formatted, or clears the cell: voltage
    ''' and current within the unit's range, time 0 to PRG_TIME_MAX s, control one of the labels.
    ''' </summary>
    Public Sub CellDataCheck(ByVal str As String)
        Dim psp As frmMain.PowerSupplyProperty = Nothing
        Dim strMsg As String = ""

        frmMain.GetPsParam(psp)
        str = Trim(str)

        Select Case intCol
            Case 0
                strMsg = ChkText(str, psp.dblVolt_min, psp.dblVolt_MAX, psp.intVolt_Digit, "V")
            Case 1
                strMsg = ChkText(str, psp.dblCurr_min, psp.dblCurr_MAX, psp.intCurr_Digit, "A")
            Case 2
                strMsg = ChkText(str, 0, frmMain.PRG_TIME_MAX, 1, "s")
            Case Else
                If Array.IndexOf(strCtrl, str) < 0 Then strMsg = "-"
        End Select

        If strMsg = "" Then
            GridCol(intCol)(intRow) = str
            If DataGridView1.RowCount < (intRow + 2) Then
                DataGridView1.RowCount = Math.Min(intRow + 1 + PRG_ROW_ADD, frmMain.PRG_ROW_SHOW_MAX)
            End If
        Else
            GridCol(intCol)(intRow) = Nothing
        End If
    End Sub

    Private Sub DataGridView1_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridView1.CellValueNeeded
        e.Value = GridCol(e.ColumnIndex)(e.RowIndex)
    End Sub

    Private Sub DataGridView1_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridView1.CellValuePushed
        If Not blnCheckCell Then Return

        intCol = e.ColumnIndex
        intRow = e.RowIndex
        CellDataCheck(Convert.ToString(e.Value))
        mblnEdit = True
        DataGridView1.InvalidateRow(e.RowIndex)
        Check_Prog()
    End Sub

    ''' <summary>
    ''' Builds prCtrl from the rows up to the first one with an empty cell. intProgEnd is the last
    ''' row, -1 for no program. The program viewer, while checked, is shown with it.
    ''' </summary>
    Public Sub Check_Prog()
        Dim i As Integer

        For i = 0 To frmMain.PRG_ROW_SHOW_MAX - 1
            If (DataGridCol0(i) = "") OrElse (DataGridCol1(i) = "") OrElse (DataGridCol2(i) = "") OrElse (DataGridCol3(i) = "") Then Exit For
            prCtrl(i).dblVolt = CDbl(DataGridCol0(i))
            prCtrl(i).dblCurr = CDbl(DataGridCol1(i))
            prCtrl(i).dblTime = CDbl(DataGridCol2(i))
            prCtrl(i).intCtrl = Array.IndexOf(strCtrl, DataGridCol3(i))
        Next
        intProgEnd = i - 1

        If frmMain.chkProgview.Checked Then
            frmProgView.MdiParent = frmMain
            frmProgView.Show()
            If intProgEnd = -1 Then
                frmProgView.Clear_All_Plot()
                frmProgView.NothingProg()
            Else
                frmProgView.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Start runs the program from its first row, or resumes a paused one.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim pm As frmMain.ProgramManage = Nothing
        Dim r As Integer

        Select Case frmMain.GetAppStat()
            Case frmMain.AppStateNum.APP_PROGRAM_PAUSE
                frmMain.ProgramStart()
            Case frmMain.AppStateNum.APP_PROGRAM_STOP
                If Not TextBoxAccept() Then Return

                ' The program ends at the first row with an empty cell. That row must be wholly
                ' empty, or rows the user filled would silently be left out.
                Check_Prog()
                r = intProgEnd + 1
                If (intProgEnd = -1) OrElse ((r < frmMain.PRG_ROW_SHOW_MAX) AndAlso ((DataGridCol0(r) & DataGridCol1(r) & DataGridCol2(r) & DataGridCol3(r)) <> "")) Then
                    MessageBox.Show("プログラムデータが不正です。" & vbCrLf & (r + 1).ToString & "行目を確認してください。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If

                pm.intMode = cmbPrgMode.SelectedIndex
                pm.intIndex = 0
                pm.intIndexEnd = intProgEnd + 1
                pm.lngLoopEnd = CLng(txtPrgLoop.Tag)
                frmMain.SetProgramParam(pm, prCtrl)
                frmMain.SetStopEvent(GetStopParam())
                frmMain.ProgramStart()
            Case Else
                Return
        End Select

        btnStart.Enabled = False
        btnPause.Enabled = True
        btnStop.Enabled = True
    End Sub

    Private Sub btnPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPause.Click
        frmMain.ProgramPause()
        btnStart.Enabled = True
        btnPause.Enabled = False
    End Sub

    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        frmMain.ProgramStop()
        Get_PrgStop()
    End Sub

    Public Sub Get_PrgStop()
        btnStart.Enabled = True
        btnPause.Enabled = False
        btnStop.Enabled = False
        frmMain.ProgCont_Enable_True()
    End Sub
End Class
