' Represents one classification scheme that belongs to a Specification and is identified by a
' Guid. Each property setter returns early when the value is unchanged; otherwise it stores the
' new value and passes the old one to OnPropertyChanged. GetClassificationItems reads items from
' the parent specification's cache and keeps those whose ClassificationID matches this one.
' Equals, GetHashCode and EntityKey are all derived from ClassificationID, so that value must be
' assigned, as the factory does, before instances are compared or cached.
Imports System.Linq.Enumerable
Imports DorvaBex.EntitySet
Imports DorvaBex.ChangeTracking


Public Class Classification
    Inherits QUAVOVEXSpecObject

    ''' <summary>
    ''' A fresh Guid is assigned here so that equality and hashing give each new instance a distinct
    ''' identity from the start.
    ''' </summary>
    Public Shared Function CreateClassification(objParent As Specification) As Classification
        Dim c As New Classification
        c.ClassificationID = Guid.NewGuid
        c.ParentSpec = objParent
        Return c
    End Function

#Region "Properties"
    Private m_objClassificationID As Guid
    Public Property ClassificationID As Guid
        Get
            Return Me.m_objClassificationID
        End Get
        Set(value As Guid)
            ' VB string "=" treats Nothing and an empty string as equal, so replacing Nothing with
            ' "" raises no change notification.
            If value = Me.m_objClassificationID Then Exit Property

            Dim oldVal = Me.m_objClassificationID
            Me.m_objClassificationID = value

            Me.OnPropertyChanged("ClassificationID", oldVal)

        End Set
    End Property

    Private m_strClassificationName As String
    Public Property ClassificationName As String
        Get
            Return Me.m_strClassificationName
        End Get
        Set(value As String)
            If value = Me.m_strClassificationName Then Exit Property

            Dim oldVal = Me.m_strClassificationName
            Me.m_strClassificationName = value

            Me.OnPropertyChanged("ClassificationName", oldVal)

        End Set
    End Property

    Private m_strSource As String
    Public Property Source As String
        Get
            Return Me.m_strSource
        End Get
        Set(value As String)
            If value = Me.m_strSource Then Exit Property

            Dim oldVal = Me.m_strSource
            Me.m_strSource = value

            Me.OnPropertyChanged("Source", oldVal)

        End Set
    End Property

    Private m_strEdition As String
    Public Property Edition As String
        Get
            Return Me.m_strEdition
        End Get
        Set(value As String)
            If value = Me.m_strEdition Then Exit Property

            Dim oldVal = Me.m_strEdition
            Me.m_strEdition = value

            Me.OnPropertyChanged("Edition", oldVal)

        End Set
    End Property

    Private m_objEditionDate As System.Nullable(Of Date)
    Public Property EditionDate As Nullable(Of Date)
        Get
            Return Me.m_objEditionDate
        End Get
        Set(value As Nullable(Of Date))
            ' Nullable Equals counts two empty values as equal and otherwise compares the dates,
            ' so clearing an already empty date is a no-op.
            If Me.m_objEditionDate.Equals(value) = True Then Exit Property

            Dim oldVal = Me.m_objEditionDate
            Me.m_objEditionDate = value

            Me.OnPropertyChanged("EditionDate", oldVal)

        End Set
    End Property

    Private m_objGuidanceID As String
    Public Property GuidanceID As String
        Get
            Return Me.m_objGuidanceID
        End Get
        Set(value As String)
            If value = Me.m_objGuidanceID Then Exit Property

            Dim oldVal = Me.m_objGuidanceID
            Me.m_objGuidanceID = value

            Me.OnPropertyChanged("GuidanceID", oldVal)

        End Set
    End Property

#End Region ' Properties

#Region "Methods"
    ''' <summary>
    ''' Requires ParentSpec to be set. Excluded items are skipped, and an empty array is returned
    ''' when nothing matches.
    ''' </summary>
    Public Function GetClassificationItems() As ClassificationItem()
        Dim r = From ci In Me.ParentSpec.CacheAccessor.Read(Of ClassificationItem)()
                Where ci.Excluded = False AndAlso ci.ClassificationID = Me.ClassificationID
                Select ci

        ' ToArray runs the query once, so later cache changes do not alter the returned array.
        Return r.ToArray()
    End Function
#End Region ' Methods

#Region "Underlying Object Model overrides"
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The type name is prefixed so that other entity types with the same Guid text produce
            ' a different key string.
            Dim key As String = Me.GetType().Name & "|" & Me.ClassificationID.ToString()
            Return key.GetHashCode()
        End Get
    End Property


#End Region ' Underlying Object Model overrides

#Region "Object Overrides"
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' Only an exact type match compares by ID. Any other type, including a subclass, falls
        ' back to the base equality.
        If obj.GetType IsNot Me.GetType() Then Return MyBase.Equals(obj)

        Dim rhs = DirectCast(obj, Classification)

        Return Object.Equals(Me.ClassificationID, rhs.ClassificationID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' This hash agrees with Equals. Changing ClassificationID while the object sits in a
        ' hash-based collection leaves it under its old bucket.
        Return Me.ClassificationID.GetHashCode()
    End Function
#End Region ' Object Overrides

#Region "Default Classifications"
    Public Shared Function GetCAWSClassification(objSpecification As Specification) As Classification
        Dim q = From c In objSpecification.GetClassifications()
                Where c.ClassificationName = "CAWS"

        ' First throws InvalidOperationException when no classification has this name, and returns
        ' the earliest one when there are several.
        Return q.First()

    End Function

    Public Shared Function CreateCAWSClassification(objSpecification As Specification) As Classification
        Dim c As Classification = Classification.CreateClassification(objSpecification)
        With c
            .ClassificationName = "CAWS"
            .Edition = "2nd Edition"
            .EditionDate = New DateTime(1998, 3, 8)
            ' Assigning Nothing over the factory's default Nothing is caught by the setter's
            ' equality check, so it raises no notification.
            .GuidanceID = Nothing
            .Source = "Construction Project Information Committee (CPIC)"
            .ParentSpec = objSpecification
        End With
        Return c
    End Function
#End Region ' Default Classifications

End Class ' Classification
