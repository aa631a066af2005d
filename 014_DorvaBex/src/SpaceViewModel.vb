''' <summary>
''' A class to manage the entities for the primary project information grid
''' </summary>
''' <remarks></remarks>
Public Class SpaceViewModel
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable

#Region "SingleTone"
    ''' <summary>
    ''' Holds one shared instance for the whole process, whichever specification created it.
    ''' </summary>
    Private Shared _instance As SpaceViewModel = Nothing

    ''' <summary>
    ''' The specification argument is used only when no instance exists yet. Later calls return the
    ''' existing instance even for a different specification, so RemoveInstance must be called
    ''' before switching.
    ''' </summary>
    Public Shared Function Instance(specification As Specification) As SpaceViewModel
        If _instance Is Nothing Then
            _instance = New SpaceViewModel(specification)
        End If
        Return _instance
    End Function

    Public Shared Sub RemoveInstance()
        _instance = Nothing
    End Sub

    Private Sub New(ByVal specification As Specification)
        MyBase.New()
        Me.ParentSpec = specification
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Sorting on IsNullOrWhiteSpace puts titled spaces first, because False sorts before True, and
    ''' then orders by SortOrder. For example, "A" (3), blank (1) and "B" (2) come out as B, A,
    ''' blank.
    ''' </summary>
    Public ReadOnly Property Spaces As List(Of Space)
        Get
            Return (From s As Space In Me.ParentSpec.GetSpaces _
                    Order By String.IsNullOrWhiteSpace(s.Title), s.SortOrder).ToList
        End Get
    End Property

    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            ' The key depends only on the parent spec's SpaceEditorId, matching the single
            ' instance this class keeps per specification.
            Dim Key As String = "ProjectDetails" & Me.ParentSpec.SpaceEditorId.ToString
            Return Key.GetHashCode
        End Get
    End Property


    Public Function GetXML(ByVal bCheckOut As Boolean) As XDocument
        Dim listEntsElements As New List(Of XElement)
        ' Check-out fields are refreshed from the multiplayer flag first, so the checkedOut
        ' elements written below reflect the current flag rather than stale values.
        UpdateCheckedOutInformation()

        '#Project Info Details Row
        Dim spacesEntsElement As New XElement(XName.Get("Ents", ""))
        spacesEntsElement.Add(New XAttribute(XName.Get("cde", ""), "2"))
        spacesEntsElement.Add(New XAttribute(XName.Get("ttl", ""), "Spaces"))
        ' Adding an empty string gives the element empty content, so it serializes with an
        ' explicit closing tag even when there are no spaces.
        spacesEntsElement.Add("")

        ' Each space in the sorted Spaces order becomes one Ent child of the Ents element.
        For Each sp As Space In Me.Spaces
            Dim spaceRowElement As XElement = ReturnProjectInfoSpacesRowXML(sp)
            spacesEntsElement.Add(spaceRowElement)
        Next

        listEntsElements.Add(spacesEntsElement)

        Dim bodyXMLDoc As XDocument = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
        With bodyXMLDoc
            Dim newQUAVOVEXPageElement As New XElement(XName.Get("QUAVOVEXPage", ""))
            ' Writes an empty xmlns attribute on the root page element.
            newQUAVOVEXPageElement.Add(New XAttribute(XName.Get("xmlns", ""), ""))
            With newQUAVOVEXPageElement
                Dim newProjInfoElement As New XElement(XName.Get("PInf", ""))
                With newProjInfoElement
                    Dim newTypeElement As New XElement(XName.Get("Tpe", ""))
                    newTypeElement.Add("PROJECTDETAILS")
                    .Add(newTypeElement)
                    newTypeElement = New XElement(XName.Get("ClsT", ""))
                    newTypeElement.Add(Me.ParentSpec.ProjectNumber)
                    .Add(newTypeElement)
                    newTypeElement = New XElement(XName.Get("Ttl", ""))
                    newTypeElement.Add(Me.ParentSpec.Title)
                    .Add(newTypeElement)

                    newTypeElement = New XElement(XName.Get("checkedOutUserId", ""))
                    newTypeElement.Add(Me.CheckedOutUserId)
                    .Add(newTypeElement)

                    newTypeElement = New XElement(XName.Get("checkedOutTime", ""))
                    ' A missing time is written as an empty string; otherwise it uses the "G"
                    ' general date and long time format of the current culture.
                    newTypeElement.Add(If(Me.CheckedOutTime.HasValue, Me.CheckedOutTime.Value.ToString("G"), ""))
                    .Add(newTypeElement)

                    newTypeElement = New XElement(XName.Get("checkedOutMachine", ""))
                    newTypeElement.Add(Me.CheckedOutMachine)
                    .Add(newTypeElement)

                    newTypeElement = New XElement(XName.Get("checkedOutLockCount", ""))
                    ' The backing field is a plain Integer, so this always writes a number, which
                    ' defaults to 1.
                    newTypeElement.Add(Me.CheckedOutLockCount)
                    .Add(newTypeElement)
                End With
                .Add(newProjInfoElement)
                'Add the entities
                .Add(listEntsElements)
            End With
            .Add(newQUAVOVEXPageElement)
        End With

        Return bodyXMLDoc
    End Function

    ''' <summary>
    ''' Produces an Ent carrying the space id with two EBdy blocks. Each holds one Pr: id "title"
    ''' with label "Title" and the space title, then id "bdyxml" with label "Body XML" and the
    ''' space's BodyXML. Labels go under PrN/Txt and values under PrV/Txt.
    ''' </summary>
    Public Shared Function ReturnProjectInfoSpacesRowXML(ByVal objSpace As Space) As XElement
        Dim sp As Space = objSpace

        Dim spaceEntityElement As New XElement(XName.Get("Ent", ""))
        spaceEntityElement.Add(New XAttribute(XName.Get("id", ""), sp.SpaceID))

        Dim spaceBodyElement As New XElement(XName.Get("EBdy", ""))
        With spaceBodyElement
            'Project - Title
            Dim projectPropertyElement As New XElement(XName.Get("Pr", ""))
            projectPropertyElement.Add(New XAttribute(XName.Get("id", ""), "title"))
            With projectPropertyElement
                Dim projectPropertyNameElement As New XElement(XName.Get("PrN", ""))
                With projectPropertyNameElement
                    Dim propertyNameTextElement As New XElement(XName.Get("Txt", ""))
                    propertyNameTextElement.Add("Title")
                    .Add(propertyNameTextElement)
                End With
                .Add(projectPropertyNameElement)
                projectPropertyNameElement = New XElement(XName.Get("PrV", ""))
                With projectPropertyNameElement
                    Dim propertyNameTextElement As New XElement(XName.Get("Txt", ""))
                    propertyNameTextElement.Add(sp.Title)
                    .Add(propertyNameTextElement)
                End With
                .Add(projectPropertyNameElement)
            End With
            .Add(projectPropertyElement)
        End With
        spaceEntityElement.Add(spaceBodyElement)
        ' Starts a fresh EBdy so the body XML property sits in its own block rather than beside
        ' the title.
        spaceBodyElement = New XElement(XName.Get("EBdy", ""))
        With spaceBodyElement
            'Project - Body XML
            Dim projectPropertyElement As New XElement(XName.Get("Pr", ""))
            projectPropertyElement.Add(New XAttribute(XName.Get("id", ""), "bdyxml"))
            With projectPropertyElement
                Dim projectPropertyNameElement As New XElement(XName.Get("PrN", ""))
                With projectPropertyNameElement
                    Dim propertyNameTextElement As New XElement(XName.Get("Txt", ""))
                    propertyNameTextElement.Add("Body XML")
                    .Add(propertyNameTextElement)
                End With
                .Add(projectPropertyNameElement)
                projectPropertyNameElement = New XElement(XName.Get("PrV", ""))
                With projectPropertyNameElement
                    Dim propertyNameTextElement As New XElement(XName.Get("Txt", ""))
                    propertyNameTextElement.Add(sp.BodyXML)
                    .Add(propertyNameTextElement)
                End With
                .Add(projectPropertyNameElement)
            End With
            .Add(projectPropertyElement)
        End With
        spaceEntityElement.Add(spaceBodyElement)
        ' This clears only the local reference; the caller's Space is untouched.
        sp = Nothing

        Return spaceEntityElement
    End Function

    ''' <summary>
    '''     Grabs transaction information
    ''' </summary>
    Public Function UpdateCheckedOutInformation() As Boolean
        ' Create a save info (just to get information about transactions
        ' Only want 1 piece of information, so transaction Id doesn't need to be set
        Dim flag As QUAVOVEXMultiplayerManager.IFlagItem = ParentSpec.MultiplayerManager.GetFlag(QUAVOVEXMultiplayerManager.BinaryFlagType.LastTransaction)
        ' The lock count is not changed in either branch, only user, machine and time.
        If Not (flag Is Nothing) Then
            CheckedOutUserId = flag.User
            CheckedOutMachine = flag.MachineName
            CheckedOutTime = flag.TimeStamp
            Return True
        Else
            CheckedOutUserId = Nothing
            CheckedOutMachine = Nothing
            ' An empty Nullable makes GetXML write an empty checkedOutTime element.
            CheckedOutTime = New Nullable(Of DateTime)()
            Return False
        End If
    End Function

#End Region

#Region "Properties"

#Region "ICheckedOutObjectProperties"

    ''' <summary>
    '''     The user id for the checked out object
    ''' </summary>
    Private m_strCheckedOutUserId As String
    Public Overridable Property CheckedOutUserId As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(
            value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them
            ' leaves the field unchanged.
            If value <> m_strCheckedOutUserId Then
                Dim objOldValue As String = m_strCheckedOutUserId
                m_strCheckedOutUserId = value
            End If
        End Set
    End Property

    ''' <summary>
    '''     The user's machine for the check out object
    ''' </summary>
    Private m_strCheckedOutMachine As String
    Public Overridable Property CheckedOutMachine As String Implements ICheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(
            value As String)
            ' Same VB comparison as CheckedOutUserId, so Nothing and "" count as the same value
            ' here too.
            If value <> m_strCheckedOutMachine Then
                Dim objOldValue As String = m_strCheckedOutMachine
                m_strCheckedOutMachine = value
            End If
        End Set
    End Property

    ''' <summary>
    '''     The check out time
    ''' </summary>
    Private m_objCheckedOutTime As Date?
    Public Property CheckedOutTime As Date? Implements ICheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutTime
        End Get
        Set(
            value As Date?)
            ' Nullable Equals treats two missing values as equal, so clearing an already empty
            ' time does nothing.
            If m_objCheckedOutTime.Equals(value) = False Then
                Dim objOldValue As Date? = m_objCheckedOutTime

                ' Set the value
                m_objCheckedOutTime = value
            End If
        End Set
    End Property

    ''' <summary>
    '''     The counter for this block of xml - how often the xml was checked out
    ''' </summary>
    Private m_intCheckedOutLockCount As Integer = 1 ' Default to 1
    ' When an object is read from the file only because of a lock, if this value is negative
    ' then that means there is a chance the object will change after the next load
    Public Property CheckedOutLockCount As Integer? Implements ICheckOutable.CheckedOutLockCount
        Get
            ' The backing field is a plain Integer, so the getter never returns Nothing.
            Return m_intCheckedOutLockCount
        End Get
        Set(ByVal value As Integer?)
            If Not m_intCheckedOutLockCount.Equals(value) Then
                Dim objOldValue As Integer = m_intCheckedOutLockCount

                ' Set the value
                m_intCheckedOutLockCount = value
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Save Queue Logic"

    ''' <summary>
    ''' Only marks the object dirty; none of the parameters are read, and no save list entry is made
    ''' here.
    ''' </summary>
    Public Overrides Sub Update(Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Like Update, this only sets IsDirty and ignores every argument.
    ''' </summary>
    Public Overrides Sub Add(Optional ByVal suppressNotification As Boolean = False, Optional ByVal objEditorIDs As List(Of Guid) = Nothing, Optional ByVal saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Like Update and Add, this only marks the object dirty.
    ''' </summary>
    Public Overrides Sub Remove(ByVal objEditorIDs As List(Of Guid), ByVal isStructural As Boolean, Optional ByVal hardRemove As Boolean = False, Optional ByVal removeFromCache As Boolean = False)
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Clean is called when the save item is persisted.  It will remove itself (via SaveListManager) is appropriate
    ''' </summary>
    ''' <remarks>This object houses a class (Space) that is not tied to an editor and when file is updated, the code calls Clean on each save list item.
    ''' Therefor it should only call clean on its self if all Spaces are clean</remarks>
    Public Overrides Sub Clean()
        ' Changes are cleared unconditionally, while IsDirty is reset only when the save list
        ' holds no pending Space items.
        Me.Changes.Clear()
        If Me.ParentSpec.SaveListManager.HasSaveItemsOfType(GetType(Space)) = False Then Me.IsDirty = False
    End Sub

    ''' <summary>
    ''' Clears IsDirty directly, without Clean's check for pending Space items.
    ''' </summary>
    Public Sub SetNotDirty()
        Me.IsDirty = False
    End Sub
#End Region

End Class
