' Exception for web courier failures that can carry an EnuResponseCode alongside the message and
' inner exception; the code is set only at construction and read through ResponseCode.
Option Explicit On
Option Strict On

Public Class clsWebCourierException
    Inherits ApplicationException

#Region "Members"

    ''' <summary>
    ''' Stays at the enum's zero value when one of the first three constructors is used, so a
    ''' missing code looks the same as a zero code.
    ''' </summary>
    Private m_objResponseCode As Common.WebCourier.EnuResponseCode

#End Region

#Region "Constructors"

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub


    Public Sub New(ByVal message As String, ByVal responseCode As WELRONOR.Perspective.Common.WebCourier.EnuResponseCode)
        MyBase.New(message)
        m_objResponseCode = responseCode
    End Sub

    Public Sub New(ByVal message As String, ByVal responseCode As WELRONOR.Perspective.Common.WebCourier.EnuResponseCode, ByVal innerException As System.Exception)
        MyBase.New(message, innerException)
        m_objResponseCode = responseCode
    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property ResponseCode() As WELRONOR.Perspective.Common.WebCourier.EnuResponseCode
        Get
            Return m_objResponseCode
        End Get
    End Property

#End Region
End Class
