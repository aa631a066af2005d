''' <summary>
''' Joins an entity to a contract, with an optional alternative number, and resolves both ends to
''' objects through the specification's cache without touching the database. Each setter raises a
''' change notification with the previous value only on a real change. Equality, hash and cache key
''' come from the entity and contract IDs, so AlternativeNum does not affect identity.
''' </summary>
Public Class ContractLinkInfo
    Inherits QUAVOVEXSpecObject

    Private m_objContractID As Guid
    Private m_objEntityID As Guid
    Private m_intAlternativeNum As Integer?


    Public Property EntityID() As Guid
        Get
            Return Me.m_objEntityID
        End Get
        Set(value As Guid)
            If value <> Me.m_objEntityID Then
                Dim objOldValue = Me.m_objEntityID
                Me.m_objEntityID = value
                Me.OnPropertyChanged("EntityID", objOldValue)
            End If
        End Set
    End Property
    Public ReadOnly Property GetEntityLink As Entity
        Get
            ' This is a cache-only lookup on the stored entity ID. It returns whatever the cache
            ' holds and has no database fallback.
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of Entity)(m_objEntityID)
            Return ParentSpec.CacheAccessor.Read(Of Entity)(intKey)
        End Get
    End Property

    Public Property ContractID() As Guid
        Get
            Return Me.m_objContractID
        End Get
        Set(value As Guid)
            If value <> Me.m_objContractID Then
                Dim objOldValue = Me.m_objContractID
                Me.m_objContractID = value
                Me.OnPropertyChanged("ContractID", objOldValue)
            End If
        End Set
    End Property
    Public ReadOnly Property ContractLink As Contract
        Get
            ' This resolves the contract the same way, from the cache only.
            Dim intKey As Integer = QUAVOVEXSpecObject.GetEntityKey(Of Contract)(m_objContractID)
            Return ParentSpec.CacheAccessor.Read(Of Contract)(intKey)
        End Get
    End Property
    Public Property AlternativeNum As Integer?
        Get
            Return m_intAlternativeNum
        End Get
        Set(value As Integer?)
            ' Nullable Equals is used here because a plain comparison that involves Nothing yields
            ' Nothing rather than True. For example, going from Nothing to 3 makes Equals False,
            ' so 3 is stored and the notification carries Nothing as the old value, while Nothing
            ' to Nothing counts as no change.
            If Me.m_intAlternativeNum.Equals(value) = False Then
                Dim objOldValue As Integer? = Me.m_intAlternativeNum
                Me.m_intAlternativeNum = value
                Me.OnPropertyChanged("AlternativeNum", objOldValue)
            End If
        End Set
    End Property

    Public Shared Function CreateContractLinkInfo(objEntity As Entity, objContract As Contract) As ContractLinkInfo
        ' ParentSpec comes from the contract, and AlternativeNum is left as Nothing.
        Dim objcontractLink As New ContractLinkInfo With {.ParentSpec = objContract.ParentSpec, _
                                                             .EntityID = objEntity.EntityID, _
                                                             .ContractID = objContract.ContractID}
        Return objcontractLink
    End Function


    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' A different runtime type falls back to the base comparison.
        If obj.GetType IsNot Me.[GetType]() Then Return MyBase.Equals(obj)

        Dim other = DirectCast(obj, ContractLinkInfo)
        Return Object.Equals(Me.EntityID, other.EntityID) _
            And Object.Equals(Me.ContractID, other.ContractID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' XOR of the two ID hashes. Equal links therefore hash equally, while Equals still tells
        ' apart links whose IDs are swapped.
        Return Me.EntityID.GetHashCode Xor Me.ContractID.GetHashCode
    End Function


    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The key string puts the entity ID before the contract ID, and the same ordering
            ' gives the same key.
            Dim str As String = [GetType]().Name & "|" & Me.EntityID.ToString() & "|" & Me.ContractID.ToString
            Return str.GetHashCode()
        End Get
    End Property

End Class
