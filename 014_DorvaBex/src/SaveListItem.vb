''' <summary>
''' Holds one queued save: the object, the action to perform, its transaction ID, the editors
''' involved, the item type and the local creation time. The constructor copies the editor list, so
''' later changes to the caller's list have no effect, and Nothing becomes an empty list.
''' ListensToPropertyChanged is fixed at construction and is true only for Entity or Schedule items.
''' </summary>
Public Class SaveListItem

    Public Property Item As QUAVOVEXSpecObject
    Public Property Action As SaveListManager.ActionTypes
    Public Property TransactionID As UInteger
    Public Property EditorIDs As List(Of Guid)
    Public Property DateCreated As DateTime
    Public Property SaveItemType As SaveListItemType

    Private _listensToPropertyChanged

    ReadOnly Property ListensToPropertyChanged As Boolean
        Get
            Return _listensToPropertyChanged
        End Get
    End Property

    Public Sub New(objItem As QUAVOVEXSpecObject, objAction As SaveListManager.ActionTypes, intTransactionID As UInteger, objEditorID As List(Of Guid), saveitemType As SaveListItemType)
        Item = objItem
        Action = objAction
        TransactionID = intTransactionID
        EditorIDs = If(objEditorID Is Nothing, New List(Of Guid), New List(Of Guid)(objEditorID))
        DateCreated = DateTime.Now
        Me.SaveItemType = saveitemType
        _listensToPropertyChanged = TypeOf Item Is Entity OrElse TypeOf Item Is Schedule
    End Sub

End Class
