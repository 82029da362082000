Friend Module ExtrasRestart
    ''' <summary>
    ''' Ends this start as Aggregator.Stop does, but keeps its settings folder, and starts the
    ''' program again on that folder's settings while answer handles the open forms.
    ''' </summary>
    Friend Sub Restart(ByVal answer As Action(Of Form))
        If RSSAggregator.mainShowing Then RSSAggregator.mainForm.Close()
        RSSAggregator.initForm.Timer.Enabled = False
        RSSAggregator.initForm.DownloaderTimer.Enabled = False
        RSSAggregator.initForm.NotifyIcon.Visible = False
        Aggregator.WhileAnswering(answer, Sub() RSSAggregator.initForm = New RSSAggregator.frmNotify())
    End Sub
End Module
