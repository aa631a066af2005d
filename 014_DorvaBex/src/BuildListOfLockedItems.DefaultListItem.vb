' Turns the multiplayer manager's checked-out items and flag items into LockedItemWrapper entries
' for a list. Each checked-out item gets a default wrapper from its client item type, then the
' configuration functions run in order and may adjust it. Flag items are mapped by flag type
' instead, with no item ID or notation. Both functions are iterators, so the manager is only
' queried once enumeration begins.
Option Strict On
Option Explicit On
Imports QUAVOVEXSpecificationUtil
Partial Public Class BuildListOfLockedItems

    ''' <summary>
    ''' Builds the baseline wrapper that the configuration functions may later change, taking its
    ''' title from the type looked up by the item's client ID.
    ''' </summary>
    Private Function GetDefaultListItem(ByVal checkedOutItem As QUAVOVEXMultiplayerManager.ICheckedOutItem) As LockedItemWrapper
        Dim listItemType = LockedItemWrapper.ListItemTypes.ByClientID(checkedOutItem.ItemType)

        Return New LockedItemWrapper With {.ItemID = checkedOutItem.ItemID, .Title = listItemType.Title, .ListItemType = listItemType, .CheckedOutBy = checkedOutItem.User, .CheckedOutOnMachine = checkedOutItem.MachineName, .CheckedOutDate = checkedOutItem.TimeStamp, .Notation = checkedOutItem.Notation}
    End Function

    Public Iterator Function GetCheckedOutListItems() As IEnumerable(Of LockedItemWrapper)
        Dim checkedOutItems = Me._specification.MultiplayerManager.GetCheckedOutItems()

        For Each checkedOutItem In checkedOutItems
            Dim listItem = GetDefaultListItem(checkedOutItem)

            ' The first configuration that returns True ends the loop, so earlier entries take
            ' precedence; if none does, the default wrapper is yielded as built.
            For Each configuration As ConfigurationFunction In Me.configurations
                If configuration.Invoke(checkedOutItem, listItem) Then
                    Exit For
                End If
            Next

            Yield listItem
        Next
    End Function

    Public Iterator Function GetFlaggedListItems() As IEnumerable(Of LockedItemWrapper)
        Dim flagItems = Me._specification.MultiplayerManager.GetFlagItems()

        For Each flagItem In flagItems.Where(Function(f) f.FlagType <> 4 And f.FlagType <> 8 And f.FlagType <> 9 And f.FlagType <> 1)
            Dim listItemType = LockedItemWrapper.ListItemTypes.ByFlagType(flagItem.FlagType)

            ' Flag entries get Guid.Empty as ItemID and an empty Notation, and their user and
            ' machine come through a DirectCast to IBinaryFileItem.
            Dim listItem = New LockedItemWrapper With {.ItemID = Guid.Empty, .Title = listItemType.Title, .CheckedOutBy = DirectCast(flagItem, QUAVOVEXMultiplayerManager.IBinaryFileItem).User, .CheckedOutOnMachine = DirectCast(flagItem, QUAVOVEXMultiplayerManager.IBinaryFileItem).MachineName, .Notation = "", .CheckedOutDate = flagItem.TimeStamp, .ListItemType = listItemType}

            Yield listItem
        Next
    End Function

End Class
