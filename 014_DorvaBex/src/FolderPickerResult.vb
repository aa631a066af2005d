''' <summary>
''' Pairs a selected folder path with the DialogResult the picker returned.
''' </summary>
Public Class FolderPickerResult
    Public Property SelectedPath As String
    Public Property ShowDialog As System.Windows.Forms.DialogResult

End Class
