' Shows a progress form for long-running code. The caller updates it through SetPBValue, InfoText
' and ProgressText, and checks CancelOperation, which the Cancel button or the Escape key sets to
' True. Each new instance stores itself in a shared field exposed by CurrentProgressBar, so other
' code can reach the latest opened form without holding a reference. Closing the form clears that
' field. SetPBValue pumps window messages after each update, so the form repaints and cancel
' clicks are handled while the caller's loop keeps the UI thread busy.
Imports System.Windows.Forms
Public Class frmProgressBar

    ''' <summary>
    ''' Holds the most recently constructed instance. It is shared by all instances and reset to
    ''' Nothing when any of them closes.
    ''' </summary>
    Private Shared m_objCurrentProgressBar As frmProgressBar

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'me is used to provide access to the current object from outside the object
        m_objCurrentProgressBar = Me

    End Sub

#Region " Public Interface "
    ''' <summary>
    ''' Latched flag: once Cancel or Escape sets it, it stays True for the life of this form,
    ''' because nothing here resets it.
    ''' </summary>
    Private m_bCancelOperation As Boolean = False

    Public ReadOnly Property CancelOperation() As Boolean
        Get
            Return m_bCancelOperation
        End Get
    End Property

    Public ReadOnly Property GetCancelButton() As Button
        Get
            Return btnCancel
        End Get
    End Property

    Public ReadOnly Property GetProgressBarUc() As ucProgressBar
        Get
            Return Me.UcProgressBar1
        End Get
    End Property

    Public Sub SetPBValue(ByVal value As Integer)
        UcProgressBar1.Value = value
        ' Processes pending window messages so the bar repaints and a Cancel click can set the
        ' flag before the caller checks again.
        Application.DoEvents()
    End Sub

    Public WriteOnly Property InfoText() As String
        Set(ByVal Value As String)
            lblMessage.Text = Value
            ' The text is assigned before trimming because DoEllipses measures the label's current
            ' text.
            DoEllipses(lblMessage)
        End Set
    End Property

    Public WriteOnly Property ProgressText() As String
        Set(ByVal Value As String)
            UcProgressBar1.ProgressText = Value
        End Set
    End Property

    Private Sub btnCancel_Click(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) Handles btnCancel.Click
        m_bCancelOperation = True
    End Sub

    Private Sub frmProgressBar_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            m_bCancelOperation = True
        End If
    End Sub

    Private Sub frmProgressBar_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_objCurrentProgressBar = Nothing
    End Sub

    Public Shared ReadOnly Property CurrentProgressBar() As frmProgressBar
        Get
            Return m_objCurrentProgressBar
        End Get
    End Property

    ''' <summary>
    ''' Trims the label text to fit on one line. If the text is wider than the label, the ellipsis
    ''' width is subtracted from the available width. MeasureString then reports how many characters
    ''' fit in the remaining space, and those characters plus "..." replace the text. Text that
    ''' already fits is left untouched.
    ''' </summary>
    Private Sub DoEllipses(ByVal objLabel As Label)
        ' Dimension variables.
        Dim intCharsFitted As Integer
        Dim intLinesFilled As Integer

        Dim MyFont As System.Drawing.Font
        Dim MySize As System.Drawing.SizeF
        Dim MyFormat As System.Drawing.StringFormat
        Dim MyNewSize As New System.Drawing.SizeF
        MyFont = objLabel.Font
        MySize = New SizeF(objLabel.Width, objLabel.Height)

        MyFormat = New StringFormat

        ' Tell Draw String how to size itself.
        MyFormat.FormatFlags = StringFormatFlags.NoWrap
        Dim formGraphics As Graphics
        formGraphics = objLabel.CreateGraphics()
        ' This measurement uses no NoWrap format and only decides whether trimming is needed at
        ' all.
        If (formGraphics.MeasureString(objLabel.Text, objLabel.Font).Width <= objLabel.Width) Then
        Else
            ' Reserves room for the appended "..." so the trimmed text and the ellipsis together
            ' still fit the label.
            MySize.Width -= formGraphics.MeasureString("...", MyFont).Width
            MyNewSize = formGraphics.MeasureString(objLabel.Text, MyFont, MySize, MyFormat, intCharsFitted, intLinesFilled)
            ' Keeps the characters that fit beside the ellipsis, then appends "...".
            objLabel.Text = Mid(objLabel.Text, 1, intCharsFitted) & "..."
        End If
        ' Releases the Graphics and the StringFormat, since both hold drawing resources.
        formGraphics.Dispose()
        MyFormat.Dispose()
    End Sub

    Public Property CancelButtonVisible() As Boolean
        Get
            Return Me.btnCancel.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.btnCancel.Visible = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Exposes the protected CenterToScreen so code outside the form can centre it.
    ''' </summary>
    Public Sub CentreToScreen()
        Me.CenterToScreen()
    End Sub

End Class
