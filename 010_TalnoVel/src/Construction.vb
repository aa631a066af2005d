#Region "Imports Statements"
#End Region

''' <summary>
''' Summary of Construction. Represents One construction in SpecData.mdc file 
''' </summary>
''' <remarks><seealso cref="ProgressDetail">ProgressDetail</seealso> must be set with the proper PriceableItem, construction and progress period key before CostToDate can be used</remarks>
<Serializable()> _
Public Class Construction
    Implements iQUAVOVEXListable

#Region "\ Private Members \ "
    Private m_strKey As String
    Private m_strTitle As String
    Private m_dblAgreedCost As Double
    Private m_strTopLevelHeadingTitle As String
    ''' <summary>
    ''' Starts as an empty string, so VisibleKey reads as "" rather than Nothing until it is set.
    ''' </summary>
    Private m_strVisibleKey As String = ""
    Private m_bisSchedulerConstruction As Boolean
#End Region

#Region "\ Public Methods and Properties \"
    ''' <summary>
    ''' To identify a Construction a string variable is used. This string is a combination of the Job code and a number like "00005". 
    ''' The unique 13 characters long string represent one Construction. 
    ''' In the Spreadsheet the Index of the row that represent a Construction contains the unique string. 
    ''' The column variable is fixed to the Construction code
    ''' </summary>
    Public Property Index() As String Implements iQUAVOVEXListable.Index
        Get
            Return m_strKey
        End Get
        Set(ByVal value As String)
            m_strKey = value
        End Set
    End Property


    ''' <summary>
    ''' For use by user front ends, this is the "visible" key in the scheduler "works." NOTE: we want this to be the form number (m_strKey).  
    ''' This can be a combination of letters and numbers so a String is more appropriate than an Integer.  
    ''' Scheduler construction keys are also Strings.
    ''' </summary>
    ''' <value>scheduler construction key</value>
    ''' <returns>scheduler construction key</returns>
    Public Property VisibleKey() As String
        Get
            Return m_strVisibleKey
        End Get
        Set(ByVal value As String)
            m_strVisibleKey = value
        End Set
    End Property

    ''' <summary>
    ''' User defined text to make the construction more explicit inside the project. It is a free text 
    ''' </summary>
    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            m_strTitle = value
        End Set
    End Property

    ''' <summary>
    ''' Represent "Agreed Cost" [ $ ] of the construction. This value is known before the project is finished and can change in time. 
    ''' This value is imported from Specdata 
    ''' </summary>
    Public Property AgreedCost() As Double
        Get
            Return m_dblAgreedCost
        End Get
        Set(ByVal value As Double)
            m_dblAgreedCost = value
        End Set
    End Property


    ''' <summary>
    ''' A reference to the title of the folder in which this cons is contained
    ''' </summary>
    ''' <value>the title of the containing folder/construction</value>
    ''' <returns>returns the title of the containing folder/construction</returns>
    Public Property TopLevelHeadingTitle() As String
        Get
            Return m_strTopLevelHeadingTitle
        End Get
        Set(ByVal value As String)
            m_strTopLevelHeadingTitle = value
        End Set
    End Property

    ''' <summary>
    ''' "PS" sorts before every other key and equals another "PS". All other keys compare as
    ''' numbers, so "00012" comes after "5" (12 against 5 gives 1), unlike plain string order.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If TypeOf obj Is Construction Then
            Dim cons As Construction = CType(obj, Construction)

            If m_strKey = "PS" Then
                If cons.Index = "PS" Then
                    CompareTo = 0
                Else
                    CompareTo = -1
                End If
            ElseIf cons.Index = "PS" Then
                CompareTo = 1
            Else
                ' Both keys must convert with CInt. A non-numeric key other than "PS", or one
                ' beyond Integer range, throws here.
                CompareTo = CInt(m_strKey).CompareTo(CInt(cons.Index))
            End If
        Else
            ' Nothing also lands here, because TypeOf Nothing Is Construction is False.
            Throw New ArgumentException("object is not a Construction construct")
        End If
    End Function

    ''' <summary>
    ''' Copies values field by field. The copy has the same Index and so sorts in the same place as
    ''' the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Construction As New Construction
        With Construction
            .Index = Index
            .VisibleKey = VisibleKey
            .Title = Title
            .AgreedCost = AgreedCost
            .TopLevelHeadingTitle = TopLevelHeadingTitle
        End With
        Return Construction
    End Function

#End Region

End Class
