' Image button control that swaps its BackgroundImage among enabled, disabled, hover and pressed
' images as its own enabled flag and the mouse change, and resizes itself to fit whichever image
' is shown. Its Enabled property and Click event shadow the base members, so the underlying
' control keeps getting mouse events while "disabled"; MouseMove uses that to show the disabled
' image. Click is raised from MouseUp only while enabled. The ShouldSerialize functions tell the
' designer to save only the images that are set, and to save the tooltip every time.
Option Strict On
Option Explicit On
Option Infer Off
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<ComVisible(False)> _
<DefaultEvent("Click")> _
Partial Public Class ucQUAVOVEXButton
    Inherits UserControl
#Region "Events"
    ''' <summary>
    ''' Shadows the base Click and is raised with Nothing as its EventArgs, so handlers must not use
    ''' e.
    ''' </summary>
    Public Event Click(ByVal sender As Object, ByVal e As EventArgs)

#End Region

#Region "Members"

    Private m_objEnabledImage As Image

    Private m_objDisabledImage As Image

    Private m_objHoverImage As Image

    Private m_objMouseDownImage As Image

    Private m_strToolTipText As String

    ''' <summary>
    ''' Starts False, so the button shows and acts as disabled until Enabled is set to True.
    ''' </summary>
    Private m_bEnabled As Boolean

#End Region

#Region "Button Images"

    ''' <summary>
    ''' The new image is shown at once only while enabled; otherwise it is kept for the Enabled
    ''' setter and MouseLeave.
    ''' </summary>
    Public Property EnabledImage() As Image
        Get

            Return m_objEnabledImage

        End Get
        Set(ByVal value As Image)

            m_objEnabledImage = value

            If Me.Enabled Then

                Me.BackgroundImage = m_objEnabledImage

            End If

        End Set
    End Property
    ''' <summary>
    ''' Designer convention: an image that is Nothing is not written to the form's designer code.
    ''' </summary>
    Public Function ShouldSerializeEnabledImage() As Boolean

        If m_objEnabledImage IsNot Nothing Then

            Return True

        Else

            Return False

        End If

    End Function

    Public Property DisabledImage() As Image
        Get

            Return m_objDisabledImage

        End Get
        Set(ByVal value As Image)

            m_objDisabledImage = value

            If Not Me.Enabled Then

                Me.BackgroundImage = m_objDisabledImage

            End If

        End Set
    End Property
    Public Function ShouldSerializeDisabledImage() As Boolean

        If m_objDisabledImage IsNot Nothing Then

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Only stored; it is shown on the next MouseEnter or MouseMove while enabled.
    ''' </summary>
    Public Property HoverImage() As Image
        Get

            Return m_objHoverImage

        End Get
        Set(ByVal value As Image)

            m_objHoverImage = value

        End Set
    End Property
    Public Function ShouldSerializeHoverImage() As Boolean

        If m_objHoverImage IsNot Nothing Then

            Return True

        Else

            Return False

        End If

    End Function

    Public Property MouseDownImage() As Image
        Get

            Return m_objMouseDownImage

        End Get
        Set(ByVal value As Image)

            m_objMouseDownImage = value

        End Set
    End Property
    Public Function ShouldSerializeMouseDownImage() As Boolean

        If m_objMouseDownImage IsNot Nothing Then

            Return True

        Else

            Return False

        End If

    End Function

#End Region

#Region "Events"

    Private Sub ucQUAVOVEXButton_BackgroundImageChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.BackgroundImageChanged

        If Me.BackgroundImage IsNot Nothing Then
            ' The control takes the image's size; clearing the image leaves the current size.
            Me.Size = Me.BackgroundImage.Size
        End If

    End Sub

    Private Sub ucQUAVOVEXButton_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown

        If Me.Enabled Then

            ' If no pressed image is set, the background is cleared and the size stays the same.
            Me.BackgroundImage = m_objMouseDownImage

        End If

    End Sub

    Private Sub ucQUAVOVEXButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseEnter

        If Me.Enabled Then

            Me.BackgroundImage = m_objHoverImage

        End If

        ' The tooltip is registered again on every enter, even with empty text, unlike the ToolTip
        ' setter.
        ttToolTip.RemoveAll()
        ttToolTip.SetToolTip(Me, m_strToolTipText)

    End Sub

    Private Sub ucQUAVOVEXButton_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MouseLeave

        If Me.Enabled Then

            Me.BackgroundImage = m_objEnabledImage

        End If

    End Sub

    Private Sub ucQUAVOVEXButton_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove

        If Me.Enabled Then

            ' Comparing references avoids assigning the same image again on every move; a move
            ' after MouseDown also puts the hover image back in place of the pressed one.
            If Me.BackgroundImage IsNot m_objHoverImage Then

                Me.BackgroundImage = m_objHoverImage

            End If

        Else

            If Me.BackgroundImage IsNot m_objDisabledImage Then

                Me.BackgroundImage = m_objDisabledImage

            End If

        End If

    End Sub

    Private Sub ucQUAVOVEXButton_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp

        If Me.Enabled Then

            ' This is raised on mouse-up even if the pointer has left the control; the image is
            ' fixed later by MouseMove or MouseLeave.
            RaiseEvent Click(sender, Nothing)

        End If

    End Sub

#End Region

#Region "Tooltips"

    Public Property ToolTip() As String
        Get
            Return m_strToolTipText
        End Get
        Set(ByVal value As String)

            m_strToolTipText = value

            ttToolTip.RemoveAll()

            ' Nothing <> "" is False in VB, so both Nothing and an empty string leave the control
            ' without a tooltip.
            If m_strToolTipText <> "" Then

                ttToolTip.SetToolTip(Me, m_strToolTipText)

            End If

        End Set
    End Property
    Public Function ShouldSerializeToolTip() As Boolean

        Return True

    End Function

#End Region

#Region "Enabled"

    ''' <summary>
    ''' This shadows Control.Enabled, so only the images and the Click event react to it, and the
    ''' base control stays enabled.
    ''' </summary>
    Public Property Enabled() As Boolean
        Get
            Return m_bEnabled
        End Get
        Set(ByVal value As Boolean)

            m_bEnabled = value

            If m_bEnabled Then

                Me.BackgroundImage = m_objEnabledImage

            Else

                Me.BackgroundImage = m_objDisabledImage

            End If

        End Set
    End Property

#End Region

End Class
