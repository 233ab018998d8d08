<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInterface = New System.Windows.Forms.Label()
        Me.lblComName = New System.Windows.Forms.Label()
        Me.lblComRate = New System.Windows.Forms.Label()
        Me.lblComParity = New System.Windows.Forms.Label()
        Me.lblHostIp = New System.Windows.Forms.Label()
        Me.lblHostPort = New System.Windows.Forms.Label()
        Me.cmbInterface = New System.Windows.Forms.ComboBox()
        Me.cmbComName = New System.Windows.Forms.ComboBox()
        Me.cmbComRate = New System.Windows.Forms.ComboBox()
        Me.cmbComParity = New System.Windows.Forms.ComboBox()
        Me.txtHostIp = New System.Windows.Forms.TextBox()
        Me.txtHostPort = New System.Windows.Forms.TextBox()
        Me.chkFileSave = New System.Windows.Forms.CheckBox()
        Me.lblFilePath = New System.Windows.Forms.Label()
        Me.lblSampSec = New System.Windows.Forms.Label()
        Me.txtFilePath = New System.Windows.Forms.TextBox()
        Me.btnFilePath = New System.Windows.Forms.Button()
        Me.txtSampSec = New System.Windows.Forms.TextBox()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.chkSoftVoltLim = New System.Windows.Forms.CheckBox()
        Me.txtSoftVoltmin = New System.Windows.Forms.TextBox()
        Me.txtSoftVoltMAX = New System.Windows.Forms.TextBox()
        Me.chkSoftCurrLim = New System.Windows.Forms.CheckBox()
        Me.txtSoftCurrmin = New System.Windows.Forms.TextBox()
        Me.txtSoftCurrMAX = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblInterface
        '
        Me.lblInterface.AutoSize = True
        Me.lblInterface.Location = New System.Drawing.Point(12, 18)
        Me.lblInterface.Text = "インターフェース"
        '
        'lblComName
        '
        Me.lblComName.AutoSize = True
        Me.lblComName.Location = New System.Drawing.Point(12, 45)
        Me.lblComName.Text = "COMポート"
        '
        'lblComRate
        '
        Me.lblComRate.AutoSize = True
        Me.lblComRate.Location = New System.Drawing.Point(12, 72)
        Me.lblComRate.Text = "ボーレート"
        '
        'lblComParity
        '
        Me.lblComParity.AutoSize = True
        Me.lblComParity.Location = New System.Drawing.Point(12, 99)
        Me.lblComParity.Text = "パリティ"
        '
        'lblHostIp
        '
        Me.lblHostIp.AutoSize = True
        Me.lblHostIp.Location = New System.Drawing.Point(12, 126)
        Me.lblHostIp.Text = "IPアドレス"
        '
        'lblHostPort
        '
        Me.lblHostPort.AutoSize = True
        Me.lblHostPort.Location = New System.Drawing.Point(12, 153)
        Me.lblHostPort.Text = "ポート番号"
        '
        'cmbInterface
        '
        Me.cmbInterface.Location = New System.Drawing.Point(130, 15)
        Me.cmbInterface.Size = New System.Drawing.Size(120, 20)
        Me.cmbInterface.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbInterface.Items.AddRange(New Object() {"RS-232C", "TCP/IP"})
        '
        'cmbComName
        '
        Me.cmbComName.Location = New System.Drawing.Point(130, 42)
        Me.cmbComName.Size = New System.Drawing.Size(120, 20)
        '
        'cmbComRate
        '
        Me.cmbComRate.Location = New System.Drawing.Point(130, 69)
        Me.cmbComRate.Size = New System.Drawing.Size(120, 20)
        Me.cmbComRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComRate.Items.AddRange(New Object() {"2400", "9600", "38400"})
        '
        'cmbComParity
        '
        Me.cmbComParity.Location = New System.Drawing.Point(130, 96)
        Me.cmbComParity.Size = New System.Drawing.Size(120, 20)
        Me.cmbComParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComParity.Items.AddRange(New Object() {"なし", "奇数", "偶数"})
        '
        'txtHostIp
        '
        Me.txtHostIp.Location = New System.Drawing.Point(130, 123)
        Me.txtHostIp.Size = New System.Drawing.Size(120, 19)
        '
        'txtHostPort
        '
        Me.txtHostPort.Location = New System.Drawing.Point(130, 150)
        Me.txtHostPort.Size = New System.Drawing.Size(120, 19)
        '
        'chkFileSave
        '
        Me.chkFileSave.AutoSize = True
        Me.chkFileSave.Location = New System.Drawing.Point(14, 178)
        Me.chkFileSave.Text = "ログを保存する"
        '
        'lblFilePath
        '
        Me.lblFilePath.AutoSize = True
        Me.lblFilePath.Location = New System.Drawing.Point(12, 207)
        Me.lblFilePath.Text = "保存フォルダ"
        '
        'lblSampSec
        '
        Me.lblSampSec.AutoSize = True
        Me.lblSampSec.Location = New System.Drawing.Point(12, 234)
        Me.lblSampSec.Text = "サンプリング(秒)"
        '
        'txtFilePath
        '
        Me.txtFilePath.Location = New System.Drawing.Point(130, 204)
        Me.txtFilePath.Size = New System.Drawing.Size(230, 19)
        '
        'btnFilePath
        '
        Me.btnFilePath.Location = New System.Drawing.Point(366, 202)
        Me.btnFilePath.Size = New System.Drawing.Size(40, 23)
        Me.btnFilePath.Text = "..."
        '
        'txtSampSec
        '
        Me.txtSampSec.Location = New System.Drawing.Point(130, 231)
        Me.txtSampSec.Size = New System.Drawing.Size(120, 19)
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(130, 260)
        Me.lblMin.Text = "下限"
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(220, 260)
        Me.lblMax.Text = "上限"
        '
        'chkSoftVoltLim
        '
        Me.chkSoftVoltLim.AutoSize = True
        Me.chkSoftVoltLim.Location = New System.Drawing.Point(14, 280)
        Me.chkSoftVoltLim.Text = "電圧リミット(V)"
        '
        'txtSoftVoltmin
        '
        Me.txtSoftVoltmin.Location = New System.Drawing.Point(130, 278)
        Me.txtSoftVoltmin.Size = New System.Drawing.Size(80, 19)
        '
        'txtSoftVoltMAX
        '
        Me.txtSoftVoltMAX.Location = New System.Drawing.Point(220, 278)
        Me.txtSoftVoltMAX.Size = New System.Drawing.Size(80, 19)
        '
        'chkSoftCurrLim
        '
        Me.chkSoftCurrLim.AutoSize = True
        Me.chkSoftCurrLim.Location = New System.Drawing.Point(14, 307)
        Me.chkSoftCurrLim.Text = "電流リミット(A)"
        '
        'txtSoftCurrmin
        '
        Me.txtSoftCurrmin.Location = New System.Drawing.Point(130, 305)
        Me.txtSoftCurrmin.Size = New System.Drawing.Size(80, 19)
        '
        'txtSoftCurrMAX
        '
        Me.txtSoftCurrMAX.Location = New System.Drawing.Point(220, 305)
        Me.txtSoftCurrMAX.Size = New System.Drawing.Size(80, 19)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(250, 340)
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(331, 340)
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.Text = "キャンセル"
        '
        'frmConfig
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(418, 375)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblInterface, Me.lblComName, Me.lblComRate, Me.lblComParity, Me.lblHostIp, Me.lblHostPort, Me.cmbInterface, Me.cmbComName, Me.cmbComRate, Me.cmbComParity, Me.txtHostIp, Me.txtHostPort, Me.chkFileSave, Me.lblFilePath, Me.lblSampSec, Me.txtFilePath, Me.btnFilePath, Me.txtSampSec, Me.lblMin, Me.lblMax, Me.chkSoftVoltLim, Me.txtSoftVoltmin, Me.txtSoftVoltMAX, Me.chkSoftCurrLim, Me.txtSoftCurrmin, Me.txtSoftCurrMAX, Me.btnOK, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.Text = "環境設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInterface As System.Windows.Forms.Label
    Friend WithEvents lblComName As System.Windows.Forms.Label
    Friend WithEvents lblComRate As System.Windows.Forms.Label
    Friend WithEvents lblComParity As System.Windows.Forms.Label
    Friend WithEvents lblHostIp As System.Windows.Forms.Label
    Friend WithEvents lblHostPort As System.Windows.Forms.Label
    Friend WithEvents cmbInterface As System.Windows.Forms.ComboBox
    Friend WithEvents cmbComName As System.Windows.Forms.ComboBox
    Friend WithEvents cmbComRate As System.Windows.Forms.ComboBox
    Friend WithEvents cmbComParity As System.Windows.Forms.ComboBox
    Friend WithEvents txtHostIp As System.Windows.Forms.TextBox
    Friend WithEvents txtHostPort As System.Windows.Forms.TextBox
    Friend WithEvents chkFileSave As System.Windows.Forms.CheckBox
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents lblSampSec As System.Windows.Forms.Label
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents btnFilePath As System.Windows.Forms.Button
    Friend WithEvents txtSampSec As System.Windows.Forms.TextBox
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents chkSoftVoltLim As System.Windows.Forms.CheckBox
    Friend WithEvents txtSoftVoltmin As System.Windows.Forms.TextBox
    Friend WithEvents txtSoftVoltMAX As System.Windows.Forms.TextBox
    Friend WithEvents chkSoftCurrLim As System.Windows.Forms.CheckBox
    Friend WithEvents txtSoftCurrmin As System.Windows.Forms.TextBox
    Friend WithEvents txtSoftCurrMAX As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
