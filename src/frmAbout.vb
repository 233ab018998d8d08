''' <summary>
''' Shows the application's product name and version, read from the assembly info when the form
''' loads, and closes on OK.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblProductName.Text = My.Application.Info.ProductName
        lblVersion.Text = "バージョン " & My.Application.Info.Version.ToString
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
