' "Update list of aggregators" against the remote-sites stand-in, which the subscriber reaches
' through the default proxy (http_proxy).
<Collection("RSSSubscribe windows")>
Public Class AggregatorListTests

    <Fact>
    Public Sub UpdateListOfAggregatorsSavesTheListAndFillsTheDropDown()
        Dim remoteSites As Sockets.TcpListener = Global.RemoteSites.Server.Start(0)
        Environment.SetEnvironmentVariable("http_proxy", "http://127.0.0.1:" & CType(remoteSites.LocalEndpoint, IPEndPoint).Port)
        Try
            Using ui As New Ui
                ui.Start("FEED", "feed://127.0.0.1:9/a.xml")
                Ui.Click("^Update list of aggregators$")
                ' The box of the outcome; only success saves the list.
                Assert.NotEqual("", Ui.Window("^WELTENOR RSS Subscriber$"))
                Ui.Click("^OK$")

                Dim saved() As String = Directory.GetFiles(ui.Home, "AggregatorList.xml", SearchOption.AllDirectories)
                Assert.Contains("<name>Example news portal</name>", File.ReadAllText(saved.Single()))
                ' The shipped list has one aggregator; the third below the prompt is only in the new list.
                Ui.Click("^Select an aggregator$")
                Process.Start("xdotool", "key --delay 200 Down Down Down Down").WaitForExit()
                Assert.NotEqual("", Ui.Window("^Example news portal$", 5))
            End Using
        Finally
            Environment.SetEnvironmentVariable("http_proxy", Nothing)
            remoteSites.Stop()
        End Try
    End Sub

End Class
