#Region "Imports Statements"
#End Region

''' <summary>
''' Manage the Progress Details sheet values of the Cost detail for a specific PriceableItem and ProgressPeriod
''' It is used by the EditProgress frame of the program to show value for specific cost 
''' It contains the cost spent in the current Progress Period for the specific PriceableItem. 
''' </summary>
<Serializable()> _
Public Class ProgressDetail
    Implements iQUAVOVEXListable

#Region "\ Private Members \ "

    Private m_strPriceableItemKey As String
    Private m_strProgressPeriodKey As String
    Private m_dblCostToDate As Double
    Private m_enItemType As SchedulerPriceableItemType
    ''' <summary>
    ''' A new detail starts as not complete.
    ''' </summary>
    Private m_boolIsComplete As Boolean = False

#End Region

#Region "\ Public Methods and Properties \ "

    Public Property ItemType() As SchedulerPriceableItemType

        Get
            Return m_enItemType
        End Get
        Set(ByVal value As SchedulerPriceableItemType)
            m_enItemType = value
        End Set
    End Property

    Public Property PriceableItemKey() As String
        Get
            Return m_strPriceableItemKey
        End Get
        Set(ByVal value As String)
            m_strPriceableItemKey = value
        End Set
    End Property


    Public Property ProgressPeriodKey() As String
        Get
            Return m_strProgressPeriodKey
        End Get
        Set(ByVal value As String)
            m_strProgressPeriodKey = value
        End Set
    End Property


    Public Property CostToDate() As Double
        Get
            Return m_dblCostToDate
        End Get
        Set(ByVal value As Double)
            m_dblCostToDate = value
        End Set
    End Property

    Public Property ItemComplete() As Boolean
        Get
            Return m_boolIsComplete
        End Get
        Set(ByVal value As Boolean)
            m_boolIsComplete = value
        End Set
    End Property

    ''' <summary>
    ''' Derived, never stored: item key, an underscore, then period key. Item "A1" in period
    ''' "20030512_20061210" gives "A1_20030512_20061210". The setter discards its value, so change
    ''' the two keys instead.
    ''' </summary>
    Public Property Index() As String Implements iQUAVOVEXListable.Index
        Get
            Return m_strPriceableItemKey & "_" & m_strProgressPeriodKey
        End Get
        Set(ByVal Value As String)
            'do nothing
        End Set
    End Property

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

    End Function

    ''' <summary>
    ''' Copies all five fields, so the clone's Index matches the original's and it stands for the
    ''' same item and period pair.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim ProgressDetail As New ProgressDetail
        With ProgressDetail
            .PriceableItemKey = PriceableItemKey
            .ProgressPeriodKey = ProgressPeriodKey
            .CostToDate = CostToDate
            .ItemType = ItemType
            .ItemComplete = ItemComplete
        End With
        Return ProgressDetail
    End Function

#End Region

End Class
