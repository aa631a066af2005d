''' <summary>
''' A read-only rich text box that shows its parent's background, used for the inline help text
''' of the print options.
''' </summary>
Public Class TransparentRichTextBox
    Inherits RichTextBox

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        If Parent IsNot Nothing Then BackColor = Parent.BackColor
    End Sub
End Class
