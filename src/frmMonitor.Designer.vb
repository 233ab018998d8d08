<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMonitor
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblStat = New System.Windows.Forms.Label()
        Me.lblVolt = New System.Windows.Forms.Label()
        Me.lblCurr = New System.Windows.Forms.Label()
        Me.lblPow = New System.Windows.Forms.Label()
        Me.lblMode = New System.Windows.Forms.Label()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.lblAlarm = New System.Windows.Forms.Label()
        Me.lblProg = New System.Windows.Forms.Label()
        Me.lblElapsedTime = New System.Windows.Forms.Label()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.SuspendLayout()
        '
        'lblStat
        '
        Me.lblStat.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblStat.Location = New System.Drawing.Point(8, 8)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(150, 22)
        Me.lblStat.Text = "停止中"
        '
        'lblVolt
        '
        Me.lblVolt.BackColor = System.Drawing.Color.Black
        Me.lblVolt.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblVolt.ForeColor = System.Drawing.Color.Lime
        Me.lblVolt.Location = New System.Drawing.Point(8, 36)
        Me.lblVolt.Name = "lblVolt"
        Me.lblVolt.Size = New System.Drawing.Size(300, 40)
        Me.lblVolt.Text = "0.00 V"
        Me.lblVolt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCurr
        '
        Me.lblCurr.BackColor = System.Drawing.Color.Black
        Me.lblCurr.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblCurr.ForeColor = System.Drawing.Color.Lime
        Me.lblCurr.Location = New System.Drawing.Point(8, 80)
        Me.lblCurr.Name = "lblCurr"
        Me.lblCurr.Size = New System.Drawing.Size(300, 40)
        Me.lblCurr.Text = "0.000 A"
        Me.lblCurr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPow
        '
        Me.lblPow.BackColor = System.Drawing.Color.Black
        Me.lblPow.Font = New System.Drawing.Font("MS UI Gothic", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblPow.ForeColor = System.Drawing.Color.Lime
        Me.lblPow.Location = New System.Drawing.Point(8, 124)
        Me.lblPow.Name = "lblPow"
        Me.lblPow.Size = New System.Drawing.Size(300, 40)
        Me.lblPow.Text = "0.00 W"
        Me.lblPow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMode
        '
        Me.lblMode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMode.Location = New System.Drawing.Point(8, 172)
        Me.lblMode.Name = "lblMode"
        Me.lblMode.Size = New System.Drawing.Size(60, 20)
        Me.lblMode.Text = "--"
        Me.lblMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblOutput
        '
        Me.lblOutput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOutput.Location = New System.Drawing.Point(74, 172)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(80, 20)
        Me.lblOutput.Text = "OUT OFF"
        Me.lblOutput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAlarm
        '
        Me.lblAlarm.ForeColor = System.Drawing.Color.Red
        Me.lblAlarm.Location = New System.Drawing.Point(160, 172)
        Me.lblAlarm.Name = "lblAlarm"
        Me.lblAlarm.Size = New System.Drawing.Size(148, 20)
        Me.lblAlarm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblProg
        '
        Me.lblProg.Location = New System.Drawing.Point(8, 200)
        Me.lblProg.Name = "lblProg"
        Me.lblProg.Size = New System.Drawing.Size(160, 20)
        Me.lblProg.Text = "行: --  ループ: --"
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.Location = New System.Drawing.Point(168, 200)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(140, 20)
        Me.lblElapsedTime.Text = "経過時間 00:00:00"
        Me.lblElapsedTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rtbLog
        '
        Me.rtbLog.Location = New System.Drawing.Point(8, 226)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.ReadOnly = True
        Me.rtbLog.Size = New System.Drawing.Size(300, 120)
        Me.rtbLog.Text = ""
        '
        'frmMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(316, 354)
        Me.Controls.Add(Me.lblStat)
        Me.Controls.Add(Me.lblVolt)
        Me.Controls.Add(Me.lblCurr)
        Me.Controls.Add(Me.lblPow)
        Me.Controls.Add(Me.lblMode)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.lblAlarm)
        Me.Controls.Add(Me.lblProg)
        Me.Controls.Add(Me.lblElapsedTime)
        Me.Controls.Add(Me.rtbLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMonitor"
        Me.Text = "モニター"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblStat As System.Windows.Forms.Label
    Friend WithEvents lblVolt As System.Windows.Forms.Label
    Friend WithEvents lblCurr As System.Windows.Forms.Label
    Friend WithEvents lblPow As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents lblAlarm As System.Windows.Forms.Label
    Friend WithEvents lblProg As System.Windows.Forms.Label
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label
    Friend WithEvents rtbLog As System.Windows.Forms.RichTextBox
End Class
