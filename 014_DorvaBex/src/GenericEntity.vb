''' <summary>
''' Entity subtype reporting enumEntityType.Generic as its Type; CreateNewEntity attaches it to the
''' given parent, sets a new Guid EntityID and local-time CreatedDate through the initializer, then
''' calls OnSpecLoadFinished before returning.
''' </summary>
Public Class GenericEntity
    Inherits Entity

    Public Sub New(objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    Public Sub New()
    End Sub
    Public Overrides ReadOnly Property Type As Entity.enumEntityType
        Get
            Return enumEntityType.Generic
        End Get
    End Property

    Public Shared Function CreateNewEntity(objParent As QUAVOVEXSpecObject) As GenericEntity
        Dim objNewEntity As New GenericEntity(objParent) With {
                .EntityID = Guid.NewGuid,
                .CreatedDate = Date.Now
            }
        objNewEntity.OnSpecLoadFinished()

        Return objNewEntity
    End Function

End Class
