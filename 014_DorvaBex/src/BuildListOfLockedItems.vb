' Builds the list of locked items shown to the user, merging checked-out items with flagged items
' into LockedItemWrapper entries. Once both sources are combined, it drops any entry whose ID is
' linked to a schedule entry in the same list. Each wrapper starts from defaults in
' GetDefaultListItem, and four registered delegates refine it. Each delegate returns True only
' when it recognises the checkout item as the specification itself, an entity, a classification
' item or a schedule. The entity, classification and schedule lookups all go through the
' Specification passed to the constructor.
Imports QUAVOVEXMultiplayerManager

Partial Public Class BuildListOfLockedItems
    Private configurations As List(Of ConfigurationFunction)
    Private _specification As Specification

    ''' <summary>
    ''' Signature shared by the TryConfigureAs functions: each one edits the given wrapper in place
    ''' and returns True only when it has recognised the checkout item.
    ''' </summary>
    Private Delegate Function ConfigurationFunction(ByVal checkoutItem As ICheckoutItem, ByVal listItem As LockedItemWrapper) As Boolean

    Public Sub New(ByVal specification As Specification)
        _specification = specification
        configurations = New List(Of ConfigurationFunction)
        ' Registration order is fixed here: specification, entity, classification item, then
        ' schedule.
        configurations.Add(AddressOf TryConfigureAsSpecification)
        configurations.Add(AddressOf TryConfigureAsEntity)
        configurations.Add(AddressOf TryConfigureAsClassificationItem)
        configurations.Add(AddressOf TryConfigureAsSchedule)
    End Sub

    Public Function GetAllLockedItems() As List(Of LockedItemWrapper)
        Dim lockedItems As New List(Of LockedItemWrapper)
        lockedItems.AddRange(GetCheckedOutListItems())
        lockedItems.AddRange(GetFlaggedListItems())
        ' Runs after both sources are merged, so a schedule from either source can hide clauses
        ' that came from the other.
        RemoveScheduledClauses(lockedItems)
        Return lockedItems
    End Function

    Private Sub RemoveScheduledClauses(ByVal itemList As List(Of LockedItemWrapper))
        ' Matches by the Name of ListItemTypes, because its Equals override compares names rather
        ' than references.
        Dim schedules = itemList.Where(Function(x) x.ListItemType.Equals(LockedItemWrapper.ListItemTypes.Schedule)).ToList()
        For Each scheduleItem In schedules
            ' The matches are copied with ToList before removal so the list is not changed while
            ' being enumerated. For example, a schedule linked to {A, B} in a list holding A and C
            ' removes A only.
            Dim linkedItems = itemList.Where(Function(x) scheduleItem.LinkedEntities.Contains(x.ItemID)).ToList()
            For Each linkedItem In linkedItems
                itemList.Remove(linkedItem)
            Next
        Next
    End Sub

    Private Function GetDefaultListItem(ByVal CheckoutItem As ICheckoutItem) As LockedItemWrapper
        Dim listItem As New LockedItemWrapper()
        listItem.ItemID = CheckoutItem.ID
        listItem.Title = CheckoutItem.Title
        ' CType throws InvalidCastException if the checkout item does not also implement
        ' IBinaryFileItem.
        listItem.CheckedOutBy = CType(CheckoutItem, IBinaryFileItem).User
        listItem.CheckedOutOnMachine = CType(CheckoutItem, IBinaryFileItem).MachineName
        ' Hyphens and slashes both become underscores, for example "A-1/2" becomes "A_1_2".
        listItem.Notation = CheckoutItem.Notation.Replace("-", "_").Replace("/", "_")
        ' A missing LastModified gives DateTime.MinValue here, and TryConfigureAsEntity may later
        ' replace it with the entity's creation date.
        listItem.CheckedOutDate = CheckoutItem.LastModified.GetValueOrDefault()
        listItem.ItemType = LockedItemWrapper.ItemTypes.Entity
        listItem.EntityType = Entity.enumEntityType.SystemOutline
        listItem.ListItemType = LockedItemWrapper.ListItemTypes.Unknown
        Return listItem
    End Function

    Private Function TryConfigureAsSpecification(ByVal CheckoutItem As ICheckoutItem, ByVal listItem As LockedItemWrapper) As Boolean
        ' This is an exact, case-sensitive match on the raw notation. The title is then fixed and
        ' the notation cleared.
        If CheckoutItem.Notation = "Specification" Then
            listItem.Title = "SPECIFICATION"
            listItem.ListItemType = LockedItemWrapper.ListItemTypes.Specification
            listItem.Notation = String.Empty
            Return True
        Else
            Return False
        End If
    End Function

    Private Function TryConfigureAsEntity(ByVal CheckoutItem As ICheckoutItem, ByVal listItem As LockedItemWrapper) As Boolean
        Dim foundEntity As Entity = _specification.GetEntityByID(CheckoutItem.ID)
        Dim result As Boolean
        If foundEntity IsNot Nothing Then
            listItem.Title = foundEntity.ClauseTitleFull
            listItem.EntityType = foundEntity.Type
            listItem.ListItemType = GetListItemTypeForEntityType(foundEntity.Type)
            ' The entity's creation date is used only when the checkout item carries no
            ' LastModified, so a real modification date is never overwritten.
            If Not CheckoutItem.LastModified.HasValue Then
                listItem.CheckedOutDate = foundEntity.CreatedDate
            End If
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Maps each entity type one-to-one to the list category with the same meaning, and any other
    ''' type becomes Unknown. There is no As clause, so the result is returned as Object.
    ''' </summary>
    Private Function GetListItemTypeForEntityType(ByVal entityType As Entity.enumEntityType)
        Select Case entityType
            Case Entity.enumEntityType.SystemOutline
                Return LockedItemWrapper.ListItemTypes.System
            Case Entity.enumEntityType.Product
                Return LockedItemWrapper.ListItemTypes.Product
            Case Entity.enumEntityType.Execution
                Return LockedItemWrapper.ListItemTypes.Execution
            Case Entity.enumEntityType.Fabrication
                Return LockedItemWrapper.ListItemTypes.Fabrication
            Case Entity.enumEntityType.FacilitiesManagement
                Return LockedItemWrapper.ListItemTypes.FacilitiesManagement
            Case Entity.enumEntityType.Preliminary
                Return LockedItemWrapper.ListItemTypes.Preliminary
            Case Entity.enumEntityType.SystemCompletion
                Return LockedItemWrapper.ListItemTypes.SystemCompletion
            Case Entity.enumEntityType.SystemPerformance
                Return LockedItemWrapper.ListItemTypes.SystemPerformance
            Case Else
                Return LockedItemWrapper.ListItemTypes.Unknown
        End Select
    End Function

    Private Function TryConfigureAsClassificationItem(ByVal CheckoutItem As ICheckoutItem, ByVal listItem As LockedItemWrapper) As Boolean
        Dim foundItem As ClassificationItem = _specification.GetClassificationItemByID(CheckoutItem.ID)
        If foundItem IsNot Nothing Then
            listItem.Title = foundItem.Title
            listItem.ListItemType = LockedItemWrapper.ListItemTypes.ClassificationItem
            listItem.ItemType = LockedItemWrapper.ItemTypes.PrelimWorksection
            Return True
        Else
            Return False
        End If
    End Function

    Private Function TryConfigureAsSchedule(ByVal CheckoutItem As ICheckoutItem, ByVal listItem As LockedItemWrapper) As Boolean
        Dim foundSchedule As Schedule = _specification.GetScheduleByID(CheckoutItem.ID)
        If foundSchedule IsNot Nothing Then
            listItem.Title = foundSchedule.Title
            listItem.ListItemType = LockedItemWrapper.ListItemTypes.Schedule
            listItem.ItemType = LockedItemWrapper.ItemTypes.Schedule
            ' These entity IDs are what RemoveScheduledClauses uses to strip the schedule's
            ' clauses from the final list.
            listItem.LinkedEntities = foundSchedule.GetScheduleEntities().Select(Function(x) x.EntityID).ToList()
            Return True
        Else
            Return False
        End If
    End Function
End Class
