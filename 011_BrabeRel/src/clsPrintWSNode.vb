''' <summary>
''' CLASS        : BrabeRel.clsPrintWSNode
'''
''' Description  : This class holds details about a worsection that is being selected for printing
''' </summary>
Public Class clsPrintWSNode

#Region "Variables"

    ''' <summary>
    ''' The fields have no initialisers, so both keys read as Nothing and IsGroup as False until the
    ''' properties are assigned.
    ''' </summary>
    Private m_strGroupKey As String
    Private m_strWorksectionKey As String
    Private m_bIsGroup As Boolean

#End Region

#Region "Properties"

    Public Property GroupKey() As System.String
        Get
            Return m_strGroupKey
        End Get
        Set(ByVal Value As System.String)
            m_strGroupKey = Value
        End Set
    End Property


    Public Property WorksectionKey() As System.String
        Get
            Return m_strWorksectionKey
        End Get
        Set(ByVal Value As System.String)
            m_strWorksectionKey = Value
        End Set
    End Property


    ''' <summary>
    ''' A plain flag: nothing here ties it to whether WorksectionKey is set, so callers must keep
    ''' the two consistent.
    ''' </summary>
    Public Property IsGroup() As System.Boolean
        Get
            Return m_bIsGroup
        End Get
        Set(ByVal Value As System.Boolean)
            m_bIsGroup = Value
        End Set
    End Property


#End Region

End Class
