''' <summary>
''' Checks that a first start opens the licence-key window and no other.
''' </summary>
<Collection("App")>
Public Class StartTests
    Private ReadOnly app As AppFixture

    Public Sub New(ByVal fixture As AppFixture)
        app = fixture
    End Sub

    <Fact>
    Public Sub FirstStartShowsOnlyTheLicenceWindow()
        Assert.Equal({"frmLicenseKey"}, app.StartWindows.ToArray())
    End Sub
End Class
