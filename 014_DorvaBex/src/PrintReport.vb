' Holds one stored print report: a GUID key, a title, an XML body, and which user created and last
' changed it and when. A setter stores a value only when it differs from the field, and then
' passes the property name and the previous value to OnPropertyChanged from the base class.
' CreatePrintReport gives a new instance a fresh key and ties it to a parent Specification.
' Equality, the hash code and EntityKey all come from ReportID alone.
Imports System.Xml
Imports QUAVOVEXLogging
Imports QUAVOVEXLogging.Elements
Imports System.Security.Cryptography
Imports QUAVOVEXMultiplayerManager

''' <summary>
''' A bare New PrintReport() has Guid.Empty as its key, so all such instances compare equal until
''' ReportID is set; CreatePrintReport avoids this.
''' </summary>
Public Class PrintReport
    Inherits QUAVOVEXSpecObject

#Region "Private Members"

    '-------------------------------------------------------------------
    '-- PrintReports

    'PrintReports.ReportID (Primary key)
    Private m_objReportID As Guid
    'PrintReports.Title
    Private m_strTitle As String
    'PrintReports.XML
    Private m_strXML As String
    'PrintReports.CreatedUserID
    Private m_strCreatedUserID As String
    'PrintReports.LastModifiedUserID
    Private m_strLastModifiedUserID As String
    'PrintReports.CreatedDate
    Private m_objCreatedDate As Date?
    'PrintReports.LastModifiedDate
    Private m_objLastModifedDate As Date?

#End Region

#Region "Generated Properties"

    ''' <summary>
    ''' PrintReports.ReportID
    ''' </summary>
    Public Property ReportID As Guid
        Get
            Return m_objReportID
        End Get
        Set(ByVal value As Guid)
            ' Guid.Equals compares by value, so assigning the current key again raises no
            ' notification; the old value is kept so OnPropertyChanged receives what was replaced.
            If Not value.Equals(m_objReportID) Then
                Dim objOldVal As Guid = m_objReportID
                m_objReportID = value
                OnPropertyChanged("ReportID", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' PrintReports.Title
    ''' </summary>
    Public Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(ByVal value As String)
            ' VB's <> on strings treats Nothing and an empty string as equal, so a change between
            ' those two is neither stored nor reported.
            If value <> m_strTitle Then
                Dim objOldVal As String = m_strTitle
                m_strTitle = value
                OnPropertyChanged("Title", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' PrintReports.XML
    ''' </summary>
    Public Property XML As String
        Get
            Return m_strXML
        End Get
        Set(ByVal value As String)
            If value <> m_strXML Then
                Dim objOldVal As String = m_strXML
                m_strXML = value
                OnPropertyChanged("XML", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' PrintReports.CreatedUserID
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
    ''' PrintReports.LastModifiedUserID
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
    ''' PrintReports.CreatedDate
    ''' </summary>
    Public Property CreatedDate As Date?
        Get
            Return m_objCreatedDate
        End Get
        Set(ByVal value As Date?)
            ' Nullable Equals is true when both are empty or both hold the same date, so clearing
            ' an empty date or setting the same date again raises nothing.
            If Not value.Equals(m_objCreatedDate) Then
                Dim objOldVal As Date? = m_objCreatedDate
                m_objCreatedDate = value
                OnPropertyChanged("CreatedDate", objOldVal)
            End If
        End Set
    End Property
    ''' <summary>
    ''' PrintReports.LastModifiedDate
    ''' </summary>
    Public Property LastModifedDate As Date?
        Get
            Return m_objLastModifedDate
        End Get
        Set(ByVal value As Date?)
            If Not value.Equals(m_objLastModifedDate) Then
                Dim objOldVal As Date? = m_objLastModifedDate
                m_objLastModifedDate = value
                OnPropertyChanged("LastModifedDate", objOldVal)
            End If
        End Set
    End Property

#End Region

#Region "QUAVOVEXSpecObject Implementation"

    ''' <summary>
    ''' Creates a new instance of the PrintReport class.
    ''' </summary>
    Public Shared Function CreatePrintReport(ByVal objParent As Specification) As PrintReport
        Dim objReport As PrintReport = New PrintReport()
        ' Setting this through the property raises a ReportID change with Guid.Empty as the old
        ' value, and the fresh GUID keeps the new report from equalling any existing one.
        objReport.ReportID = Guid.NewGuid()
        objReport.ParentSpec = objParent
        Return objReport
    End Function

    ''' <summary>
    ''' Determines if two instances of PrintReport are equal
    ''' </summary>
    ''' <param name="obj"></param>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        ElseIf obj.GetType() IsNot Me.GetType() Then
            Return MyBase.Equals(obj)
        Else
            Dim objTemp As PrintReport = DirectCast(obj, PrintReport)
            ' Object.Equals on the two boxed Guids compares their values, so two separately loaded
            ' copies of one report are equal.
            Return Object.Equals(Me.ReportID, objTemp.ReportID)
        End If
    End Function

    ''' <summary>
    ''' Gets the hash code for this instance.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        ' Uses the field that Equals compares, so equal reports share a hash; changing ReportID
        ' while the object is a hash key would hide it from lookup.
        Return Me.ReportID.GetHashCode()
    End Function

    ''' <summary>
    ''' Gets the primary key for this instance.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The type name prefix keeps a PrintReport and a Report with the same GUID from
            ' building the same key string; this one is "PrintReport|" followed by the GUID in its
            ' hyphenated form.
            Dim strKey As String = Me.GetType().Name & "|" & Me.ReportID.ToString()
            Return strKey.GetHashCode()
        End Get
    End Property

#End Region

End Class
