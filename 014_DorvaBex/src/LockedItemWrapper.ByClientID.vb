Partial Public Class LockedItemWrapper

    Partial Public Class ListItemTypes

        ''' <summary>
        ''' The list type of a checked-out item from its item type (LockedItemWrapper.ItemTypes):
        ''' entities start as systems, preliminary work sections as classification items. Other
        ''' values map to Unknown, which is hidden.
        ''' </summary>
        Public Shared Function ByClientID(ByVal clientID As Integer) As ListItemTypes
            Select Case clientID
                Case ItemTypes.Entity
                    Return System
                Case ItemTypes.PrelimWorksection
                    Return ClassificationItem
                Case ItemTypes.Schedule
                    Return Schedule
                Case Else
                    Return Unknown
            End Select
        End Function

    End Class

End Class
