' Models a source document by its SourceID plus project number, title, path, last-modified date
' and an integer service level. Each setter raises a change notification only when the value
' really changes. GetSourceDocuments merges the documents already in a specification's cache with
' the non-excluded rows loaded through SourceDocumentRepository, then writes the merged set back
' to the cache. Equality, hashing and the cache key all rest on SourceID alone, which is what lets
' that merge drop duplicates.
#Region "MODULES"
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Linq
Imports System.Linq.Expressions
Imports QUAVOVEXLogging
Imports DorvaBex.Channels
Imports DorvaBex.Factories
#End Region 'IMPORTS

Public Class SourceDocument : Inherits QUAVOVEXSpecObject
#Region "ENUMS"
    '''<summary>Defines the various service levels of source documents</summary>
    Public Enum enumServiceLevels
        ''' <summary>
        ''' Each value is a separate bit, so levels ORed together never collide; for example,
        ''' Services (4) with Structure (8) gives 12.
        ''' </summary>
        [ArchitectureBasic] = 1
        [ArchitectureFull] = 2
        [Services] = 4
        [Structure] = 8
        [Landscape] = 16
    End Enum

#End Region 'ENUMS

#Region "FIELDS"
    Private m_objSourceID As Guid
    Private m_strProjectNumber As String
    Private m_strTitle As String
    Private m_strPath As String
    Private m_objLastModifiedDate As Nullable(Of Date)
    ''' <summary>
    ''' ServiceLevel is stored as a plain Integer rather than as the enum type.
    ''' </summary>
    Private m_intServiceLevel As Integer
#End Region 'FIELDS

#Region "CONSTRUCTORS"

    ''' <summary>
    ''' Sets only SourceID; ParentSpec and the other fields stay at their defaults until the caller
    ''' assigns them.
    ''' </summary>
    Public Shared Function CreateSourceDocument(sourceID As Guid) As SourceDocument

        Dim objSourceDocument As New SourceDocument
        With objSourceDocument
            .SourceID = sourceID
        End With
        Return objSourceDocument

    End Function

#End Region 'CONSTRUCTORS

#Region "PROPERTIES"

    Public Property SourceID As Guid
        Get
            Return m_objSourceID
        End Get
        Set(value As Guid)
            If (value <> m_objSourceID) Then
                Dim objOldValue As Guid = m_objSourceID
                m_objSourceID = value
                OnPropertyChanged("SourceID", objOldValue)
            End If
        End Set
    End Property

    Public Property ProjectNumber As String
        Get
            Return m_strProjectNumber
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and the empty string as equal, so switching
            ' between them is not seen as a change and raises no notification. The same holds for
            ' Title and Path.
            If (value <> m_strProjectNumber) Then
                Dim objOldValue As String = m_strProjectNumber
                m_strProjectNumber = value
                OnPropertyChanged("ProjectNumber", objOldValue)
            End If
        End Set
    End Property

    Public Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            If (value <> m_strTitle) Then
                Dim objOldValue As String = m_strTitle
                m_strTitle = value
                OnPropertyChanged("Title", objOldValue)
            End If
        End Set
    End Property

    Public Property Path As String
        Get
            Return m_strPath
        End Get
        Set(value As String)
            If (value <> m_strPath) Then
                Dim objOldValue As String = m_strPath
                m_strPath = value
                OnPropertyChanged("Path", objOldValue)
            End If
        End Set
    End Property

    Public Property LastModifiedDate As Nullable(Of Date)
        Get
            Return m_objLastModifiedDate
        End Get
        Set(value As Nullable(Of Date))
            ' Nullable.Equals is used because <> on nullables yields Nothing when either side is
            ' Nothing. With Equals, Nothing to Nothing counts as unchanged and Nothing to a date
            ' counts as a change.
            If Not m_objLastModifiedDate.Equals(value) Then
                Dim objOldValue = m_objLastModifiedDate
                m_objLastModifiedDate = value
                OnPropertyChanged("LastModifiedDate", objOldValue)
            End If
        End Set
    End Property

    Public Property ServiceLevel As Integer
        Get
            Return m_intServiceLevel
        End Get
        Set(value As Integer)
            If (value <> m_intServiceLevel) Then
                Dim objOldValue As Integer = m_intServiceLevel
                m_intServiceLevel = value
                OnPropertyChanged("ServiceLevel", objOldValue)
            End If
        End Set
    End Property

    Public Shared Function GetSourceDocuments(spec As Specification) As List(Of SourceDocument)
        ' Cached documents are taken as they stand, excluded or not; only the database query
        ' filters on IsExcluded.
        Dim lstSourceDocuments = spec.CacheAccessor.Read(Of SourceDocument).ToList()

        Using conn As IDbConnection = ConnectionFactory.GetIDBConnection(spec.URL)
            conn.Open()

            Using rep = New SourceDocumentRepository(spec, conn)
                Dim dbSourceDocuments = rep.GetAll(Function(x) x.IsExcluded = False)

                ' Because the database list is the first operand of the Union below, for a
                ' SourceID found in both places the freshly loaded object is kept and the cached
                ' one is dropped.
                For Each dbSourceDocument In dbSourceDocuments
                    ' Rows from the repository are marked persisted and bound to this
                    ' specification before the merge.
                    dbSourceDocument.IsPersisted = True
                    dbSourceDocument.ParentSpec = spec
                Next

                'Union won't add the class if it's equal to an element existing in the current collection
                'We use this functionality to make sure that we never have the same data twice in the collection
                lstSourceDocuments = dbSourceDocuments.Union(lstSourceDocuments).ToList()
            End Using

            conn.Close()
        End Using

        For Each objSourceDocument In lstSourceDocuments
            ' Every merged document is re-added to the cache under its EntityKey, so later cache
            ' reads see the database copies.
            spec.CacheAccessor.Add(Of SourceDocument)(objSourceDocument.EntityKey, objSourceDocument, False)
        Next

        Return lstSourceDocuments
    End Function

#End Region 'PROPERTIES

#Region "METHODS"

    Public Overrides Sub Add(Optional suppressNotification As Boolean = False, Optional objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Add(suppressNotification, objEditorIDs, saveQueueItemType)
    End Sub

#End Region

#Region "METHODS: Functions used in collections of objects"
    ''' <summary>GetHashCode (overridden)</summary>
    Public Overrides Function GetHashCode() As Integer
        ' The hash comes from SourceID only, matching Equals, so two objects for the same document
        ' collide and Union treats them as one.
        Return Me.SourceID.GetHashCode()
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' An object of another type, including a subclass, falls back to the base Equals instead
        ' of the SourceID test.
        If obj.[GetType]() IsNot Me.GetType() Then Return MyBase.Equals(obj)
        Dim other = DirectCast(obj, SourceDocument)
        Return Object.Equals(Me.SourceID, other.SourceID)
    End Function

    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' The key is the type name and SourceID joined by "|", hashed to an Integer.
            Return (Me.GetType().Name & "|" & Me.SourceID.ToString()).GetHashCode()
        End Get
    End Property
#End Region 'FUNCTIONS

End Class
