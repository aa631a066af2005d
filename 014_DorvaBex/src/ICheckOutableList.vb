''' <summary>
''' Declares no members of its own; it only re-exposes ICheckOutable's check-out members.
''' </summary>
Public Interface ICheckOutableList
    Inherits ICheckOutable


End Interface
