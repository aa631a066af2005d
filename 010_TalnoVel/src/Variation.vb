''' <summary>
''' Holds one variation's record: a key, a title, an optional path to an additional-information
''' file, and three cost figures (estimated, claimed and agreed). Key and the interface property
''' Index read and write the same field, so code that works through the listable interface and code
''' that uses Key always see the same identifier. Clone builds a new instance and copies all six
''' values into it through the public properties. The class is marked serializable, so instances can
''' go through standard .NET serialization.
''' </summary>
<Serializable()>
Public Class Variation
    Implements iQUAVOVEXListable

#Region "Member Attributes"
    ''' <summary>
    ''' Backing field shared by Key and Index, so the two properties can never hold different
    ''' values.
    ''' </summary>
    Dim m_strKey As String
#End Region

#Region "Properties"

    Public Property Key() As String
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property

#End Region

#Region "iQUAVOVEXListable Interface"
    ''' <summary>
    ''' Interface alias for Key; for example, setting Index to "V3" makes Key return "V3" as well.
    ''' </summary>
    Public Property Index() As String Implements iQUAVOVEXListable.Index
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property

    Private m_strTitle As String

    ''' <summary>The name of the variation</summary>
    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            m_strTitle = value
        End Set
    End Property

    Private m_strFilePathToAI As String
    ''' <summary>Path to the file for additional information, if one exists.</summary>
    Public Property FilePathToAI() As String
        Get
            Return m_strFilePathToAI
        End Get
        Set(ByVal value As String)
            m_strFilePathToAI = value
        End Set
    End Property

    Private m_dblEstimatedCost As Double
    ''' <summary>The estimated cost of the variation</summary>
    Public Property EstimatedCost() As Double
        Get
            Return m_dblEstimatedCost
        End Get
        Set(ByVal value As Double)
            m_dblEstimatedCost = value
        End Set
    End Property

    Private m_dblClaimedCost As Double
    ''' <summary>The estimated value of the variation</summary>
    Public Property ClaimedCost() As Double
        Get
            Return m_dblClaimedCost
        End Get
        Set(ByVal value As Double)
            m_dblClaimedCost = value
        End Set
    End Property

    Private m_dblAgreedCost As Double
    ''' <summary>The final agreed v</summary>
    Public Property AgreedCost() As Double
        Get
            Return m_dblAgreedCost
        End Get
        Set(ByVal value As Double)
            m_dblAgreedCost = value
        End Set
    End Property

    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements iQUAVOVEXListable.CompareTo

    End Function

    ''' <summary>
    ''' Shallow copy made through the setters; assigning Key also sets the clone's Index because
    ''' both use one field, so only six assignments are needed.
    ''' </summary>
    Public Function Clone() As Object Implements iQUAVOVEXListable.Clone
        Dim newVariation As New Variation
        newVariation.Key = Key
        newVariation.Title = Title
        newVariation.FilePathToAI = FilePathToAI
        newVariation.EstimatedCost = EstimatedCost
        newVariation.ClaimedCost = ClaimedCost
        newVariation.AgreedCost = AgreedCost
        Return newVariation
    End Function

#End Region

End Class
