Public Class frmLicenseKey

    ''' <summary>
    ''' Passes only a key issued for this machine: frmMain's Decrypt of it gives this machine's
    ''' system volume name. Decrypt gives "0" for anything it cannot read, a name GetHddLabel never
    ''' returns.
    ''' </summary>
    Public Function KeyCheck(ByVal key As String) As Boolean
        Return (frmMain.Decrypt(key) = GetHddLabel())
    End Function

    ''' <summary>
    ''' The label of the volume holding the system folder. An unlabelled volume (or one labelled
    ''' "0") is named by its root instead, e.g. "C:\". Mono names no system folder; there the
    ''' system volume is "/".
    ''' </summary>
    Public Function GetHddLabel() As String
        Dim strSysDir As String = Environment.SystemDirectory

        If strSysDir = "" Then strSysDir = "/"

        Dim diSysDrive As New IO.DriveInfo(IO.Path.GetPathRoot(strSysDir))

        If (diSysDrive.VolumeLabel = "") Or (diSysDrive.VolumeLabel = "0") Then
            Return diSysDrive.Name
        End If
        Return diSysDrive.VolumeLabel
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim cp As frmMain.ConfigParam = Nothing

        If Not KeyCheck(txtLicenseKey.Text) Then
            MessageBox.Show("ライセンスキーが正しくありません。" & vbCrLf & "入力内容をご確認ください。", Me.GetType.Assembly.GetName.Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        My.Settings.LicenseKey = txtLicenseKey.Text
        My.Settings.Label = GetHddLabel()
        My.Settings.Build = DateTime.Now.ToString("yyyy/MM/dd")
        My.Settings.Save()

        ' frmMain holds the key as frmMain_Load reads it; its close guard looks at it.
        frmMain.GetConfig(cp)
        cp.strLicenseKey = My.Settings.LicenseKey
        cp.strHddLabel = My.Settings.Label
        cp.strInstDate = My.Settings.Build
        frmMain.SetConfig(cp)

        Me.Close()
        frmMain.InitializeSequence()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        frmMain.Close()
    End Sub
End Class
