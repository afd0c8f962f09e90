''' <summary>
''' Interaction logic for Window1.xaml: edits the five page templates.
''' </summary>
Partial Public Class Window1
    Inherits System.Windows.Window

    ''' <summary>
    ''' In userfilenames order, so box i holds userhtml(i).
    ''' </summary>
    Private ReadOnly templateBoxes As System.Windows.Controls.TextBox()

    Public Sub New()

        InitializeComponent()

        ' The order must match userfilenames, since both loops pair box i with file i by index;
        ' more file names than boxes would throw.
        templateBoxes = {headTextBox, headerTextBox, main1TextBox, main2TextBox, footerTextBox}
        simpleWebModule.ReadUserTemplates()
        For i As Integer = 0 To simpleWebModule.userfilenames.Length - 1
            templateBoxes(i).Text = simpleWebModule.AddLineBreaks(simpleWebModule.userhtml(i))
        Next

    End Sub

    ''' <summary>
    ''' Copies each box back into userhtml and overwrites the file named at the same index; relative
    ''' names resolve against the current directory.
    ''' </summary>
    Private Sub SaveTemplates()
        For i As Integer = 0 To simpleWebModule.userfilenames.Length - 1
            simpleWebModule.userhtml(i) = templateBoxes(i).Text
            System.IO.File.WriteAllText(simpleWebModule.userfilenames(i), simpleWebModule.userhtml(i))
        Next
    End Sub

    Private Sub SaveButtonClicked(sender As Object, e As System.Windows.RoutedEventArgs) Handles saveButton.Click
        SaveTemplates()
    End Sub

    Private Sub UpdateButtonClicked(sender As Object, e As System.Windows.RoutedEventArgs) Handles updateButton.Click
        ' Saving first means the HTML update runs only after the edited templates are stored in
        ' userhtml and written to disk.
        SaveTemplates()
        simpleWebModule.UpdateHTMLFiles()
    End Sub

    Private Sub CloseButtonClicked(sender As Object, e As System.Windows.RoutedEventArgs) Handles closeButton.Click
        ' Closes without saving, so any unsaved edits in the boxes are lost.
        Close()
    End Sub

End Class
