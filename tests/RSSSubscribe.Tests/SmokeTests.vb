Public Class SmokeTests
    <Fact>
    Public Sub VersionIsSet()
        Assert.Equal("1.7", RSSSubscribe.Module1.versionNumber)
    End Sub
End Class
