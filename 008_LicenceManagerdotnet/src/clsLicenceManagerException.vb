''' <summary>
''' An error of the licence manager, with its lm* error number from modLicenceManagerGlobal.
''' </summary>
Public Class clsLicenceManagerException
    Inherits ApplicationException

    Private m_shtErrorNumber As Short

    Public Sub New(ByVal ErrorNumber As Short, ByVal Message As String, Optional ByVal InnerException As Exception = Nothing)
        MyBase.New(Message, InnerException)
        m_shtErrorNumber = ErrorNumber
    End Sub

    Public ReadOnly Property ErrorNumber() As Short
        Get
            Return m_shtErrorNumber
        End Get
    End Property
End Class
