''' <summary>
''' Edits the saved settings in a dialog. Load copies My.Settings into the fields. OK checks that
''' every numeric text parses, then writes and saves all the settings and pushes them into frmMain:
''' connection and logging values go through a GetConfig/SetConfig round trip, and the software
''' voltage and current limits go straight into SWLimit. Cancel closes with nothing written.
''' </summary>
Public Class frmConfig

    Private Sub frmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list holds the serial ports present when the dialog opens; the saved port is put in
        ' as text, not picked by index.
        cmbComName.Items.AddRange(IO.Ports.SerialPort.GetPortNames())

        ' The combo indexes are the settings' IF_*, COM_RATE* and COM_PARITY* values.
        cmbInterface.SelectedIndex = My.Settings.UseIF
        cmbComName.Text = My.Settings.ComName
        cmbComRate.SelectedIndex = My.Settings.ComRate
        cmbComParity.SelectedIndex = My.Settings.ComParity
        txtHostIp.Text = My.Settings.HostIp
        txtHostPort.Text = My.Settings.HostPort.ToString
        txtFilePath.Text = My.Settings.FilePath
        chkFileSave.Checked = My.Settings.FileSave
        txtSampSec.Text = My.Settings.SampSec.ToString
        chkSoftVoltLim.Checked = My.Settings.chkSoftVoltLim
        txtSoftVoltMAX.Text = My.Settings.SoftVoltMAX.ToString
        txtSoftVoltmin.Text = My.Settings.SoftVoltmin.ToString
        chkSoftCurrLim.Checked = My.Settings.chkSoftCurrLim
        txtSoftCurrMAX.Text = My.Settings.SoftCurrMAX.ToString
        txtSoftCurrmin.Text = My.Settings.SoftCurrmin.ToString
    End Sub

    Private Sub btnFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilePath.Click
        Using fbd As New FolderBrowserDialog
            fbd.SelectedPath = txtFilePath.Text
            If fbd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtFilePath.Text = fbd.SelectedPath
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Saves the settings and hands them to frmMain, so logging and the software limits apply at
    ''' once; the connection settings are used at the next connect.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim cp As frmMain.ConfigParam = Nothing

        '数値チェック
        For Each txt As TextBox In New TextBox() {txtHostPort, txtSampSec, txtSoftVoltMAX, txtSoftVoltmin, txtSoftCurrMAX, txtSoftCurrmin}
            ' IsNumeric admits decimals, so a port of 80.5 passes here and CInt later rounds it to
            ' 80 (half to even), while CDbl keeps such values as they are.
            If Not IsNumeric(txt.Text) Then
                MessageBox.Show("数値を入力してください。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
                txt.Focus()
                ' Stops at the first bad field, before any setting is written.
                Exit Sub
            End If
        Next

        My.Settings.UseIF = cmbInterface.SelectedIndex
        My.Settings.ComName = cmbComName.Text
        My.Settings.ComRate = cmbComRate.SelectedIndex
        My.Settings.ComParity = cmbComParity.SelectedIndex
        My.Settings.HostIp = txtHostIp.Text
        My.Settings.HostPort = CInt(txtHostPort.Text)
        My.Settings.FilePath = txtFilePath.Text
        My.Settings.FileSave = chkFileSave.Checked
        My.Settings.SampSec = CInt(txtSampSec.Text)
        My.Settings.chkSoftVoltLim = chkSoftVoltLim.Checked
        My.Settings.SoftVoltMAX = CDbl(txtSoftVoltMAX.Text)
        My.Settings.SoftVoltmin = CDbl(txtSoftVoltmin.Text)
        My.Settings.chkSoftCurrLim = chkSoftCurrLim.Checked
        My.Settings.SoftCurrMAX = CDbl(txtSoftCurrMAX.Text)
        My.Settings.SoftCurrmin = CDbl(txtSoftCurrmin.Text)
        ' Persists the user settings, so later loads of this dialog read these values.
        My.Settings.Save()

        ' GetConfig first fills cp with frmMain's current values, so members not assigned here,
        ' such as the license key, survive SetConfig.
        frmMain.GetConfig(cp)
        cp.intInterface = My.Settings.UseIF
        cp.strComName = My.Settings.ComName
        cp.intComRateIndex = My.Settings.ComRate
        cp.intComParity = My.Settings.ComParity
        cp.strHostIp = My.Settings.HostIp
        cp.intHostPort = My.Settings.HostPort
        cp.strFilePath = My.Settings.FilePath
        cp.blnFileSave = My.Settings.FileSave
        cp.intSampSec = My.Settings.SampSec

        ' As InitializeSequence derives them.
        Select Case (cp.intComRateIndex)
            ' Index to baud: COM_RATE2400 gives 2400, COM_RATE38400 gives 38400, and any other
            ' index, including -1 when nothing is selected, gives 9600.
            Case frmMain.COM_RATE2400
                cp.intComRate = 2400
            Case frmMain.COM_RATE38400
                cp.intComRate = 38400
            Case Else
                cp.intComRate = 9600
        End Select

        ' A folder that does not exist falls back to My Documents only in frmMain's copy;
        ' My.Settings keeps the typed path.
        If (IO.Directory.Exists(cp.strFilePath) = False) Then
            cp.strFilePath = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString
        End If
        frmMain.SetConfig(cp)

        ' frmControl's setpoint check reads SWLimit on each change, so these limits apply to the
        ' next entry.
        frmMain.SWLimit.blnSoftVoltLim = My.Settings.chkSoftVoltLim
        frmMain.SWLimit.dblSoftVoltMAX = My.Settings.SoftVoltMAX
        frmMain.SWLimit.dblSoftVoltmin = My.Settings.SoftVoltmin
        frmMain.SWLimit.blnSoftCurrLim = My.Settings.chkSoftCurrLim
        frmMain.SWLimit.dblSoftCurrMAX = My.Settings.SoftCurrMAX
        frmMain.SWLimit.dblSoftCurrmin = My.Settings.SoftCurrmin
        ' Called last, once both the config and the limits are in place.
        frmMain.ToolStripStatusLabel1_change()

        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closes leaving My.Settings and frmMain untouched.
        Me.Close()
    End Sub
End Class
