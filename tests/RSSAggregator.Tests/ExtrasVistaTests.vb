Imports RSSAggregator

''' <summary>The one-time Vista question at start (the OS version here is 6 or more).</summary>
<Collection("Aggregator")>
Public Class ExtrasVistaTests
    Implements IDisposable

    Private asked As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
    End Sub

    ''' <summary>Clicks the button (Exit when Nothing) on the question, and Yes and OK in the boxes after it.</summary>
    Private Function Answer(ByVal button As Func(Of frmVistaUpgrade, Button)) As Action(Of Form)
        asked = False
        Return Sub(shown)
                   If TypeOf shown Is frmVistaUpgrade AndAlso shown.Visible AndAlso Not asked Then
                       asked = True
                       ' Clicked after this tick, so that the ticks go on inside the boxes it opens.
                       shown.BeginInvoke(New Action(AddressOf If(button, Function(vista) vista.btnExit)(CType(shown, frmVistaUpgrade)).PerformClick))
                   ElseIf shown.Text = "Are you sure?" Then
                       shown.DialogResult = DialogResult.Yes
                   ElseIf shown.Text = "All done" Then
                       shown.DialogResult = DialogResult.OK
                   End If
               End Sub
    End Function

    <Fact>
    Public Sub ApplySetsTheVistaStylesAndTheQuestionIsNotAskedAgain()
        Aggregator.WhileAnswering(Answer(Function(vista) vista.btnApply), Sub() Aggregator.Start("<DisableDoubleRunningCheck />"))

        Assert.True(asked)
        With xmlSettings.DocumentElement
            Assert.Equal("Segoe UI|11|&H3B3B3B|85|25", String.Join("|", {"NormalAlert/Font", "NormalAlert/FontSize", "NormalAlert/WindowColour", "NormalAlert/Opacity", "AlertMargin"}.Select(Function(name) .SelectSingleNode(name).InnerText)))
            Assert.NotNull(.SelectSingleNode("AlreadyAskedAboutVista"))
        End With
        SaveSettings()
        ExtrasRestart.Restart(Answer(Nothing))
        Assert.False(asked)
        Assert.True(initForm.NotifyIcon.Visible)
    End Sub

    <Fact>
    Public Sub LeaveKeepsTheStylesAndMarksTheQuestionAsked()
        Aggregator.WhileAnswering(Answer(Function(vista) vista.btnLeave), Sub() Aggregator.Start("<DisableDoubleRunningCheck />"))

        Assert.True(asked)
        Assert.Equal("Arial", xmlSettings.DocumentElement.SelectSingleNode("NormalAlert/Font").InnerText)
        Assert.NotNull(xmlSettings.DocumentElement.SelectSingleNode("AlreadyAskedAboutVista"))
    End Sub
End Class
