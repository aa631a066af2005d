''' <summary>
''' One stored option of the specification (the Options table), a key and its value.
''' </summary>
Public Class Options
    Inherits QUAVOVEXSpecObject

#Region "Members"

    ''' <summary>
    ''' The key is the row's identity; LookupRepository reads the row whose key is "InstalledUnits".
    ''' </summary>
    Private m_strOptionKey As String
    Private m_strOptionValue As String

#End Region

#Region "Properties"

    Public Property OptionKey() As String
        Get
            Return m_strOptionKey
        End Get
        Set(ByVal value As String)
            ' Nothing and "" count as equal here, so switching between them records no change.
            If Not value = m_strOptionKey Then
                Dim objOldValue As String = m_strOptionKey
                m_strOptionKey = value
                OnPropertyChanged("OptionKey", objOldValue)
            End If
        End Set
    End Property

    Public Property OptionValue() As String
        Get
            Return m_strOptionValue
        End Get
        Set(ByVal value As String)
            If Not value = m_strOptionValue Then
                Dim objOldValue As String = m_strOptionValue
                m_strOptionValue = value
                OnPropertyChanged("OptionValue", objOldValue)
            End If
        End Set
    End Property

#End Region

#Region "Entity Key"

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' A Nothing key concatenates as empty, giving the hash of "Options|", which matches
            ' GetEntityKey(Of Options)(Nothing).
            Return (Me.GetType.Name & "|" & Me.OptionKey).GetHashCode()
        End Get
    End Property

#End Region

#Region "Equals Override"
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return False
        If obj.GetType() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        ' Keys compare with case, so "installedunits" and "InstalledUnits" are different options,
        ' and two Nothing keys are equal.
        Return Object.Equals(Me.OptionKey, CType(obj, Options).OptionKey)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' A Nothing key hashes to 0, matching the Nothing case that Equals treats as equal.
        Return If(Me.OptionKey Is Nothing, 0, Me.OptionKey.GetHashCode())
    End Function
#End Region

End Class
