' Entity type whose Type is fixed at SystemPerformance. Beyond that it adds only constructors and
' a factory.
Imports DorvaBex.Factories

Public Class SystemPerformanceEntity
    Inherits Entity

    Public Sub New(objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Factory that gives a fresh instance a new GUID and the local creation time.
    ''' </summary>
    Public Shared Function CreateNewEntity(objParent As QUAVOVEXSpecObject) As SystemPerformanceEntity
        Dim newEntity As New SystemPerformanceEntity(objParent)
        newEntity.EntityID = Guid.NewGuid
        newEntity.CreatedDate = DateTime.Now
        Return newEntity
    End Function

    Public Overrides ReadOnly Property Type As enumEntityType
        Get
            Return enumEntityType.SystemPerformance
        End Get
    End Property

End Class
