<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRealTimeViewer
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
        Me.components = New System.ComponentModel.Container()
        Me.tmrRealTime = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'tmrRealTime
        '
        Me.tmrRealTime.Interval = 200
        '
        'frmRealTimeViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.DoubleBuffered = True
        Me.Name = "frmRealTimeViewer"
        Me.ResizeRedraw = True
        Me.Text = "リアルタイムビューア"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrRealTime As System.Windows.Forms.Timer
End Class
