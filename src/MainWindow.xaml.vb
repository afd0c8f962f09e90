' Settings window for a batch conversion: its checkboxes, two folder fields and max-open-files box
' are copied into My.Settings and persisted by SaveOptions. The convert and save-config handlers
' call SaveOptions first and stop if it returns False. Converting then checks that both folders
' exist and that the target is not inside the source, and hides the window while
' simpleWebModule.BatchProcess runs. Loading a configuration replaces this window with a new
' MainWindow.
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports System.IO

''' <summary>
''' Interaction logic for start.xaml
''' </summary>
Partial Public Class MainWindow
    Inherits Window

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Returns True after storing and saving every option, or False after showing a message box
    ''' when the max-open-files text is rejected, so callers must check the result before going on.
    ''' </summary>
    Public Function SaveOptions()

        Dim maxOpen As Byte ' because Settings saves bytes

        Try
            ' Byte.Parse throws for non-numeric text or values above 255, so those cases also land
            ' in the Catch.
            maxOpen = Byte.Parse(openFilesMax.Text)
            ' And binds tighter than Or, so the limit of 10 applies only while the open-files box
            ' is checked, and 0 is always rejected: with the box unchecked, 50 passes and is
            ' stored on the next line.
            If maxOpen > 10 And openFilesCheckBox.IsChecked Or maxOpen < 1 Then
                Throw New System.Exception
            Else
                My.Settings.maxOpenFiles = Byte.Parse(openFilesMax.Text)
            End If
        Catch
            MsgBox("Max. open files must be a number between 1 and 10.", MsgBoxStyle.OkOnly, "Error")
            ' The typed number decides, as maxOpen stays 0 where parsing failed (300, say).
            If Val(openFilesMax.Text) > 10 Then
                openFilesMax.Text = "10"
            End If
            ' Val gives 0 for non-numeric text such as "abc", so the box is reset to "1".
            If Val(openFilesMax.Text) < 1 Then
                openFilesMax.Text = "1"
            End If
            Return False
        End Try

        My.Settings.subdirectories = subDirCheckBox.IsChecked
        My.Settings.mapDirectories = mapDirCheckBox.IsChecked
        My.Settings.createAll = createAllCheckBox.IsChecked
        My.Settings.sourceDir = mdDirTextBlock.Text
        My.Settings.htmlDir = htmlDirTextBlock.Text
        My.Settings.openFiles = openFilesCheckBox.IsChecked
        My.Settings.openSource = showSourceFolderCheckBox.IsChecked
        My.Settings.openTarget = showTargetFolderCheckBox.IsChecked
        My.Settings.saveReport = saveReportCheckBox.IsChecked

        If openFilesCheckBox.IsChecked Then
            My.Settings.maxOpenFiles = maxOpen
        End If

        ' The assignments above change only the in-memory settings until this call persists them,
        ' including folder paths already set by the picker handlers.
        My.Settings.Save()

        Return True

    End Function

    Private Sub ChangeODTDirButtonClicked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles changeODTDirButton.Click

        Dim dialog As New CommonOpenFileDialog With {
            .InitialDirectory = My.Settings.sourceDir,
            .IsFolderPicker = True
        }

        With dialog

            ' The chosen folder goes straight into My.Settings but is persisted only when
            ' SaveOptions later calls Save.
            If .ShowDialog = CommonFileDialogResult.Ok Then
                mdDirTextBlock.Text = .FileName
                My.Settings.sourceDir = .FileName
            End If

            .Dispose()

        End With

    End Sub

    Private Sub ChangeHTMLDirButtonClicked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles changeHTMLDirButton.Click

        Dim dialog As New CommonOpenFileDialog With {
            .InitialDirectory = My.Settings.htmlDir,
            .IsFolderPicker = True
        }

        With dialog

            If .ShowDialog = CommonFileDialogResult.Ok Then
                htmlDirTextBlock.Text = .FileName
                My.Settings.htmlDir = .FileName
            End If

            .Dispose()

        End With

    End Sub

    Private Sub OpenFilesCheckboxChecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles openFilesCheckBox.Checked
        openFilesMax.IsEnabled = True
        ' Focusing the box and selecting its text lets the user type a new limit over the old one
        ' at once.
        Keyboard.Focus(openFilesMax)
        openFilesMax.SelectAll()
    End Sub

    Private Sub OpenFilesCheckboxUnchecked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles openFilesCheckBox.Unchecked
        openFilesMax.IsEnabled = False
    End Sub

    Private Sub ConvertButtonClicked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles ConvertButton.Click

        ' Settings are saved before the folder checks below, so a missing folder is still stored
        ' even though conversion stops.
        If SaveOptions() Then

            If Not Directory.Exists(mdDirTextBlock.Text) Then
                MsgBox("The specified source directory does not exist.", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            If Not Directory.Exists(htmlDirTextBlock.Text) Then
                MsgBox("The specified target directory does not exist", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            ' Check if target is subdirectory of source: the target path starts with the source path and a "\"
            If InStr(htmlDirTextBlock.Text.TrimEnd("\"c) & "\", mdDirTextBlock.Text.TrimEnd("\"c) & "\") = 1 And htmlDirTextBlock.Text <> mdDirTextBlock.Text Then
                ' For source C:\docs and target C:\docs\html, "C:\docs\html\" begins with
                ' "C:\docs\", so InStr returns 1 and conversion stops. A target of C:\docs2 gives
                ' "C:\docs2\", which does not match.
                MsgBox("HTML-Directory is a subdirectory of ODT-Directory. This will cause an infinite loop. Change the paths.", MsgBoxStyle.OkOnly, "Error")
                Exit Sub
            End If

            ' The window stays hidden until BatchProcess returns.
            Hide()
            simpleWebModule.BatchProcess()
            Show()

        End If

    End Sub

    Private Sub CancelButtonClicked(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CancelButton.Click
        Close()
    End Sub

    Private Sub MapDirCheckBox_Checked(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub SubDirCheckBox_Clicked(sender As Object, e As RoutedEventArgs) Handles subDirCheckBox.Click
        ' The map-directories option can only be changed while subdirectories are included.
        mapDirCheckBox.IsEnabled = subDirCheckBox.IsChecked
    End Sub

    Private Sub UserTemplateButton_Click(sender As Object, e As RoutedEventArgs) Handles userTemplateButton.Click
        Dim w As New Window1
        w.ShowDialog()
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub SaveButtonClicked(sender As Object, e As RoutedEventArgs) Handles saveConfigButton.Click

        ' The configuration file is written only after the current form values have been validated
        ' and stored.
        If Not SaveOptions() Then Exit Sub

        Dim fileDialog As New System.Windows.Forms.SaveFileDialog With {
             .Filter = "SimpleWeb config files (*.swc)|*.swc"
         }

        If (fileDialog.ShowDialog().Equals(System.Windows.Forms.DialogResult.OK)) Then
            simpleWebModule.SaveConfiguration(fileDialog.FileName)
        End If

        fileDialog.Dispose()
        ' The label is refreshed from configName whether or not the dialog was confirmed.
        configurationNameLabel.Content = My.Settings.configName

    End Sub

    Private Sub LoadButtonClicked(sender As Object, e As RoutedEventArgs) Handles loadConfigButton.Click

        Dim fileDialog As New System.Windows.Forms.OpenFileDialog With {
             .Filter = "SimpleWeb config files (*.swc)|*.swc"
         }

        If (fileDialog.ShowDialog().Equals(System.Windows.Forms.DialogResult.OK)) Then
            simpleWebModule.LoadConfiguration(fileDialog.FileName)
            ' After loading, a new window takes the place of this one instead of these controls
            ' being updated in place.
            Dim newStart As New MainWindow
            newStart.Show()
            Close()
        End If

        fileDialog.Dispose()

    End Sub

End Class
