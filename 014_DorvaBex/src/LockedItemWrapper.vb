' Describes one row in the locked-items list: what the item is, who locked it, on which machine
' and when. It also records the item's kind and category and, for schedules, the entity IDs they
' cover. ListItemTypes works as a closed set of shared instances, each carrying a name, a display
' title, an image name, an optional BinaryFlagType and a hidden flag. Instances compare equal by
' name. ByFlagType turns a flag type back into its instance.
Imports QUAVOVEXMultiplayerManager

Public Class LockedItemWrapper
    Public Property ItemID As Guid
    Public Property Title As String
    Public Property Notation As String
    Public Property ItemType As ItemTypes
    Public Property EntityType As Entity.enumEntityType
    Public Property CheckedOutBy As String
    Public Property CheckedOutDate As DateTime
    Public Property CheckedOutOnMachine As String
    Public Property ListItemType As ListItemTypes
    ''' <summary>
    ''' Filled only for schedule entries and left Nothing otherwise.
    ''' </summary>
    Public Property LinkedEntities As List(Of Guid)

    ''' <summary>
    ''' Both constructors are private, so the shared fields below are the only instances that can
    ''' exist.
    ''' </summary>
    Public Class ListItemTypes
        Private _name As String
        Private _title As String
        Private _imageName As String
        Private _flagType As Nullable(Of BinaryFlagType)
        Private _hidden As Boolean = False

        ''' <summary>
        ''' The three-argument constructor sets the title equal to the name and leaves the flag type
        ''' empty, so IsFlag is False.
        ''' </summary>
        Public Shared ReadOnly System = New ListItemTypes("System", "system-outline", False)
        Public Shared ReadOnly Product = New ListItemTypes("Product", "products", False)
        Public Shared ReadOnly Execution = New ListItemTypes("Execution", "execution", False)
        Public Shared ReadOnly Fabrication = New ListItemTypes("Fabrication", "fabrication", False)
        Public Shared ReadOnly FacilitiesManagement = New ListItemTypes("FacilitiesManagement", "facility-management", False)
        Public Shared ReadOnly Preliminary = New ListItemTypes("Preliminary", "prelims", False)
        Public Shared ReadOnly SystemCompletion = New ListItemTypes("SystemCompletion", "completion", False)
        Public Shared ReadOnly SystemPerformance = New ListItemTypes("SystemPerformance", "performance", False)
        Public Shared ReadOnly ClassificationItem = New ListItemTypes("ClassificationItem", "prelims-doc", False)
        Public Shared ReadOnly Schedule = New ListItemTypes("Schedule", "schedule", False)
        ''' <summary>
        ''' The five-argument constructor gives a separate display title and a flag type, so these
        ''' categories report IsFlag as True.
        ''' </summary>
        Public Shared ReadOnly SystemOutline = New ListItemTypes("SystemOutline", "Outline specification", "scope-editor", BinaryFlagType.SystemOutline, False)
        Public Shared ReadOnly Spaces = New ListItemTypes("Spaces", "Spaces", "spaces", BinaryFlagType.Spaces, False)
        Public Shared ReadOnly Documents = New ListItemTypes("Documents", "Documents", "documents", BinaryFlagType.Documents, False)
        Public Shared ReadOnly JobDetails = New ListItemTypes("JobDetails", "Job details", "job-details", BinaryFlagType.JobDetails, False)
        ''' <summary>
        ''' Hidden categories have an empty image name.
        ''' </summary>
        Public Shared ReadOnly ValidatePoll = New ListItemTypes("ValidatePoll", "Polling for guidance", "", BinaryFlagType.ValidatePoll, True)
        Public Shared ReadOnly ActiveUser = New ListItemTypes("ActiveUser", "Active user", "", BinaryFlagType.ActiveUser, True)
        ''' <summary>
        ''' These two are hidden and have no flag type.
        ''' </summary>
        Public Shared ReadOnly Specification = New ListItemTypes("Specification", "", True)
        Public Shared ReadOnly Unknown = New ListItemTypes("Unknown", "", True)

        ''' <summary>
        ''' Any flag type not listed here falls back to Unknown.
        ''' </summary>
        Public Shared Function ByFlagType(ByVal flagType As BinaryFlagType) As ListItemTypes
            Select Case flagType
                Case BinaryFlagType.ActiveUser
                    Return ActiveUser
                Case BinaryFlagType.Documents
                    Return Documents
                Case BinaryFlagType.JobDetails
                    Return JobDetails
                Case BinaryFlagType.Spaces
                    Return Spaces
                Case BinaryFlagType.SystemOutline
                    Return SystemOutline
                Case BinaryFlagType.ValidatePoll
                    Return ValidatePoll
                Case Else
                    Return Unknown
            End Select
        End Function

        Private Sub New(ByVal name As String, ByVal title As String, ByVal imageName As String, ByVal flagType As Nullable(Of BinaryFlagType), Optional ByVal hidden As Boolean = False)
            _name = name
            _title = title
            _imageName = imageName
            _flagType = flagType
            _hidden = hidden
        End Sub

        ''' <summary>
        ''' Sets the title to the name and clears the flag type.
        ''' </summary>
        Private Sub New(ByVal name As String, ByVal imageName As String, Optional ByVal hidden As Boolean = False)
            _name = name
            _title = name
            _imageName = imageName
            _flagType = Nothing
            _hidden = hidden
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Title As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property ImageName As String
            Get
                Return _imageName
            End Get
        End Property

        Public ReadOnly Property IsFlag As Boolean
            Get
                Return _flagType.HasValue
            End Get
        End Property

        ''' <summary>
        ''' Converting an empty nullable throws InvalidOperationException, so check IsFlag before
        ''' reading this.
        ''' </summary>
        Public ReadOnly Property FlagType As BinaryFlagType
            Get
                Return CType(_flagType, BinaryFlagType)
            End Get
        End Property

        Public ReadOnly Property IsHidden As Boolean
            Get
                Return _hidden
            End Get
        End Property

        ''' <summary>
        ''' Equality depends only on Name, so any two ListItemTypes with the same name match.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is ListItemTypes AndAlso Name = CType(obj, ListItemTypes).Name
        End Function
    End Class

    ''' <summary>
    ''' The explicit values start at 0 for Entity, which GetDefaultListItem assigns by default.
    ''' </summary>
    Public Enum ItemTypes As Integer
        Entity = 0
        PrelimWorksection = 1
        Schedule = 2
    End Enum
End Class
