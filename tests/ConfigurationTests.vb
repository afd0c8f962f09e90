''' <summary>
''' Checks that SaveConfiguration and LoadConfiguration carry the user settings and the template
''' files through one configuration file, and that a file which cannot be loaded leaves both
''' untouched. Each test first chooses values, then snapshots them with CurrentSettings and
''' CurrentTemplates. It then changes them, loads, and compares against the snapshot.
''' PlaceUserConfig has to run before SaveConfiguration, so that the chosen settings sit at the path
''' that method copies from.
''' </summary>
Public Class ConfigurationTests
    Inherits ModuleTestBase

    ''' <summary>
    ''' These are the settings compared before and after loading. saveReport is not among them, so
    ''' it is neither written to the placed user.config nor checked.
    ''' </summary>
    Private ReadOnly savedNames As String() = {"sourceDir", "htmlDir", "subdirectories", "mapDirectories", "createAll",
                                                "openSource", "openTarget", "openFiles", "maxOpenFiles"}

    ''' <summary>
    ''' Under Mono, My.Settings.Save() writes user.config at another path than the one
    ''' SaveConfiguration copies; on .NET Framework they are one file. So the test places the
    ''' settings it chose at the path SaveConfiguration reads, and returns that path.
    ''' </summary>
    Private Function PlaceUserConfig() As String
        Dim settings = Global.SimpleWeb.My.Settings
        ' Each name in savedNames becomes one setting element holding the value read through the
        ' settings' string indexer, inside a user-scoped settings section.
        Dim config As XDocument =
            <?xml version="1.0" encoding="utf-8"?>
            <configuration>
                <configSections>
                    <sectionGroup name="userSettings" type="System.Configuration.UserSettingsGroup, System">
                        <section name="SimpleWeb.My.MySettings" type="System.Configuration.ClientSettingsSection, System"/>
                    </sectionGroup>
                </configSections>
                <userSettings>
                    <SimpleWeb.My.MySettings>
                        <%= From name In savedNames
                            Select <setting name=<%= name %> serializeAs="String"><value><%= settings(name) %></value></setting> %>
                    </SimpleWeb.My.MySettings>
                </userSettings>
            </configuration>
        ' The per-user local path is the file SaveConfiguration reads. Its folder may not exist
        ' yet in a fresh profile, which is why the folder is created before saving.
        Dim configPath As String = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal).FilePath
        Directory.CreateDirectory(Path.GetDirectoryName(configPath))
        config.Save(configPath)
        Return configPath
    End Function

    Private Function CurrentSettings() As Object()
        ' Values come back in savedNames order, so Assert.Equal can compare two snapshots element
        ' by element.
        Return savedNames.Select(Function(name) Global.SimpleWeb.My.Settings(name)).ToArray()
    End Function

    Private Shared Function CurrentTemplates() As String()
        ' Each template is read by its bare name from the working directory, in userfilenames
        ' order.
        Return simpleWebModule.userfilenames.Select(Function(name) File.ReadAllText(name)).ToArray()
    End Function

    <Fact>
    Public Sub SavedConfigurationLoadsBackSettingsAndTemplates()
        With Global.SimpleWeb.My.Settings
            .subdirectories = False
            .createAll = False
            .openFiles = True
            .maxOpenFiles = 7
        End With
        ' Giving the head template distinct text before saving means only a load that restores
        ' this exact text can pass.
        File.WriteAllText("head.xhtml", "<meta name=""saved"">")
        PlaceUserConfig()
        ' The snapshots are taken after placing user.config and before saving, so they describe
        ' exactly what the configuration file will hold.
        Dim chosenSettings As Object() = CurrentSettings()
        Dim chosenTemplates As String() = CurrentTemplates()
        Dim configFile As String = Path.Combine(root, "site.swc")

        simpleWebModule.SaveConfiguration(configFile)
        With Global.SimpleWeb.My.Settings
            .sourceDir = "elsewhere"
            .htmlDir = "elsewhere"
            .subdirectories = True
            .createAll = True
            .openFiles = False
            .maxOpenFiles = 3
        End With
        ' Changing settings and two templates after saving ensures the assertions pass only if
        ' LoadConfiguration puts all of them back.
        File.WriteAllText("head.xhtml", "changed")
        File.WriteAllText("footer.xhtml", "changed")

        ' A successful load must show no message box at all.
        Assert.Empty(ClosingMessages(Sub() simpleWebModule.LoadConfiguration(configFile)))
        Assert.Equal(chosenSettings, CurrentSettings())
        Assert.Equal(chosenTemplates, CurrentTemplates())
    End Sub

    <Fact>
    Public Sub InvalidConfigurationChangesNoSettingAndNoTemplate()
        ' A plain text file with the .swc extension covers input that is not a zip archive.
        Dim notZip As String = WriteFile("notzip.swc", "no zip")
        ' Every file of a configuration but the footer template, with other values in each.
        Dim settings = Global.SimpleWeb.My.Settings
        ' The zipped user.config gets sourceDir "elsewhere", while the kept value is mdDir, so
        ' applying that file would show up in the settings comparison.
        settings.sourceDir = "elsewhere"
        Dim partialDir As String = Path.Combine(root, "partial")
        Directory.CreateDirectory(partialDir)
        File.Copy(PlaceUserConfig(), Path.Combine(partialDir, "user.config"))
        ' Only the first four template names go into the archive, each holding "changed".
        For Each name As String In simpleWebModule.userfilenames.Take(4)
            File.WriteAllText(Path.Combine(partialDir, name), "changed")
        Next
        Dim partialZip As String = Path.Combine(root, "partial.swc")
        System.IO.Compression.ZipFile.CreateFromDirectory(partialDir, partialZip)
        settings.sourceDir = mdDir
        Dim keptSettings As Object() = CurrentSettings()
        Dim keptTemplates As String() = CurrentTemplates()

        ' Each failed load must show exactly one message box.
        Assert.Single(ClosingMessages(Sub() simpleWebModule.LoadConfiguration(notZip)))
        Assert.Single(ClosingMessages(Sub() simpleWebModule.LoadConfiguration(partialZip)))

        ' The partial archive holds a valid user.config and four templates, yet the test requires
        ' that none of them is applied.
        Assert.Equal(keptSettings, CurrentSettings())
        Assert.Equal(keptTemplates, CurrentTemplates())
    End Sub

End Class
