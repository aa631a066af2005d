''' <summary>
''' Pairs a chosen file name with the DialogResult the picker returned.
''' </summary>
Public Class FilePickerResult


    Public Property FileName As String

    Public Property ShowDialog As System.Windows.Forms.DialogResult

End Class
