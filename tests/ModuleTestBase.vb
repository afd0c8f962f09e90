''' <summary>
''' Each test works in a new folder: md and html folders named in the settings, and a working
''' directory holding the templates shipped next to the program.
''' </summary>
Public MustInherit Class ModuleTestBase
    Implements IDisposable

    Protected ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly mdDir As String = Path.Combine(root, "md")
    Protected ReadOnly htmlDir As String = Path.Combine(root, "html")
    Private ReadOnly oldDirectory As String = Directory.GetCurrentDirectory()

    Protected Sub New()
        Dim workDir As String = Path.Combine(root, "work")
        Directory.CreateDirectory(mdDir)
        Directory.CreateDirectory(htmlDir)
        Directory.CreateDirectory(workDir)
        For Each name As String In simpleWebModule.userfilenames
            File.Copy(Path.Combine(AppContext.BaseDirectory, name), Path.Combine(workDir, name))
        Next
        Directory.SetCurrentDirectory(workDir)
        With Global.SimpleWeb.My.Settings
            .sourceDir = mdDir
            .htmlDir = htmlDir
            .subdirectories = True
            .mapDirectories = True
            .createAll = True
            .openSource = False
            .openTarget = False
            .openFiles = False
            .saveReport = False
        End With
    End Sub

    ''' <summary>
    ''' Runs a job and closes every message box it shows; returns their titles.
    ''' </summary>
    Protected Shared Function ClosingMessages(job As Action) As List(Of String)
        Dim titles As New List(Of String)
        Using closer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler closer.Tick,
                Sub()
                    For Each shown As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToList()
                        titles.Add(shown.Text)
                        shown.Close()
                    Next
                End Sub
            closer.Start()
            job()
        End Using
        Return titles
    End Function

    ''' <summary>
    ''' Writes a file under the test folder, e.g. "md/sub/b.md".
    ''' </summary>
    Protected Function WriteFile(relativePath As String, text As String) As String
        Dim fullPath As String = Path.Combine(root, relativePath)
        Directory.CreateDirectory(Path.GetDirectoryName(fullPath))
        File.WriteAllText(fullPath, text)
        Return fullPath
    End Function

    Protected Function ReadFile(relativePath As String) As String
        Return File.ReadAllText(Path.Combine(root, relativePath))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.SetCurrentDirectory(oldDirectory)
        Directory.Delete(root, True)
    End Sub

End Class
