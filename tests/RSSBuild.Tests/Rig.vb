' The forms share the registry, the work folder and one UI thread, so no test runs beside another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Starts Main as the program does and reaches its private handlers.</summary>
Module Rig
    Public ReadOnly Dir As String = MakeDir()

    ' Under Mono MONO_REGISTRY_PATH holds Registry.LocalMachine; it must be set before the first use.
    Private Function MakeDir() As String
        ' One folder, emptied at each run (the test host may end before any clean-up at exit)
        Dim d As String = Path.Combine(Path.GetTempPath(), "RSSBuild.Tests")
        If Directory.Exists(d) Then Directory.Delete(d, True)
        Directory.CreateDirectory(d)
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(d, "registry"))
        Module1.workFileDirectory = d
        Return d
    End Function

    Public Function NewMain() As Main
        Dim f As New Main()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ' Closes the window without Main_Closing's question (SaveOK) by marking it clean first.
    Public Sub Done(ByVal f As Main)
        For Each flag As String In New String() {"blnChannelDirty", "blnChannelScreenDirty", "blnItemScreenDirty"}
            GetType(Main).GetField(flag, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(f, False)
        Next
        If Not f.IsDisposed Then f.Close()
    End Sub

    Public Function Doc(ByVal f As Main) As XmlDocument
        Return DirectCast(GetType(Main).GetField("xmlDocument", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), XmlDocument)
    End Function

    Public Function Run(ByVal o As Object, ByVal name As String, ParamArray args() As Object) As Object
        Try
            Return o.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(o, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Sub Click(ByVal c As Control)
        Run(c, "OnClick", EventArgs.Empty)
    End Sub

    ' Saves the item on screen as the Update button does, without its "validate OK" box.
    Public Function Update(ByVal f As Main) As Boolean
        Return CBool(Run(f, "ItemUpdate", Run(f, "Tree2Item", f.treeView.SelectedNode)))
    End Function

    Public Function RssFile(ByVal name As String, ByVal version As String, ByVal channel As String) As String
        Dim p As String = Path.Combine(Dir, name)
        File.WriteAllText(p, "<?xml version=""1.0""?><rss version=""" & version & """><channel>" & channel & "</channel></rss>")
        Return p
    End Function

    ' Opens a file through a recent-file item, the Open path that needs no dialog.
    Public Sub OpenFile(ByVal f As Main, ByVal fileName As String)
        f.mnuFile5.Text = fileName
        f.mnuFile5.Visible = True
        f.mnuFile5.PerformClick()
    End Sub
End Module
