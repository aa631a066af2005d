#Region "Imports Statements"
#End Region


''' <summary>
''' The class contains the information related to a specific Progress Period on the project 
''' From a practical point of view one progress period is the time between to summary that tracking user do on the progress payment payed by the client. 
''' In the worksheet this method do not have any major date representation. The dates are contained inside the Index 
''' </summary>
<Serializable()> _
Public Class ProgressPeriod
    Implements iQUAVOVEXListable

#Region " Members "

    Private m_strKey As String 'identification
    Private m_strTitle As String 'Description or Title
    Private m_strFilePathToProgressPayment As String
    Private m_datDateStart As Date
    Private m_datDateEnd As Date

#End Region

#Region " Methods and Properties "

    '----------------------------------------------------------------------------------------------------
    ' To identify the Progress Period, a string variable is used. This string is composed by the start 
    ' date and end date for the progress period written in the standard international format. As a result
    ' the string has the following structures: YYYYMMDD_YYYYMMDD (one underscore divides the two parts 
    ' of the index). Where YYYY is the year, MM is the month and dd is the day. 
    ' In the spreadsheet the Index of the column that represent a PporgressPeriod contains the unique 
    ' string. The row variable is fixed in cell "I2" 
    ' EXAMPLE: A Progress Period that starts from 12/05/2003 and ends on 10/12/2006 has 
    '              the index 20030512_20061210 
    '----------------------------------------------------------------------------------------------------
    Public Property Index() As String Implements iQUAVOVEXListable.Index
        Get
            Return m_strKey
        End Get
        Set(ByVal Value As String)
            m_strKey = Value
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    ' Not used for now. Wait to know what will be wanted when frontend will be available or 
    ' if someone wants to leave the old Title inside spreadsheet 
    '----------------------------------------------------------------------------------------------------
    Public Property Title() As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal Value As String)
            m_strTitle = Value
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------
    ' Stores the full path (m_strFilePathToProgressPayment), including file name, of the Progress Payment
    ' that was applied to the project at this Progress Period. It is suggested that in MS Windows file are
    ' identified by file paths such as "c:\progressPayment001.dat"
    ' To properly define paths for files external to the application, an addin was added to VB 6.
    ' The addin automatically defines a path on the branch of the drive where the application 
    ' resides at compile-time. this way no specific allocation to the hard drive is required. however it is
    ' up to this application to store multiple project files into one structure. This will lead to several
    ' different project files to share the same progress payment file. 
    ' IF NEEDED: in the spreadsheet, we will store this variable in cell "I3"
    '             in the scheduler we will store this variable in column "Payment Name"
    '----------------------------------------------------------------------------------------------------
    Public Property FilePathToProgressPayment() As String
        Get
            Return m_strFilePathToProgressPayment
        End Get
        Set(ByVal value As String)
            m_strFilePathToProgressPayment = value
        End Set
    End Property

    '----------------------------------------------------------------------------------------------------

    Public Function CompareTo(ByVal PPeriod As Object) As Integer _
     Implements IComparable.CompareTo

        ' Keys are fixed-width YYYYMMDD_YYYYMMDD, so string order equals date order, first by
        ' start date and then by end date. "20030512_20061210" comes before "20040101_20040301"
        ' however long either period runs.
        Try
            Dim OtherPeriod As ProgressPeriod = CType(PPeriod, ProgressPeriod)
            ' A period whose Index is Nothing compares as an empty string, so it sorts before
            ' every keyed period.
            If Me.Index = OtherPeriod.Index Then
                Return 0
            ElseIf Me.Index > OtherPeriod.Index Then
                Return 1
            ElseIf Me.Index < OtherPeriod.Index Then
                Return -1
            End If
        Catch ex As InvalidCastException
            ' Only a wrong argument type becomes ArgumentException. A Nothing argument passes the
            ' cast, fails on .Index and comes out as the general Exception below.
            Throw New ArgumentException("object is not a Progress period")
        Catch ex As Exception
            ' Every other failure surfaces with this one message and no inner exception.
            Throw New Exception("Couldn't compare Progress Period objects")
        End Try

        ' Nothing as an Integer is 0, the same result as equal keys.
        Return Nothing

    End Function

    ''' <summary>
    ''' The key carries both dates, so the copy sorts in the same place as the original.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim newProgressPeriod As New ProgressPeriod
        With newProgressPeriod
            .Index = Index()
            .Title = Title()
            .FilePathToProgressPayment = FilePathToProgressPayment()
        End With

        Return newProgressPeriod

    End Function

#End Region


End Class
