Public Class frmRealTimeViewer
End Class
