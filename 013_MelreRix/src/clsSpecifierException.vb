''' <summary>
''' An exception that carries the editor's own error number, which the crash report writes at
''' the top of the report.
''' </summary>
Public Class clsSpecifierException
    Inherits ApplicationException

    Private m_intErrorNumber As Integer

    Public Sub New(ByVal intErrorNumber As Integer, ByVal strMessage As String, Optional ByVal objInner As Exception = Nothing)
        MyBase.New(strMessage, objInner)
        m_intErrorNumber = intErrorNumber
    End Sub

    Public ReadOnly Property ErrorNumber() As Integer
        Get
            Return m_intErrorNumber
        End Get
    End Property

End Class
