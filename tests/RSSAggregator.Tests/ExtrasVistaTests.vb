Imports RSSAggregator

''' <summary>The one-time Vista question at start (the OS version here is 6 or more).</summary>
<Collection("Aggregator")>
Public Class ExtrasVistaTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        Aggregator.Stop()
    End Sub

    ''' <summary>
    ''' Starts the program on folder's settings (a new folder when it is Nothing), clicks the button
    ''' on the question (Nothing: it must not be asked) and answers Yes and OK after it; returns the
    ''' folder.
    ''' </summary>
    Private Function StartAndAnswer(ByVal button As Func(Of frmVistaUpgrade, Button), Optional ByVal folder As String = Nothing) As String
        Dim clicked As Boolean = False
        Aggregator.WhileAnswering(Sub(shown)
                                      If TypeOf shown Is frmVistaUpgrade AndAlso shown.Visible AndAlso Not clicked Then
                                          clicked = True
                                          ' Clicked after this tick, so that the ticks go on inside the boxes it opens.
                                          shown.BeginInvoke(New Action(AddressOf If(button, Function(vista) vista.btnExit)(CType(shown, frmVistaUpgrade)).PerformClick))
                                      ElseIf shown.Text = "Are you sure?" Then
                                          shown.DialogResult = DialogResult.Yes
                                      ElseIf shown.Text = "All done" Then
                                          shown.DialogResult = DialogResult.OK
                                      End If
                                  End Sub,
                                  Sub()
                                      If folder Is Nothing Then
                                          folder = Aggregator.Start("<DisableDoubleRunningCheck />")
                                      Else
                                          Environment.CurrentDirectory = folder
                                          initForm = New frmNotify()
                                      End If
                                  End Sub)
        Assert.Equal(button IsNot Nothing, clicked)
        Return folder
    End Function

    <Fact>
    Public Sub ApplySetsTheVistaStylesAndTheQuestionIsNotAskedAgain()
        Dim folder As String = StartAndAnswer(Function(vista) vista.btnApply)

        With xmlSettings.DocumentElement
            Assert.Equal("Segoe UI|11|&H3B3B3B|85|25", String.Join("|", {"NormalAlert/Font", "NormalAlert/FontSize", "NormalAlert/WindowColour", "NormalAlert/Opacity", "AlertMargin"}.Select(Function(name) .SelectSingleNode(name).InnerText)))
            Assert.NotNull(.SelectSingleNode("AlreadyAskedAboutVista"))
        End With
        SaveSettings()
        Aggregator.Stop()

        StartAndAnswer(Nothing, folder)
        Assert.True(initForm.NotifyIcon.Visible)
    End Sub

    <Fact>
    Public Sub LeaveKeepsTheStylesAndTheQuestionIsNotAskedAgain()
        StartAndAnswer(Function(vista) vista.btnLeave)

        Assert.Equal("Arial", xmlSettings.DocumentElement.SelectSingleNode("NormalAlert/Font").InnerText)
        Assert.NotNull(xmlSettings.DocumentElement.SelectSingleNode("AlreadyAskedAboutVista"))
    End Sub
End Class
