' GetInstance returns a new SqlLiteBusinessObjectMapperFactory with FactoryType set to the
' requested type on every call. The lock only serialises creation, and nothing is cached between
' calls.
Imports DorvaBex.DorvaBexModel

Namespace Factories
Public NotInheritable Class BusinessObjectMapperFactory
    Private Shared ReadOnly _padlock As New Object()
    Public Shared Function GetInstance(objType As Type) As IBusinessObjectMapperFactory
        SyncLock _padlock
            Dim newInstance As New SqlLiteBusinessObjectMapperFactory()
            newInstance.FactoryType = objType
            Return newInstance
        End SyncLock
    End Function

End Class
End Namespace
