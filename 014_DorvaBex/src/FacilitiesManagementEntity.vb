''' <summary>
''' Entity subtype whose Type reports enumEntityType.FacilitiesManagement; the shared
''' CreateNewEntity factory builds one under the given parent, stamps a new Guid EntityID and the
''' local current time as CreatedDate, and calls OnSpecLoadFinished before returning it.
''' </summary>
Public Class FacilitiesManagementEntity
    Inherits Entity

    Public Sub New(objParent As QUAVOVEXSpecObject)
        MyBase.New(objParent)
    End Sub

    Public Sub New()
    End Sub

    Public Overrides ReadOnly Property Type As Entity.enumEntityType
        Get
            Return enumEntityType.FacilitiesManagement
        End Get
    End Property

    Public Shared Function CreateNewEntity(objParent As QUAVOVEXSpecObject) As FacilitiesManagementEntity
        Dim objNewEntity As New FacilitiesManagementEntity(objParent) With {
                    .EntityID = Guid.NewGuid,
                    .CreatedDate = Date.Now
                }
        objNewEntity.OnSpecLoadFinished()

        Return objNewEntity
    End Function

End Class
