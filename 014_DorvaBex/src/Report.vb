' Represents one report definition: a GUID key, a name, a report type from enumReportTypes, and
' which user created and last changed it and when. A setter stores a value only when it differs,
' and then passes the property name and the old value to OnPropertyChanged. CreateReport issues a
' fresh key and ties the report to a parent Specification. GetEntities uses that parent's cache to
' find the entities linked to this report through EntityReportLinkInfo records. Equality, hashing
' and EntityKey depend on ReportID alone.
Imports DorvaBex.Elements
Imports QUAVOVEXLogging.Elements
Imports System.ComponentModel

Public Class Report
    Inherits QUAVOVEXSpecObject

#Region "Enums"

    ''' <summary>
    ''' Each member has an explicit number because ReportEnum stores the Integer, so existing
    ''' numbers must not shift; an unset ReportEnum is 0, which is CUSTOM.
    ''' </summary>
    Public Enum enumReportTypes As Integer
        CUSTOM = 0
        DESIGN = 1
        SELECTION = 2
        WORK_TO_EXISTING = 3
        CONTRACTOR_DESIGN = 4
        GENERIC_SPECIFICATION = 5
        HEALTH_AND_SAFETY = 6
        ENVIRONMENTAL_ISSUES = 7
        CONTRACTURAL_ARRANGEMENTS = 8
        PRELIM_CONTRACT_CODE = 9
        OFFICE_MASTER_TAG = 10
    End Enum

#End Region

#Region "Private Members"

    '-------------------------------------------------------------------
    '-- Reports

    ' Reports.ReportID (Primary key)
    Private m_objReportID As Guid
    ' Reports.ReportName
    Private m_strReportName As String
    ' Reports.ReportEnum
    Private m_enumReportEnum As enumReportTypes
    'Reports.CreatedUserID
    Private m_strCreatedUserID As String
    'Reports.LastModifiedUserID
    Private m_strLastModifiedUserID As String
    'Reports.CreatedDate
    Private m_objCreatedDate As Date?
    'Reports.LastModifiedDate
    Private m_objLastModifedDate As Date?

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Create a report
    ''' </summary>
    Public Shared Function CreateReport(ByVal objParent As Specification) As Report
        ' ReportEnum is not set here, so a new report starts as CUSTOM. Assigning the fresh GUID
        ' through the property raises a ReportID change from Guid.Empty.
        Dim objReport As New Report
        objReport.ReportID = Guid.NewGuid()
        objReport.ParentSpec = objParent
        Return objReport
    End Function

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Reports.ReportID
    ''' </summary>
    Public Property ReportID As Guid
        Get
            Return m_objReportID
        End Get
        Set(ByVal value As Guid)
            ' Guid = compares by value, so assigning the current key again raises no notification.
            If Not value = m_objReportID Then
                Dim objOldVal As Guid = m_objReportID
                m_objReportID = value
                OnPropertyChanged("ReportID", objOldVal)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reports.ReportName
    ''' </summary>
    Public Property ReportName As String
        Get
            Return m_strReportName
        End Get
        Set(ByVal value As String)
            ' Nothing and an empty string compare equal with VB's <>, so switching a name between
            ' them is not stored or reported.
            If value <> m_strReportName Then
                Dim objOldVal As String = m_strReportName
                m_strReportName = value
                OnPropertyChanged("ReportName", objOldVal)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Report.ReportEnum
    ''' </summary>
    Public Property ReportEnum As enumReportTypes
        Get
            Return m_enumReportEnum
        End Get
        Set(value As enumReportTypes)
            ' Enum values compare as their Integers, so setting the current type again is ignored.
            If Not value = m_enumReportEnum Then
                Dim objOldVal As enumReportTypes = m_enumReportEnum
                m_enumReportEnum = value
                OnPropertyChanged("ReportEnum", objOldVal)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Report.CreatedUserID
    ''' </summary>
    Public Property CreatedUserID As String
        Get
            Return m_strCreatedUserID
        End Get
        Set(ByVal value As String)
            If value <> m_strCreatedUserID Then
                Dim objOldVal As String = m_strCreatedUserID
                m_strCreatedUserID = value
                OnPropertyChanged("CreatedUserID", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Report.LastModifiedUserID
    ''' </summary>
    Public Property LastModifiedUserID As String
        Get
            Return m_strLastModifiedUserID
        End Get
        Set(ByVal value As String)
            If value <> m_strLastModifiedUserID Then
                Dim objOldVal As String = m_strLastModifiedUserID
                m_strLastModifiedUserID = value
                OnPropertyChanged("LastModifiedUserID", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Report.CreatedDate
    ''' </summary>
    Public Property CreatedDate As Date?
        Get
            Return m_objCreatedDate
        End Get
        Set(ByVal value As Date?)
            ' Reading through the getter gives the field's value; Nullable Equals treats two empty
            ' values as equal, so clearing an empty date raises nothing.
            If Not CreatedDate.Equals(value) Then
                Dim objOldVal As Date? = m_objCreatedDate
                m_objCreatedDate = value
                OnPropertyChanged("CreatedDate", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Report.LastModifiedDate
    ''' </summary>
    Public Property LastModifedDate As Date?
        Get
            Return m_objLastModifedDate
        End Get
        Set(ByVal value As Date?)
            ' Same rule as CreatedDate: an equal date, or empty replacing empty, is skipped.
            If Not LastModifedDate.Equals(value) Then
                Dim objOldVal As Date? = m_objLastModifedDate
                m_objLastModifedDate = value
                OnPropertyChanged("LastModifedDate", objOldVal)
            End If
        End Set
    End Property

#End Region

#Region "Methods"

    Public Function GetEntities() As Entity()
        ' Reads every cached EntityReportLinkInfo, keeps those whose ReportID matches this one,
        ' and returns their EntityLink values in the order the cache yields them. With no links
        ' the result is an empty array, and a link listed twice yields its entity twice.
        ' ParentSpec must be set, as CreateReport does, or the call fails on Nothing.
        Return ParentSpec.CacheAccessor.Read(Of EntityReportLinkInfo)() _
                    .Where(Function(l As EntityReportLinkInfo) l.ReportID = ReportID) _
                    .Select(Function(l As EntityReportLinkInfo) l.EntityLink) _
                    .ToArray()
    End Function

#End Region

#Region "Overrides"

    ''' <summary>
    ''' Determines if two instances of Report are equal.
    ''' </summary>
    ''' <param name="obj"></param>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf obj.GetType() IsNot Me.GetType() Then
            ' Other runtime types, subclasses included, go to the base class's Equals.
            Return MyBase.Equals(obj)
        Else
            Dim objTemp As Report = DirectCast(obj, Report)
            ' Compares the boxed Guid values, so separately loaded copies of one report are equal.
            Return Object.Equals(Me.ReportID, objTemp.ReportID)
        End If
    End Function

    ''' <summary>
    ''' Gets the hash code for this instance.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        ' Uses the same field as Equals; changing ReportID while the report is stored as a hash
        ' key would hide it from lookup.
        Return Me.ReportID.GetHashCode()
    End Function

    ''' <summary>
    ''' Gets the primary key for this instance.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The type name prefix separates this key from a PrintReport with the same GUID:
            ' "Report|" plus the hyphenated GUID here, against "PrintReport|" plus the same text
            ' there.
            Dim strKey As String = Me.GetType().Name & "|" & Me.ReportID.ToString()
            Return strKey.GetHashCode()
        End Get
    End Property

#End Region

End Class
