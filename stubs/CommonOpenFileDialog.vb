' Stand-in for the Windows API Code Pack's folder picker, which no package registry here serves.
' It holds only the members MainWindow calls and hands the folder choice on to
' System.Windows.Forms.FolderBrowserDialog.
Namespace Global.Microsoft.WindowsAPICodePack.Dialogs

    Public Enum CommonFileDialogResult
        Ok
        Cancel
    End Enum

    Public Class CommonOpenFileDialog
        Implements System.IDisposable

        Private ReadOnly folderDialog As New System.Windows.Forms.FolderBrowserDialog

        Public Property InitialDirectory As String
        Public Property IsFolderPicker As Boolean

        Public ReadOnly Property FileName As String
            Get
                Return folderDialog.SelectedPath
            End Get
        End Property

        Public Function ShowDialog() As CommonFileDialogResult
            folderDialog.SelectedPath = InitialDirectory
            If folderDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Return CommonFileDialogResult.Ok
            End If
            Return CommonFileDialogResult.Cancel
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            folderDialog.Dispose()
        End Sub
    End Class

End Namespace
