''' <summary>
''' The progress bar drawn on frmProgressBar: a bar in ProgressBarColor filled from Minimum to
''' Value, with ProgressText or the percentage written over it.
''' </summary>
Public Class ucProgressBar
    Inherits UserControl

    Public Enum BorderType
        None
        Flat
    End Enum

    Private m_enBorderStyle As BorderType = BorderType.Flat
    Private m_intMinimum As Integer = 0
    Private m_intMaximum As Integer = 100
    Private m_intValue As Integer = 0
    Private m_colProgressBar As Color = Color.Navy
    Private m_bShowPercent As Boolean = True
    Private m_strProgressText As String = ""

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint makes OnPaint draw the whole control. Double
        ' buffering stops flicker, and ResizeRedraw repaints on every resize.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
    End Sub

    ''' <summary>
    ''' Shadows hides UserControl.BorderStyle only when the control is used as ucProgressBar;
    ''' through a UserControl reference the base property is used.
    ''' </summary>
    Public Shadows Property BorderStyle() As BorderType
        Get
            Return m_enBorderStyle
        End Get
        Set(ByVal Value As BorderType)
            m_enBorderStyle = Value
            Invalidate()
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Return m_intMinimum
        End Get
        Set(ByVal Value As Integer)
            m_intMinimum = Value
            ' Both range setters keep Minimum <= Maximum by moving the other bound.
            If m_intMaximum < Value Then m_intMaximum = Value
            ' Assigning Value again clamps it into the new range and repaints. For example, Value
            ' 80 becomes 50 when Maximum is set to 50.
            Me.Value = m_intValue
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Return m_intMaximum
        End Get
        Set(ByVal Value As Integer)
            m_intMaximum = Value
            If m_intMinimum > Value Then m_intMinimum = Value
            Me.Value = m_intValue
        End Set
    End Property

    ''' <summary>
    ''' Kept between Minimum and Maximum.
    ''' </summary>
    Public Property Value() As Integer
        Get
            Return m_intValue
        End Get
        Set(ByVal Value As Integer)
            ' Clamped into range, so -5 with Minimum 0 stores 0.
            m_intValue = Math.Max(m_intMinimum, Math.Min(m_intMaximum, Value))
            Invalidate()
        End Set
    End Property

    Public Property ProgressBarColor() As Color
        Get
            Return m_colProgressBar
        End Get
        Set(ByVal Value As Color)
            m_colProgressBar = Value
            Invalidate()
        End Set
    End Property

    Public Property ShowPercent() As Boolean
        Get
            Return m_bShowPercent
        End Get
        Set(ByVal Value As Boolean)
            m_bShowPercent = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Shown on the bar in place of the percentage while it is not empty.
    ''' </summary>
    Public Property ProgressText() As String
        Get
            Return m_strProgressText
        End Get
        Set(ByVal Value As String)
            m_strProgressText = Value
            Invalidate()
        End Set
    End Property

    Private ReadOnly Property Percent() As Integer
        Get
            ' An empty range would divide by zero, so it reports 0%.
            If m_intMaximum = m_intMinimum Then Return 0
            ' For example, Minimum 0, Maximum 200 and Value 50 give 25. CInt rounds half to even,
            ' so 12.5 gives 12.
            Return CInt(100 * (m_intValue - m_intMinimum) / (m_intMaximum - m_intMinimum))
        End Get
    End Property

    ''' <summary>
    ''' The text written over the bar.
    ''' </summary>
    Private ReadOnly Property DisplayText() As String
        Get
            If Not String.IsNullOrEmpty(m_strProgressText) Then Return m_strProgressText
            If m_bShowPercent Then Return Percent & "%"
            Return ""
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim rctInner As Rectangle = ClientRectangle
        ' DrawRectangle draws one pixel wider and taller than the rectangle it is given. Shrinking
        ' by one keeps the border inside the client area.
        rctInner.Width -= 1
        rctInner.Height -= 1
        Dim rctBar As Rectangle = rctInner
        ' For example, an inner width of 199 at 25% gives CInt(49.75), which is 50 pixels.
        rctBar.Width = CInt(rctInner.Width * Percent / 100)
        Using objBrush As New SolidBrush(m_colProgressBar)
            e.Graphics.FillRectangle(objBrush, rctBar)
        End Using
        Select Case m_enBorderStyle
            Case BorderType.Flat
                e.Graphics.DrawRectangle(Pens.Gray, rctInner)
        End Select
        ' The text is drawn last, centred on the whole client area, so it sits over both the bar
        ' and the border.
        TextRenderer.DrawText(e.Graphics, DisplayText, Font, ClientRectangle, ForeColor, _
                              TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

End Class
