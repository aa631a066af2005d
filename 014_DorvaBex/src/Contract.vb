''' <summary>
''' Represents a contract that gets a fresh ID at creation and carries a number and a name, with
''' each setter raising a change notification, with the old value, only when the value really
''' changes. Identity rests on ContractID alone for Equals, GetHashCode and the cache key.
''' GetContractLinks finds this contract's links by scanning the ContractLinkInfo records already
''' held in the cache.
''' </summary>
Public Class Contract
    Inherits QUAVOVEXSpecObject

    Private m_objContractID As Guid
    Private m_strContractNumber As String
    Private m_strContractName As String

    Public Shared Function CreateContract(objParent As Specification, strContractNumber As String, strContactName As String) As Contract
        Dim result As Contract
        ' The object initializer runs through the property setters, so each assignment can raise
        ' its change notification while the object is being built. A new GUID is drawn on every
        ' call, so two contracts made with the same number and name are still unequal.
        result = New Contract() With {.ContractID = System.Guid.NewGuid(), .ParentSpec = objParent, .ContractNumber = strContractNumber, .ContractName = strContactName}
        Return result
    End Function
    Public Property ContractID() As Guid
        Get
            Return m_objContractID
        End Get
        Set(value As Guid)
            If value <> m_objContractID Then
                Dim objOldValue As Guid = m_objContractID
                m_objContractID = value
                Me.OnPropertyChanged("ContractID", objOldValue)
            End If
        End Set
    End Property
    Public Property ContractNumber() As String
        Get
            Return m_strContractNumber
        End Get
        Set(value As String)
            If value <> m_strContractNumber Then
                Dim strOld As String = m_strContractNumber
                m_strContractNumber = value
                Me.OnPropertyChanged("ContractNumber", strOld)
            End If
        End Set
    End Property
    Public Property ContractName() As String
        Get
            Return m_strContractName
        End Get
        Set(value As String)
            If value <> m_strContractName Then
                Dim strOld As String = m_strContractName
                m_strContractName = value
                Me.OnPropertyChanged("ContractName", strOld)
            End If
        End Set
    End Property

    Public Function GetContractLinks() As ContractLinkInfo()
        ' This reads only the cache, so links not yet loaded into it are missed. Links with
        ' IsExcluded set are dropped from the result.
        Return (From l In Me.ParentSpec.CacheAccessor.Read(Of ContractLinkInfo)()
                Where l.ContractID = Me.ContractID AndAlso l.IsExcluded = False).ToArray()
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then Return False
        ' When the runtime types differ, the base comparison decides instead of ContractID.
        If obj.GetType IsNot Me.[GetType]() Then Return MyBase.Equals(obj)

        Dim other = DirectCast(obj, Contract)
        Return Object.Equals(Me.ContractID, other.ContractID)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return Me.ContractID.GetHashCode
    End Function


    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' For example, a Contract gives the text "Contract|" followed by its ID, and that
            ' string's hash is the key.
            Dim str As String = [GetType]().Name & "|" & Me.ContractID.ToString
            Return str.GetHashCode()
        End Get
    End Property
End Class
