''' <summary>
''' A really simple wrapper for the Trade name. Typically used as the storage element for a dictionary
''' item
''' </summary>
''' <remarks></remarks>
Public Class Trade

    Private m_strName As String

    ''' <summary>
    ''' The name is stored exactly as given, even Nothing or empty.
    ''' </summary>
    Public Sub New(ByVal strName As String)
        m_strName = strName
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_strName
        End Get
    End Property

End Class
