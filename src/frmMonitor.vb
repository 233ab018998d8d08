Public Class frmMonitor
    Public Sub MonitorRenewal(ByVal appStat As frmMain.AppStateNum, ByVal psp As frmMain.PowerSupplyProperty, ByVal pm As frmMain.ProgramManage, ByVal sw As Stopwatch)
    End Sub
    Public Sub AddLog(ByVal text As String, ByVal color As Color)
    End Sub
    Public Sub DefaultLocation()
    End Sub
End Class
