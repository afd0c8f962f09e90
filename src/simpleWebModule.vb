Imports System.Globalization
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.IO.Compression

Module simpleWebModule
    ''' <summary>
    ''' Order matters: index i is loaded into userhtml(i). 0 goes into the head, 1 and 2 before the
    ''' content, 3 and 4 after it. Paths are relative to the working directory.
    ''' </summary>
    Friend ReadOnly userfilenames() As String = {"head.xhtml", "header.xhtml", "main1.xhtml", "main2.xhtml", "footer.xhtml"}
    ''' <summary>
    ''' ReplaceHTMLFile finds a page's content between these, so changing them means existing
    ''' pages can no longer be updated.
    ''' </summary>
    Friend ReadOnly startMarker As String = "<!-- startContent -->"
    Friend ReadOnly endMarker As String = "<!-- endContent -->"

    ''' <summary>
    ''' Module-level state shared by ProcessDirectory, ManageFile and ConvertMarkdown. It holds the
    ''' directory path relative to the root and starts with "\", e.g. "\a\b".
    ''' </summary>
    Private subpath As String                           ' Track current path within subdirectories
    Private fbn As String                               ' Basename (filename excluding extension and not prefixed by directories
    ''' <summary>
    ''' Incremented on entry and decremented on exit, so it equals the nesting level of the
    ''' directory being processed. [VARLINK] gets one "../" per level.
    ''' </summary>
    Private subdepth As Integer                         ' Track level of subdirectories (markdown)
    Private mdDate As Date                              ' Date in front matter of .md file

    Friend userhtml() As String = {"", "", "", "", ""}
    Private ci As CultureInfo = CultureInfo.CurrentCulture
    Dim stopProcess As Boolean = True                   ' Indicate that processing should stop
    Private filesSucceeded As New List(Of String)  ' Files successfully created or updates (before running report), full paths
    Private filesFailed As New List(Of String)     ' Files not successfully processed (before running report), full paths
    Private filesOmitted As New List(Of String)    ' Files neither succeded nor failed (=no action) (before running report), full paths
    Private htmlFilesCreated As New List(Of String)    ' Newly create

    Public Sub BatchProcess()
        filesSucceeded.Clear()
        filesFailed.Clear()
        filesOmitted.Clear()
        htmlFilesCreated.Clear()
        ReadUserTemplates()

        ' Load files in main directory
        subdepth = 0
        subpath = ""
        Dim fullList As String() = Directory.GetFiles(My.Settings.sourceDir)
        For Each filePath As String In fullList
            ManageFile(filePath)
        Next

        ' Load files in subdirectories
        If My.Settings.subdirectories Then
            Dim subdirectoryEntries As String() = Directory.GetDirectories(My.Settings.sourceDir)

            Dim subdirectory As String
            For Each subdirectory In subdirectoryEntries
                ' Determine whether the entry is a file or a directory.
                If File.Exists(subdirectory) Then
                    ManageFile(subdirectory)
                ElseIf Directory.Exists(subdirectory) Then
                    ProcessDirectory(subdirectory)
                Else
                    Console.WriteLine("{0} is not a valid file or directory.")
                End If
            Next subdirectory
        End If

        ' REPORT:
        MsgBox("Generated files: " & filesSucceeded.Count & Environment.NewLine _
                & "Omitted files: " & filesOmitted.Count & Environment.NewLine _
                & "Failed conversions: " & filesFailed.Count, MsgBoxStyle.OkOnly, "Finished!")
        If My.Settings.openSource = True Then System.Diagnostics.Process.Start(My.Settings.sourceDir)
        If My.Settings.openTarget = True Then Process.Start(My.Settings.htmlDir)
        If My.Settings.openFiles = True And filesSucceeded.Count > 0 Then
            ' The setting is a Byte. With 0 the range is 0 To -1 and nothing opens. With 3 and two
            ' successes, only indexes 0 and 1 pass the check below.
            For i = 0 To My.Settings.maxOpenFiles - 1
                If i < My.Settings.maxOpenFiles And i < filesSucceeded.Count Then
                    System.Diagnostics.Process.Start(htmlFilesCreated(i))
                End If
            Next
        End If
        If My.Settings.saveReport = True Then
            Dim reportText As String = CreateReport()
            Dim reportDialog = New SaveFileDialog()
            reportDialog.Filter = "text files (*.txt)|*.txt|All files (*.*)|*.*"

            If reportDialog.ShowDialog().Equals(DialogResult.OK) Then
                File.WriteAllText(reportDialog.FileName, reportText)
            End If
            reportDialog.Dispose()
        End If
    End Sub

    Public Sub UpdateHTMLFiles()
        filesSucceeded.Clear()
        filesFailed.Clear()
        filesOmitted.Clear()
        htmlFilesCreated.Clear()
        ' Check if directory exists
        If Not System.IO.Directory.Exists(My.Settings.htmlDir) Then
            MsgBox("Can't update HTML files: The specified destination folder does not exist.")
            Exit Sub
        End If
        ' Assemble pure-html template
        Dim tempHTML As String = PageTemplate("[DOCTITLE]")

        ' Load files in main directory
        subdepth = 0
        subpath = ""
        Dim fullList As String() = Directory.GetFiles(My.Settings.htmlDir)
        For Each filePath As String In fullList
            ReplaceHTMLFile(filePath, tempHTML)
        Next

        ' Load files in subdirectories
        If My.Settings.subdirectories Then
            Dim subdirectoryEntries As String() = Directory.GetDirectories(My.Settings.htmlDir)
            Dim subdirectory As String
            For Each subdirectory In subdirectoryEntries
                ' Determine whether the entry is a file or a directory.
                If File.Exists(subdirectory) Then
                    ReplaceHTMLFile(subdirectory, tempHTML)
                ElseIf Directory.Exists(subdirectory) Then
                    ProcessDirectory(subdirectory, tempHTML)
                Else
                    Console.WriteLine("{0} is not a valid file or directory.")
                End If
            Next subdirectory
        End If

        ' REPORT:
        Dim resp As MsgBoxResult = MsgBox("Updated " & filesSucceeded.Count & " files . Could not update " _
                                          & filesFailed.Count & " files. Save the file list?", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Update HTML files")
        If resp = MsgBoxResult.Yes Then
            Dim reportText As String = CreateReport()
            Dim reportDialog = New SaveFileDialog()
            reportDialog.Filter = "text files (*.txt)|*.txt|All files (*.*)|*.*"

            If reportDialog.ShowDialog().Equals(DialogResult.OK) Then
                File.WriteAllText(reportDialog.FileName, reportText)
            End If
            reportDialog.Dispose()
        End If
    End Sub

    Public Sub ProcessDirectory(ByVal targetDirectory As String)
        ' Functionality to find stuff in subdirectories to .md.

        ' Calulate current subpath
        subpath = Strings.Right(targetDirectory, targetDirectory.Length - My.Settings.sourceDir.Length)

        ' Add one level of subdirectory
        subdepth += 1

        ' Process the list of files found in the directory.
        Dim fileEntries As String() = Directory.GetFiles(targetDirectory)
        For Each fstr In fileEntries
            ManageFile(fstr)
        Next

        ' Recurse into subdirectories of this directory.
        Dim subdirectoryEntries As String() = Directory.GetDirectories(targetDirectory)
        For Each subdirectory As String In subdirectoryEntries
            ProcessDirectory(subdirectory)
        Next subdirectory

        ' Remove one level of subdirectory
        subdepth -= 1
    End Sub

    Public Sub ProcessDirectory(ByVal targetDirectory As String, ByVal tempHTML As String)
        ' Functionality for updating files in HTML folder.

        ' Convert the path of the files to a path relative to the source directory
        subpath = Strings.Right(targetDirectory, targetDirectory.Length - My.Settings.htmlDir.Length)

        ' Add one level of subdirectory
        subdepth += 1

        ' Process the list of files found in the directory.
        Dim fileEntries As String() = Directory.GetFiles(targetDirectory)
        For Each fstr In fileEntries
            ReplaceHTMLFile(fstr, tempHTML)
        Next

        ' Recurse into subdirectories of this directory.
        Dim subdirectoryEntries As String() = Directory.GetDirectories(targetDirectory)
        For Each subdirectory As String In subdirectoryEntries
            ProcessDirectory(subdirectory, tempHTML)
        Next subdirectory

        ' Remove one level of subdirectory
        subdepth -= 1
    End Sub

    Public Sub ManageFile(ByVal fstr As String)
        ' Sort files into to-be-processed, omitted, failed lists, and create html files
        Dim processFile As Boolean
        Dim fileExtension As String

        ' DETERMINE FILE INFO
        mdDate = File.GetLastWriteTime(fstr)

        ' Remove extension to get file path and base name (basename is the filename without the path)
        fileExtension = Regex.Match(fstr, "\.[^\.]*$").Value
        fbn = Left(fstr, fstr.Length - fileExtension.Length)
        ' fbn keeps the leading backslash, e.g. sourceDir "C:\md", subpath "\a", file
        ' "C:\md\a\note.md" gives "\note". This relies on every file path starting with sourceDir
        ' plus subpath.
        fbn = Strings.Right(fbn, fbn.Length - (My.Settings.sourceDir.Length + subpath.Length))
        ' The full file path of the html file that ConvertMarkdown writes is the target folder plus the subpath (with mapping on) plus the fbn plus new extension
        Dim htmlFstr As String = My.Settings.htmlDir + If(My.Settings.mapDirectories, subpath, "") + fbn + ".html"

        ' DETERMINE IF FILE SHOULD BE PROCESSED
        ' Should the file be processed? Is it .md?
        If fstr.EndsWith(".md", True, ci) = False Then
            processFile = False
        Else

            ' Create all files?
            If My.Settings.createAll = False Then
                If File.Exists(htmlFstr) Then
                    ' Only a strictly newer HTML file is skipped; equal timestamps cause a
                    ' rebuild.
                    If File.GetLastWriteTime(htmlFstr) > mdDate Then ' The corresponding html file is newer than the md file
                        processFile = False
                    Else
                        processFile = True
                    End If
                Else ' the corresponding html file does not exist yet
                    processFile = True
                End If
            Else ' we'll create all files anyway
                processFile = True
            End If
        End If

        ' IF OK, PROCESS FILE!
        If processFile = True Then
            ' File is to be processed
            stopProcess = Not ConvertMarkdown(fstr)
            If stopProcess = True Then
                filesFailed.Add(fstr)
            Else
                filesSucceeded.Add(fstr)
                ' htmlFilesCreated grows in step with filesSucceeded during BatchProcess, so the
                ' same index refers to the same file in both lists.
                htmlFilesCreated.Add(htmlFstr)
            End If
        Else
            filesOmitted.Add(fstr)
        End If

    End Sub

    Public Function ReplaceHTMLFile(ByVal fstr As String, ByVal template As String)
        ' Replace content of HTML file
        ' File must be .html extension
        If fstr.EndsWith(".html") = False Then
            filesOmitted.Add(fstr)
            Return False
        End If

        ' READ AND PARSE HTML FILE
        Dim fs As FileStream = New FileStream(fstr, FileMode.Open)
        Dim fileString As String
        Using sr As StreamReader = New StreamReader(fs)
            fileString = sr.ReadToEnd()
        End Using
        fs.Close()
        fs.Dispose()
        ' Get title
        Dim title As String = ""
        ' A dot does not match line breaks here, so \s lets the lazy match cover a title split
        ' over several lines. Only the first title is used.
        Dim titleRegEx As Regex = New Regex("<title>(.|\s)*?</title>")
        Dim titleMatch As Match = titleRegEx.Match(fileString)
        If titleMatch.Success Then
            title = titleMatch.Value
            title = Replace(title, "<title>", "")
            title = Replace(title, "</title>", "")
        End If
        ' Get htmlDate
        Dim htmlDate = ""
        ' Keeps the whole match, markers included, so the date can be found again on the next
        ' update. If no date is marked, [VARDATE] is replaced with an empty string.
        Dim DateRegEx As Regex = New Regex("<!-- dateStart -->(.|\s)*?<!-- dateEnd -->")
        Dim DateMatch As Match = DateRegEx.Match(fileString)
        If DateMatch.Success Then
            htmlDate = DateMatch.Value
        End If

        ' Get content
        Dim contentRegEx As Regex = New Regex(startMarker + "(.|\s)*?" + endMarker)
        Dim contentMatch As Match = contentRegEx.Match(fileString)
        ' The file is left untouched and counted as failed.
        If Not contentMatch.Success Then
            ' No content marked - abort file
            filesFailed.Add(fstr)
            Return False
        End If

        Dim content As String = contentMatch.Value

        ' ASSEMBLY
        ' Take content of html (between markers) and insert into template
        fileString = contentRegEx.Replace(template, content.Replace("$", "$$"))
        fileString = fileString.Replace("[DOCTITLE]", title)
        fileString = fileString.Replace("[VARDATE]", htmlDate)

        ' Give [VARLINK] its proper value (link to root, depending on subdepth) 
        Dim relativeLink As String = ""
        ' Only with both options on; a page two levels deep gets "../../".
        If My.Settings.subdirectories = True And My.Settings.mapDirectories = True Then
            For i As Integer = 1 To subdepth
                relativeLink &= "../"
            Next
        End If
        fileString = Replace(fileString, "[VARLINK]", relativeLink)  ' add an extra "../" for each subdirectory depth

        ' WRITE RESULT TO FILE
        fs = New FileStream(fstr, FileMode.Create)
        Using sw As StreamWriter = New StreamWriter(fs)
            sw.Write(fileString)
        End Using
        fs.Close()
        fs.Dispose()
        filesSucceeded.Add(fstr)
        Return True
    End Function

    ''' <summary>
    ''' Missing templates become the text "FAIL" and the function returns False. BatchProcess
    ''' carries on either way.
    ''' </summary>
    Public Function ReadUserTemplates()
        ' Use default template
        Dim success As Boolean = True
        For i As Integer = 0 To userfilenames.Length - 1
            If File.Exists(userfilenames(i)) = True Then
                Using fs As New FileStream(userfilenames(i), FileMode.Open, FileAccess.Read)
                    Using sr As New StreamReader(fs)
                        userhtml(i) = sr.ReadToEnd
                        sr.Close()
                        sr.Dispose()
                    End Using
                    fs.Close()
                    fs.Dispose()
                End Using
            Else
                success = False
                userhtml(i) = "FAIL"
            End If
        Next
        Return success
    End Function

    Public Function ConvertMarkdown(ByVal fstr As String)
        Dim bodyContent As String = ""
        Dim fstring As String = ""
        If File.Exists(fstr) Then
            Try
                bodyContent = Markdig.Markdown.ToHtml(File.ReadAllText(fstr))
            Catch ex As Exception
                Console.Out.WriteLine(ex)
                Return False
            End Try

            ' Get document title

            Dim docTitle As String = "untitled"
            ' Single line only; the greedy .+ runs to the last </title> on that line.
            Dim regTitle As Regex = New Regex("<title>.+<\/title>")
            Dim titleMatch As Match = regTitle.Match(bodyContent)
            If titleMatch.Success Then
                docTitle = titleMatch.Value
                docTitle = Replace(docTitle, "<title>", "")
                docTitle = Replace(docTitle, "</title>", "")
            Else
                ' First heading of any level, matched only when the tag has no attributes.
                regTitle = New Regex("<h.>.+<\/h.>")
                titleMatch = regTitle.Match(bodyContent)
                If titleMatch.Success Then
                    docTitle = titleMatch.Value
                    docTitle = Regex.Replace(docTitle, "<h.>", "")
                    docTitle = Regex.Replace(docTitle, "<\/h.>", "")
                Else
                    ' Drops the leading backslash that fbn always carries, so "\note" becomes the
                    ' title "note".
                    docTitle = Right(fbn, fbn.Length - 1)
                End If
            End If

            ' Assemble html document

            fstring = Replace(PageTemplate(" " + docTitle), startMarker + endMarker, startMarker + Environment.NewLine + bodyContent + endMarker)

            ' The date is wrapped in markers so that UpdateHTMLFiles can carry it into a new
            ' template. It is the source file's last write time, formatted in the current culture.
            fstring = Replace(fstring, "[VARDATE]", "<!-- dateStart -->" + mdDate.ToString() + "<!-- dateEnd -->")


            ' Give [VARLINK] its proper value (link to root, depending on subdepth) 
            Dim relativeLink As String = ""
            If My.Settings.subdirectories = True And My.Settings.mapDirectories = True Then
                For i As Integer = 1 To subdepth
                    relativeLink &= "../"
                Next
            End If
            fstring = Replace(fstring, "[VARLINK]", relativeLink)  ' add an extra "../" for each subdirectory depth

            ' remove the title tags that fill a paragraph, empty or not
            Dim titleRegEx As New Regex("<p><title>(.|\r|\n|\r\n)*?</title></p>")
            fstring = titleRegEx.Replace(fstring, "")

            ' WRITE TO HTML FILE

            Dim outFilePath As String = subpath
            ' Without mapping, all pages go flat into htmlDir. Files with the same name from
            ' different subdirectories overwrite each other, and the last one processed wins.
            If My.Settings.mapDirectories = False Then outFilePath = ""

            Dim outFilestring = My.Settings.htmlDir + outFilePath + fbn + ".html"

            If My.Settings.mapDirectories = True And Not Directory.Exists(My.Settings.htmlDir + subpath) Then
                Directory.CreateDirectory(My.Settings.htmlDir + subpath)
            End If

            ' saving the new file
            File.WriteAllText(outFilestring, fstring)
            Return True
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The page around the user templates, with the content markers side by side: ConvertMarkdown
    ''' puts the content between them, ReplaceHTMLFile a page's old content.
    ''' </summary>
    Private Function PageTemplate(ByVal docTitle As String) As String
        Dim doctop = "<!DOCTYPE html>
<html>
<head>
<META http-equiv=""Content-Type"" content=""text/html; charset= utf-8"">
 <title>" + docTitle + "</title>" + vbCrLf + userhtml(0) + vbCrLf + "</head>" + vbCrLf + "<body>" + vbCrLf + userhtml(1) + vbCrLf + userhtml(2)
        Dim tempend As String = userhtml(3) + vbCrLf + userhtml(4) + vbCrLf + "</body>" + vbCrLf + "</html>"

        Return doctop + Environment.NewLine + startMarker + endMarker + Environment.NewLine + tempend
    End Function

    Public Function CreateReport()
        Dim repText As String = "Run from " + DateTime.Now + System.Environment.NewLine + System.Environment.NewLine

        ' Files updated or created
        Dim yesList As String = ""
        For Each element In filesSucceeded
            ' Keeps the text after the last occurrence of htmlDir, e.g. "C:\html\a\x.html" gives
            ' "\a\x.html". Paths that do not contain htmlDir stay whole.
            element = SubstringRight(element, My.Settings.htmlDir)
            yesList += element + System.Environment.NewLine
        Next
        If filesSucceeded.Count = 0 Then yesList = "None." + System.Environment.NewLine
        ' Files Failed
        Dim noList As String = ""
        For Each element In filesFailed
            element = SubstringRight(element, My.Settings.htmlDir)
            noList += element + System.Environment.NewLine
        Next
        If filesFailed.Count = 0 Then noList = "None." + System.Environment.NewLine
        ' Files Omitted
        Dim omitList As String = ""
        For Each element In filesOmitted
            element = SubstringRight(element, My.Settings.htmlDir)
            omitList += element + System.Environment.NewLine
        Next
        If filesOmitted.Count = 0 Then omitList = "None."

        repText = repText + "FILES UPDATED Or NEWLY CREATED (" + CStr(filesSucceeded.Count) + "):" + Environment.NewLine + yesList & Environment.NewLine & "FILES FAILED (" & filesFailed.Count & "):" & Environment.NewLine & noList & Environment.NewLine & "FILES OMITTED (" & filesOmitted.Count & "):" & Environment.NewLine + omitList

        Return repText
    End Function

    Public Sub LoadConfiguration(ByVal fn As String)
        ' Get zip file
        ' Extract to tenp folder
        Dim tempDir As String = "unzipped"

        If Directory.Exists(tempDir) = True Then
            System.IO.Directory.Delete(tempDir, True)
        End If
        Directory.CreateDirectory(tempDir)

        Try
            ZipFile.ExtractToDirectory(fn, tempDir)
        Catch
            MsgBox("Could not read file.")
            ' Returns before the cleanup at the end; the next call removes the folder.
            Exit Sub
        End Try

        ' Check if the files are there
        Dim success As Boolean = True
        ' All six files must sit at the archive root. Otherwise no setting or template is changed.
        success = File.Exists(tempDir + "/user.config")
        For i As Integer = 0 To userfilenames.Length - 1
            success = success And File.Exists(tempDir + "/" + userfilenames(i))
        Next


        If success = True Then
            Try
                ' Load config
                Dim xmlConfig As New Xml.XmlDocument
                Dim strconfig As String = File.ReadAllText(tempDir + "/user.config")
                xmlConfig.LoadXml(strconfig)
                Dim setting As Xml.XmlNode                      ' Stores the XmlNode indicated by XPath.
                ' A missing node leaves setting as Nothing and throws, which is caught below.
                ' Settings assigned before that point stay changed.
                setting = xmlConfig.SelectSingleNode("//setting[@name='sourceDir']/value")  ' sourceDir_Plus
                My.Settings.sourceDir = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='htmlDir']/value")  ' OutputDir_Plus
                My.Settings.htmlDir = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='subdirectories']/value")  ' MapDirectories
                ' String-to-Boolean and String-to-Byte conversion; a maxOpenFiles value outside
                ' 0-255 throws and is caught.
                My.Settings.subdirectories = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='mapDirectories']/value")  ' CreateMappedDirectories
                My.Settings.mapDirectories = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='createAll']/value")  ' CreateMappedDirectories
                My.Settings.createAll = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='openSource']/value")  ' OpenSource
                My.Settings.openSource = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='openTarget']/value")  ' OpenTarget
                My.Settings.openTarget = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='openFiles']/value")  ' OpenFiles
                My.Settings.openFiles = setting.InnerText
                setting = xmlConfig.SelectSingleNode("//setting[@name='maxOpenFiles']/value")  ' MaxOpenFiles
                My.Settings.maxOpenFiles = setting.InnerText
            Catch
                MsgBox("Could not read all settings. Maybe this file was stored with a different version of SimpleWeb.")
            End Try

            ' Load html files
            Dim confName As String = SubstringLeft(fn, ".swc")
            My.Settings.configName = SubstringRight(confName, "\")
            My.Settings.Save()

            ' Overwrites the templates in the working directory. userhtml is not reloaded here;
            ' BatchProcess rereads the files when it starts.
            For i As Integer = 0 To userfilenames.Length - 1
                File.Copy(tempDir + "/" + userfilenames(i), userfilenames(i), True)
            Next
        Else
            MsgBox("This config file is not valid.")
        End If

        ' Delete temp folder
        Directory.Delete(tempDir, True)


    End Sub

    Public Sub SaveConfiguration(ByVal fn As String)
        ' Creating an existing folder does nothing, so files left from an earlier save that could
        ' not be deleted are zipped too.
        Directory.CreateDirectory("temp")

        ' Add user.config to temp directory
        Dim configFile As String = System.Configuration.ConfigurationManager.OpenExeConfiguration(System.Configuration.ConfigurationUserLevel.PerUserRoamingAndLocal).FilePath
        File.Copy(configFile, "temp/user.config", True)
        ' Add html files to temp directory
        For i As Integer = 0 To userfilenames.Length - 1
            File.Copy(userfilenames(i), "temp/" + userfilenames(i), True)
        Next

        ' Delete file with same file name if it exists (there is no TrySaving functionality)
        If File.Exists(fn) = True Then
            Try
                ' If the delete fails, CreateFromDirectory throws because the destination still
                ' exists.
                File.Delete(fn)
            Catch ex As Exception
                MsgBox("Could not replace file. " & ex.Message)
            End Try
        End If

        ' Zip the temp folder to the file name
        ZipFile.CreateFromDirectory("temp", fn)

        ' Delete temp directory
        Try
            Directory.Delete("temp", True)
        Catch
        End Try

        ' Give the just-saved config file the config name
        Dim ccName As String = SubstringLeft(fn, ".swc")
        My.Settings.configName = SubstringRight(ccName, "\")
        My.Settings.Save()
    End Sub

    Public Function SubstringLeft(ByVal fullText As String, ByVal leftMarker As String)
        ' Without the marker, the whole string is returned.
        Return Strings.Split(fullText, leftMarker)(0)
    End Function

    Public Function SubstringRight(ByVal fullText As String, ByVal rightMarker As String)
        Dim arr As String() = Strings.Split(fullText, rightMarker)
        Return arr(arr.Length - 1)
    End Function

    Public Function AddLineBreaks(ByVal str As String)
        ' Adds a line break after every ">", then collapses doubled breaks once, e.g. "<b>x</b>"
        ' gives "<b>", "x</b>" and an empty line.
        str = Strings.Replace(str, ">", ">" + Environment.NewLine)
        str = Strings.Replace(str, ">" + Environment.NewLine + Environment.NewLine, ">" + Environment.NewLine)
        Return str
    End Function



End Module
