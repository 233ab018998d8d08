<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControl
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.lblAddr = New System.Windows.Forms.Label()
        Me.cmbAddr = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.lblVolt = New System.Windows.Forms.Label()
        Me.nudVolt = New System.Windows.Forms.NumericUpDown()
        Me.lblCurr = New System.Windows.Forms.Label()
        Me.nudCurr = New System.Windows.Forms.NumericUpDown()
        Me.lblOvp = New System.Windows.Forms.Label()
        Me.txtOvp = New System.Windows.Forms.TextBox()
        Me.lblOcp = New System.Windows.Forms.Label()
        Me.txtOcp = New System.Windows.Forms.TextBox()
        Me.btnOutOn = New System.Windows.Forms.Button()
        Me.btnOutOff = New System.Windows.Forms.Button()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.btnAlmCle = New System.Windows.Forms.Button()
        Me.grpStop = New System.Windows.Forms.GroupBox()
        Me.lblElapsedTime = New System.Windows.Forms.Label()
        Me.txtElapsedTime = New System.Windows.Forms.TextBox()
        Me.lblCurrUp = New System.Windows.Forms.Label()
        Me.txtCurrUp = New System.Windows.Forms.TextBox()
        Me.lblVoltUp = New System.Windows.Forms.Label()
        Me.txtVoltUp = New System.Windows.Forms.TextBox()
        Me.lblVoltLo = New System.Windows.Forms.Label()
        Me.txtVoltLo = New System.Windows.Forms.TextBox()
        Me.grpProg = New System.Windows.Forms.GroupBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colVolt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCurr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTime = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCtrl = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.lblPrgLoop = New System.Windows.Forms.Label()
        Me.txtPrgLoop = New System.Windows.Forms.TextBox()
        Me.lblPrgMode = New System.Windows.Forms.Label()
        Me.cmbPrgMode = New System.Windows.Forms.ComboBox()
        Me.chkProgStop = New System.Windows.Forms.CheckBox()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.btnPause = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.grpOutput.SuspendLayout()
        CType(Me.nudVolt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCurr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpStop.SuspendLayout()
        Me.grpProg.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpOutput
        '
        Me.grpOutput.Controls.Add(Me.lblAddr)
        Me.grpOutput.Controls.Add(Me.cmbAddr)
        Me.grpOutput.Controls.Add(Me.CheckBox1)
        Me.grpOutput.Controls.Add(Me.lblVolt)
        Me.grpOutput.Controls.Add(Me.nudVolt)
        Me.grpOutput.Controls.Add(Me.lblCurr)
        Me.grpOutput.Controls.Add(Me.nudCurr)
        Me.grpOutput.Controls.Add(Me.lblOvp)
        Me.grpOutput.Controls.Add(Me.txtOvp)
        Me.grpOutput.Controls.Add(Me.lblOcp)
        Me.grpOutput.Controls.Add(Me.txtOcp)
        Me.grpOutput.Controls.Add(Me.btnOutOn)
        Me.grpOutput.Controls.Add(Me.btnOutOff)
        Me.grpOutput.Controls.Add(Me.lblOutput)
        Me.grpOutput.Controls.Add(Me.btnAlmCle)
        Me.grpOutput.Location = New System.Drawing.Point(6, 4)
        Me.grpOutput.Name = "grpOutput"
        Me.grpOutput.Size = New System.Drawing.Size(388, 148)
        Me.grpOutput.TabIndex = 0
        Me.grpOutput.TabStop = False
        Me.grpOutput.Text = "出力設定"
        '
        'lblAddr
        '
        Me.lblAddr.AutoSize = True
        Me.lblAddr.Location = New System.Drawing.Point(10, 22)
        Me.lblAddr.Name = "lblAddr"
        Me.lblAddr.Text = "アドレス"
        '
        'cmbAddr
        '
        Me.cmbAddr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAddr.Enabled = False
        Me.cmbAddr.Location = New System.Drawing.Point(80, 18)
        Me.cmbAddr.Name = "cmbAddr"
        Me.cmbAddr.Size = New System.Drawing.Size(60, 20)
        Me.cmbAddr.TabIndex = 0
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(200, 20)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "全アドレス一括出力"
        '
        'lblVolt
        '
        Me.lblVolt.AutoSize = True
        Me.lblVolt.Location = New System.Drawing.Point(10, 50)
        Me.lblVolt.Name = "lblVolt"
        Me.lblVolt.Text = "電圧[V]"
        '
        'nudVolt
        '
        Me.nudVolt.Location = New System.Drawing.Point(80, 46)
        Me.nudVolt.Maximum = 99999D
        Me.nudVolt.Name = "nudVolt"
        Me.nudVolt.Size = New System.Drawing.Size(100, 19)
        Me.nudVolt.TabIndex = 2
        '
        'lblCurr
        '
        Me.lblCurr.AutoSize = True
        Me.lblCurr.Location = New System.Drawing.Point(200, 50)
        Me.lblCurr.Name = "lblCurr"
        Me.lblCurr.Text = "電流[A]"
        '
        'nudCurr
        '
        Me.nudCurr.Location = New System.Drawing.Point(270, 46)
        Me.nudCurr.Maximum = 99999D
        Me.nudCurr.Name = "nudCurr"
        Me.nudCurr.Size = New System.Drawing.Size(100, 19)
        Me.nudCurr.TabIndex = 3
        '
        'lblOvp
        '
        Me.lblOvp.AutoSize = True
        Me.lblOvp.Location = New System.Drawing.Point(10, 78)
        Me.lblOvp.Name = "lblOvp"
        Me.lblOvp.Text = "OVP[V]"
        '
        'txtOvp
        '
        Me.txtOvp.Location = New System.Drawing.Point(80, 74)
        Me.txtOvp.Name = "txtOvp"
        Me.txtOvp.Size = New System.Drawing.Size(100, 19)
        Me.txtOvp.TabIndex = 4
        Me.txtOvp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblOcp
        '
        Me.lblOcp.AutoSize = True
        Me.lblOcp.Location = New System.Drawing.Point(200, 78)
        Me.lblOcp.Name = "lblOcp"
        Me.lblOcp.Text = "OCP[A]"
        '
        'txtOcp
        '
        Me.txtOcp.Location = New System.Drawing.Point(270, 74)
        Me.txtOcp.Name = "txtOcp"
        Me.txtOcp.Size = New System.Drawing.Size(100, 19)
        Me.txtOcp.TabIndex = 5
        Me.txtOcp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnOutOn
        '
        Me.btnOutOn.Location = New System.Drawing.Point(10, 104)
        Me.btnOutOn.Name = "btnOutOn"
        Me.btnOutOn.Size = New System.Drawing.Size(84, 32)
        Me.btnOutOn.TabIndex = 6
        Me.btnOutOn.Text = "OUT ON"
        '
        'btnOutOff
        '
        Me.btnOutOff.Location = New System.Drawing.Point(100, 104)
        Me.btnOutOff.Name = "btnOutOff"
        Me.btnOutOff.Size = New System.Drawing.Size(84, 32)
        Me.btnOutOff.TabIndex = 7
        Me.btnOutOff.Text = "OUT OFF"
        '
        'lblOutput
        '
        Me.lblOutput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOutput.Location = New System.Drawing.Point(192, 104)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(84, 32)
        Me.lblOutput.Text = "OUT OFF"
        Me.lblOutput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAlmCle
        '
        Me.btnAlmCle.Location = New System.Drawing.Point(286, 104)
        Me.btnAlmCle.Name = "btnAlmCle"
        Me.btnAlmCle.Size = New System.Drawing.Size(90, 32)
        Me.btnAlmCle.TabIndex = 8
        Me.btnAlmCle.Text = "アラーム解除"
        '
        'grpStop
        '
        Me.grpStop.Controls.Add(Me.lblElapsedTime)
        Me.grpStop.Controls.Add(Me.txtElapsedTime)
        Me.grpStop.Controls.Add(Me.lblCurrUp)
        Me.grpStop.Controls.Add(Me.txtCurrUp)
        Me.grpStop.Controls.Add(Me.lblVoltUp)
        Me.grpStop.Controls.Add(Me.txtVoltUp)
        Me.grpStop.Controls.Add(Me.lblVoltLo)
        Me.grpStop.Controls.Add(Me.txtVoltLo)
        Me.grpStop.Location = New System.Drawing.Point(6, 156)
        Me.grpStop.Name = "grpStop"
        Me.grpStop.Size = New System.Drawing.Size(388, 78)
        Me.grpStop.TabIndex = 1
        Me.grpStop.TabStop = False
        Me.grpStop.Text = "停止条件 (空欄は無効)"
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.Location = New System.Drawing.Point(10, 22)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Text = "最大実行時間"
        '
        'txtElapsedTime
        '
        Me.txtElapsedTime.Location = New System.Drawing.Point(96, 18)
        Me.txtElapsedTime.Name = "txtElapsedTime"
        Me.txtElapsedTime.Size = New System.Drawing.Size(84, 19)
        Me.txtElapsedTime.TabIndex = 0
        Me.txtElapsedTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblCurrUp
        '
        Me.lblCurrUp.AutoSize = True
        Me.lblCurrUp.Location = New System.Drawing.Point(200, 22)
        Me.lblCurrUp.Name = "lblCurrUp"
        Me.lblCurrUp.Text = "電流上限[A]"
        '
        'txtCurrUp
        '
        Me.txtCurrUp.Location = New System.Drawing.Point(286, 18)
        Me.txtCurrUp.Name = "txtCurrUp"
        Me.txtCurrUp.Size = New System.Drawing.Size(84, 19)
        Me.txtCurrUp.TabIndex = 1
        Me.txtCurrUp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblVoltUp
        '
        Me.lblVoltUp.AutoSize = True
        Me.lblVoltUp.Location = New System.Drawing.Point(10, 50)
        Me.lblVoltUp.Name = "lblVoltUp"
        Me.lblVoltUp.Text = "電圧上限[V]"
        '
        'txtVoltUp
        '
        Me.txtVoltUp.Location = New System.Drawing.Point(96, 46)
        Me.txtVoltUp.Name = "txtVoltUp"
        Me.txtVoltUp.Size = New System.Drawing.Size(84, 19)
        Me.txtVoltUp.TabIndex = 2
        Me.txtVoltUp.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblVoltLo
        '
        Me.lblVoltLo.AutoSize = True
        Me.lblVoltLo.Location = New System.Drawing.Point(200, 50)
        Me.lblVoltLo.Name = "lblVoltLo"
        Me.lblVoltLo.Text = "電圧下限[V]"
        '
        'txtVoltLo
        '
        Me.txtVoltLo.Location = New System.Drawing.Point(286, 46)
        Me.txtVoltLo.Name = "txtVoltLo"
        Me.txtVoltLo.Size = New System.Drawing.Size(84, 19)
        Me.txtVoltLo.TabIndex = 3
        Me.txtVoltLo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpProg
        '
        Me.grpProg.Controls.Add(Me.DataGridView1)
        Me.grpProg.Controls.Add(Me.lblPrgLoop)
        Me.grpProg.Controls.Add(Me.txtPrgLoop)
        Me.grpProg.Controls.Add(Me.lblPrgMode)
        Me.grpProg.Controls.Add(Me.cmbPrgMode)
        Me.grpProg.Controls.Add(Me.chkProgStop)
        Me.grpProg.Controls.Add(Me.btnStart)
        Me.grpProg.Controls.Add(Me.btnPause)
        Me.grpProg.Controls.Add(Me.btnStop)
        Me.grpProg.Location = New System.Drawing.Point(6, 238)
        Me.grpProg.Name = "grpProg"
        Me.grpProg.Size = New System.Drawing.Size(388, 384)
        Me.grpProg.TabIndex = 2
        Me.grpProg.TabStop = False
        Me.grpProg.Text = "プログラム"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colVolt, Me.colCurr, Me.colTime, Me.colCtrl})
        Me.DataGridView1.Location = New System.Drawing.Point(10, 18)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 30
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(366, 262)
        Me.DataGridView1.TabIndex = 0
        Me.DataGridView1.VirtualMode = True
        '
        'colVolt
        '
        Me.colVolt.HeaderText = "電圧[V]"
        Me.colVolt.Name = "colVolt"
        Me.colVolt.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colVolt.Width = 75
        '
        'colCurr
        '
        Me.colCurr.HeaderText = "電流[A]"
        Me.colCurr.Name = "colCurr"
        Me.colCurr.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colCurr.Width = 75
        '
        'colTime
        '
        Me.colTime.HeaderText = "時間[s]"
        Me.colTime.Name = "colTime"
        Me.colTime.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colTime.Width = 70
        '
        'colCtrl
        '
        Me.colCtrl.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colCtrl.HeaderText = "制御"
        Me.colCtrl.Items.AddRange(New Object() {"ステップ", "スイープ", "OUT OFF"})
        Me.colCtrl.Name = "colCtrl"
        Me.colCtrl.Width = 95
        '
        'lblPrgLoop
        '
        Me.lblPrgLoop.AutoSize = True
        Me.lblPrgLoop.Location = New System.Drawing.Point(10, 292)
        Me.lblPrgLoop.Name = "lblPrgLoop"
        Me.lblPrgLoop.Text = "繰り返し回数 (0:無限)"
        '
        'txtPrgLoop
        '
        Me.txtPrgLoop.Location = New System.Drawing.Point(130, 288)
        Me.txtPrgLoop.Name = "txtPrgLoop"
        Me.txtPrgLoop.Size = New System.Drawing.Size(50, 19)
        Me.txtPrgLoop.Tag = "1"
        Me.txtPrgLoop.TabIndex = 1
        Me.txtPrgLoop.Text = "1"
        Me.txtPrgLoop.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPrgMode
        '
        Me.lblPrgMode.AutoSize = True
        Me.lblPrgMode.Location = New System.Drawing.Point(200, 292)
        Me.lblPrgMode.Name = "lblPrgMode"
        Me.lblPrgMode.Text = "モード"
        '
        'cmbPrgMode
        '
        Me.cmbPrgMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPrgMode.Items.AddRange(New Object() {"CV", "CC"})
        Me.cmbPrgMode.Location = New System.Drawing.Point(270, 288)
        Me.cmbPrgMode.Name = "cmbPrgMode"
        Me.cmbPrgMode.Size = New System.Drawing.Size(100, 20)
        Me.cmbPrgMode.TabIndex = 2
        '
        'chkProgStop
        '
        Me.chkProgStop.AutoSize = True
        Me.chkProgStop.Location = New System.Drawing.Point(10, 316)
        Me.chkProgStop.Name = "chkProgStop"
        Me.chkProgStop.TabIndex = 3
        Me.chkProgStop.Text = "プログラム終了時に OUT OFF"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(10, 342)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(116, 32)
        Me.btnStart.TabIndex = 4
        Me.btnStart.Text = "スタート"
        '
        'btnPause
        '
        Me.btnPause.Enabled = False
        Me.btnPause.Location = New System.Drawing.Point(136, 342)
        Me.btnPause.Name = "btnPause"
        Me.btnPause.Size = New System.Drawing.Size(116, 32)
        Me.btnPause.TabIndex = 5
        Me.btnPause.Text = "一時停止"
        '
        'btnStop
        '
        Me.btnStop.Enabled = False
        Me.btnStop.Location = New System.Drawing.Point(262, 342)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(116, 32)
        Me.btnStop.TabIndex = 6
        Me.btnStop.Text = "ストップ"
        '
        'frmControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 628)
        Me.Controls.Add(Me.grpOutput)
        Me.Controls.Add(Me.grpStop)
        Me.Controls.Add(Me.grpProg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmControl"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "コントロール"
        Me.grpOutput.ResumeLayout(False)
        Me.grpOutput.PerformLayout()
        CType(Me.nudVolt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCurr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpStop.ResumeLayout(False)
        Me.grpStop.PerformLayout()
        Me.grpProg.ResumeLayout(False)
        Me.grpProg.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpOutput As System.Windows.Forms.GroupBox
    Friend WithEvents lblAddr As System.Windows.Forms.Label
    Friend WithEvents cmbAddr As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblVolt As System.Windows.Forms.Label
    Friend WithEvents nudVolt As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblCurr As System.Windows.Forms.Label
    Friend WithEvents nudCurr As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblOvp As System.Windows.Forms.Label
    Friend WithEvents txtOvp As System.Windows.Forms.TextBox
    Friend WithEvents lblOcp As System.Windows.Forms.Label
    Friend WithEvents txtOcp As System.Windows.Forms.TextBox
    Friend WithEvents btnOutOn As System.Windows.Forms.Button
    Friend WithEvents btnOutOff As System.Windows.Forms.Button
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents btnAlmCle As System.Windows.Forms.Button
    Friend WithEvents grpStop As System.Windows.Forms.GroupBox
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label
    Friend WithEvents txtElapsedTime As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrUp As System.Windows.Forms.Label
    Friend WithEvents txtCurrUp As System.Windows.Forms.TextBox
    Friend WithEvents lblVoltUp As System.Windows.Forms.Label
    Friend WithEvents txtVoltUp As System.Windows.Forms.TextBox
    Friend WithEvents lblVoltLo As System.Windows.Forms.Label
    Friend WithEvents txtVoltLo As System.Windows.Forms.TextBox
    Friend WithEvents grpProg As System.Windows.Forms.GroupBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents colVolt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCurr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCtrl As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents lblPrgLoop As System.Windows.Forms.Label
    Friend WithEvents txtPrgLoop As System.Windows.Forms.TextBox
    Friend WithEvents lblPrgMode As System.Windows.Forms.Label
    Friend WithEvents cmbPrgMode As System.Windows.Forms.ComboBox
    Friend WithEvents chkProgStop As System.Windows.Forms.CheckBox
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnPause As System.Windows.Forms.Button
    Friend WithEvents btnStop As System.Windows.Forms.Button
End Class
