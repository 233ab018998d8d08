''' <summary>
''' A form class that adds no members or event handlers to its base.
''' </summary>
Public Class frmFunction
End Class
