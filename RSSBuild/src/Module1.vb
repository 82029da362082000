''' <summary>
''' Shares program-wide state and settles the work-file folder once per run, trying roaming
''' application data, then local application data, then the startup folder.
''' </summary>
Module Module1

    Public MainForm As Main
    Public versionNumber As String = "1.3"
    ''' <summary>
    ''' Empty means the folder is not yet resolved; GetWorkFileDirectory fills it, and later calls
    ''' return it unchanged.
    ''' </summary>
    Public workFileDirectory As String = ""

    Public Function GetWorkFileDirectory() As String
        Dim workDir As String

        If workFileDirectory <> "" Then Return workFileDirectory

        workDir = ""
        ' Creation is tried only if the roaming folder exists; any exception leaves workDir empty
        ' so the next fallback runs.
        If System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)) Then
            Try
                System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA"))
                workDir = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WELTENOR\RSSA")
            Catch ex As Exception

            End Try

        End If
        If workDir = "" Then
            Try
                System.IO.Directory.CreateDirectory(System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA"))
                workDir = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WELTENOR\RSSA")
            Catch ex As Exception

            End Try
        End If
        If workDir = "" Then
            workDir = Application.StartupPath
        End If
        ' Caching the result keeps any fallback choice for the rest of the run.
        workFileDirectory = workDir
        Return workFileDirectory
    End Function
End Module
