' Holds a specification's general project details and its check-out record, and turns them into a
' QUAVOVEXPage XML document. Detail setters ignore unchanged values and report real changes
' through OnPropertyChanged with the old value, while the check-out setters store silently. GetXML
' first refreshes user, machine and time from the parent spec's multiplayer JobDetails flag, then
' writes a PInf header and a seven-row Ents block. Clean forwards a pending title change to the
' parent spec before the base cleanup, and Update posts a classification notification after the
' base update.
Imports QUAVOVEXMultiplayerManager

Public Class JobDetails
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable


#Region "Member Variables"
    ''' <summary>
    ''' Check-out user id, written through CheckedOutUserId and refreshed from the multiplayer flag
    ''' by UpdateCheckedOutInformation, which sets it to Nothing when no flag exists.
    ''' </summary>
    Private m_strCheckedOutUserId As String
    Private m_objCheckedOutDate As Date?
    Private m_strCheckedOutMachine As String
    ''' <summary>
    ''' Backing fields of the detail properties; in this class each is written only through its
    ''' property setter, so every real change passes through OnPropertyChanged.
    ''' </summary>
    Private m_strProjectNumber As String
    Private m_strTitle As String
    Private m_strSubTitle As String
    ''' <summary>
    ''' Each JobDetails instance holds its own ID value.
    ''' </summary>
    Private m_intID As Integer
    ''' <summary>
    ''' Nullable lock count exposed through ICheckOutable; GetXML writes the parent spec's
    ''' CheckedOutLockCount instead of this value, and UpdateCheckedOutInformation does not set it
    ''' from the flag.
    ''' </summary>
    Private m_intCheckedOutLockCount As Integer?
    ''' <summary>
    ''' Time of the current check-out, taken from the flag's TimeStamp; Nothing means no flag was
    ''' found on the last refresh.
    ''' </summary>
    Private m_objCheckedOutTime As Date?
    Private m_strBuildingLocation As String
    Private m_strDescription As String
    ''' <summary>
    ''' Free-text building and project types; GetXML turns Nothing here into an empty string for
    ''' their rows.
    ''' </summary>
    Private m_strBuildingType As String
    Private m_strProjectType As String
#End Region 'Member Variables


    ''' <summary>
    ''' Runs the base update with the same editor IDs and queue item type first, then posts
    ''' ClassificationItemDataMapper.Update with this object as sender and a parameter table whose
    ''' only entry maps Specification to the parent spec, so listeners receive the spec alongside
    ''' the details.
    ''' </summary>
    Public Overrides Sub Update(Optional objEditorID As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Update(objEditorID, saveQueueItemType)
        Dim objParameters As New Hashtable()
        objParameters.Add("Specification", ParentSpec)
        NotificationCentre.DefaultCentre.PostNotification("ClassificationItemDataMapper.Update", Me, objParameters)
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Key built from the literal ProjectDetails followed by the text of the parent spec's
    ''' JobDetailsEditorId, then hashed; if that id's text is abc, the hashed string is
    ''' ProjectDetailsabc. It depends only on the parent spec, not on ID or any detail field, so a
    ''' parent spec must be set before reading it.
    ''' </summary>
    Protected Friend Overrides ReadOnly Property EntityKey As Integer
        Get
            Dim objKey As New System.Text.StringBuilder

            objKey.Append("ProjectDetails")
            objKey.Append(ParentSpec.JobDetailsEditorId.ToString)
            Return objKey.ToString.GetHashCode
        End Get
    End Property


    ''' <summary>
    ''' When the Changes set has a Title entry, the parent spec is told the new title; the check
    ''' comes before MyBase.Clean runs, so it sees the changes as they stood before the base
    ''' cleanup.
    ''' </summary>
    Public Overrides Sub Clean()
        If Changes.ContainsKey("Title") Then ParentSpec.ChangeSpecTitle(Title)

        MyBase.Clean()
    End Sub


#Region "Multiplayer"
    ''' <summary>
    ''' Reads the JobDetails binary flag from the parent spec's multiplayer manager and copies its
    ''' user, machine name and timestamp into the check-out properties, returning True. With no flag
    ''' it resets all three to Nothing and returns False. CheckedOutLockCount is left untouched in
    ''' both cases.
    ''' </summary>
    Public Function UpdateCheckedOutInformation() As Boolean
        Dim flag = ParentSpec.MultiplayerManager.GetFlag(BinaryFlagType.JobDetails)

        If flag IsNot Nothing Then
            CheckedOutUserId = flag.User
            CheckedOutMachine = flag.MachineName
            CheckedOutTime = flag.TimeStamp
            Return True
        Else
            CheckedOutUserId = Nothing
            CheckedOutMachine = Nothing
            CheckedOutTime = Nothing
            Return False
        End If
    End Function

    ''' <summary>
    ''' Check-out user id, stored silently: unlike the detail properties, a change here is not
    ''' passed to OnPropertyChanged.
    ''' </summary>
    Public Overridable Property CheckedOutUserId As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(value As String)
            ' VB string equality treats Nothing and the empty string as equal, so assigning ""
            ' over Nothing, or Nothing over "", returns here and the stored value stays as it was.
            If If(value = m_strCheckedOutUserId, True, value IsNot Nothing AndAlso m_strCheckedOutUserId IsNot Nothing AndAlso value.Equals(m_strCheckedOutUserId)) Then Return
            Dim strOld = m_strCheckedOutUserId
            m_strCheckedOutUserId = value
        End Set
    End Property
    Public Overridable Property CheckedOutMachine As String Implements ICheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(value As String)
            ' Same early return as CheckedOutUserId: Nothing and "" count as equal, so the field
            ' keeps whichever of the two it already holds.
            If If(value = m_strCheckedOutMachine, True, value IsNot Nothing AndAlso m_strCheckedOutMachine IsNot Nothing AndAlso value.Equals(m_strCheckedOutMachine)) Then Return
            Dim strOld = m_strCheckedOutMachine
            m_strCheckedOutMachine = value
        End Set
    End Property
    Public Property CheckedOutTime As Date? Implements ICheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutTime
        End Get
        Set(value As Date?)
            ' Nullable Equals: two Nothings are equal, and two values are equal when the dates
            ' match, so only a real change reaches the assignment.
            If m_objCheckedOutTime.Equals(value) Then Return
            Dim objOld = m_objCheckedOutTime
            m_objCheckedOutTime = value
        End Set
    End Property
    Public Property CheckedOutLockCount As Integer? Implements ICheckOutable.CheckedOutLockCount
        Get
            Return m_intCheckedOutLockCount
        End Get
        Set(value As Integer?)
            ' Compared the same way as CheckedOutTime; a new count is stored without raising a
            ' property change.
            If m_intCheckedOutLockCount.Equals(value) Then Return
            Dim intOld = m_intCheckedOutLockCount
            m_intCheckedOutLockCount = value
        End Set
    End Property
#End Region 'Multiplayer

    ''' <summary>
    ''' Reads and writes this instance's ID field.
    ''' </summary>
    Public Property ID As Integer
        Get
            Return m_intID
        End Get
        Set(value As Integer)
            If value = m_intID Then Return
            Dim intOldValue = m_intID
            m_intID = value
            ' Raised after the field is updated, passing the previous value so the change can be
            ' recorded; setting the same number returned earlier and records nothing.
            OnPropertyChanged("ID", intOldValue)
        End Set
    End Property

    Public Property ProjectNumber As String
        Get
            Return m_strProjectNumber
        End Get
        Set(value As String)
            ' VB = on strings treats Nothing and "" alike, so replacing a Nothing number with ""
            ' is not a change and raises nothing. The value feeds both the Reference row and the
            ' ClsT header in GetXML.
            If value = m_strProjectNumber Then Return
            Dim strOldValue = m_strProjectNumber
            m_strProjectNumber = value
            OnPropertyChanged("ProjectNumber", strOldValue)
        End Set
    End Property

    ''' <summary>
    ''' Clean looks for a Title entry in Changes, the same name this setter passes to
    ''' OnPropertyChanged, and pushes the new title to the parent spec.
    ''' </summary>
    Public Property Title As String
        Get
            Return m_strTitle
        End Get
        Set(value As String)
            If value = m_strTitle Then Return

            Dim strOldValue = m_strTitle
            m_strTitle = value
            OnPropertyChanged("Title", strOldValue)
        End Set
    End Property


    Public Property SubTitle As String
        Get
            Return m_strSubTitle
        End Get
        Set(value As String)
            ' Same Nothing-equals-empty early return as the other detail setters; the value is
            ' written to the Subtitle row of GetXML.
            If value = m_strSubTitle Then Return

            Dim strOldValue = m_strSubTitle
            m_strSubTitle = value
            OnPropertyChanged("SubTitle", strOldValue)

        End Set
    End Property


    Public Property BuildingLocation As String
        Get
            Return m_strBuildingLocation
        End Get
        Set(value As String)
            ' Written to the Location row of GetXML, as Description below is to the Description
            ' row.
            If value = m_strBuildingLocation Then Return

            Dim strOldValue = m_strBuildingLocation
            m_strBuildingLocation = value
            OnPropertyChanged("BuildingLocation", strOldValue)

        End Set
    End Property
    Public Property Description As String
        Get
            Return m_strDescription
        End Get
        Set(value As String)
            If value = m_strDescription Then Return

            Dim strOldValue = m_strDescription
            m_strDescription = value
            OnPropertyChanged("Description", strOldValue)

        End Set
    End Property
    Public Property BuildingTypeString As String
        Get
            Return m_strBuildingType
        End Get
        Set(value As String)
            ' When this is Nothing, GetXML writes an empty string in the Building type row rather
            ' than leaving the text out.
            If value = m_strBuildingType Then Return

            Dim strOldValue = m_strBuildingType
            m_strBuildingType = value
            OnPropertyChanged("BuildingTypeString", strOldValue)

        End Set
    End Property
    Public Property ProjectTypeString As String
        Get
            Return m_strProjectType
        End Get
        Set(value As String)
            ' Handled like BuildingTypeString; GetXML writes an empty string for Nothing in the
            ' Project Type row.
            If value = m_strProjectType Then Return

            Dim strOldValue = m_strProjectType
            m_strProjectType = value
            OnPropertyChanged("ProjectTypeString", strOldValue)

        End Set
    End Property
#End Region 'Properties

#Region "XML"
    ''' <summary>
    ''' Builds a QUAVOVEXPage document with a PInf header and one Ents block of seven General
    ''' Details rows.
    ''' </summary>
    Public Function GetXML(bCheckOut As Boolean) As XDocument

        ' Defaults for the two type rows: a Nothing property then still adds an empty text node,
        ' giving <Txt></Txt>, whereas the other rows add nothing for Nothing and end up as <Txt
        ' />.
        Dim strBuildingType As String = String.Empty
        Dim strProjectType As String = String.Empty

        'this will update checkedOutTime, checkedOutMachine and checkedOutUserID for later write
        UpdateCheckedOutInformation()

        If BuildingTypeString IsNot Nothing Then strBuildingType = BuildingTypeString
        If ProjectTypeString IsNot Nothing Then strProjectType = ProjectTypeString

        Dim xmlOutput As XDocument
        Dim xmlClassName As XElement
        ' Holds the single Ents block; it is added to the page after PInf, so the header comes
        ' first.
        Dim lstReturn As New List(Of XElement)
        'create the xdocument
        Dim xeEnts As New XElement((XNamespace.Get("") + "Ents"))
        ' The block carries cde 0 and ttl General Details as attributes, both fixed.
        xeEnts.Add(New XAttribute((XNamespace.Get("") + "cde"), "0"))
        xeEnts.Add(New XAttribute((XNamespace.Get("") + "ttl"), "General Details"))
        With xeEnts
            ' Each row is an Ent whose id follows GenDet|index|key, with indexes 0 to 6 in the
            ' order the rows are added; inside, EBdy holds one Pr with a PrN label and a PrV
            ' value, each wrapped in Txt.
            Dim xeRefEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeRefEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|0|Ref"))
            With xeRefEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        ' Rows 0 to 4 carry isExcluded true; the two type rows, 5 and 6, have no
                        ' isExcluded element at all.
                        Dim xeisExcluded As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded.Add("true")
                        .Add(xeisExcluded)
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add("Reference")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            ' The project number is shown under the label Reference.
                            xeTxt.Add(ProjectNumber)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeRefEnt.Add(xeEBdy)
            End With
            .Add(xeRefEnt)
            Dim xeTitleEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeTitleEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|1|Title"))
            With xeTitleEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded.Add("true")
                        .Add(xeisExcluded)
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add("Title")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add(Title)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeTitleEnt.Add(xeEBdy)
            End With
            .Add(xeTitleEnt)
            Dim xeSubTitleEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeSubTitleEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|2|SubTitle"))
            With xeSubTitleEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded.Add("true")
                        .Add(xeisExcluded)
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            ' The label text is Subtitle, while the id key is SubTitle.
                            xeTxt.Add("Subtitle")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add(SubTitle)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeSubTitleEnt.Add(xeEBdy)
            End With
            .Add(xeSubTitleEnt)
            Dim xeLocationEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeLocationEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|3|Loc"))
            With xeLocationEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded.Add("true")
                        .Add(xeisExcluded)
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add("Location")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add(BuildingLocation)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeLocationEnt.Add(xeEBdy)
            End With
            .Add(xeLocationEnt)
            Dim xeDescriptionEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeDescriptionEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|4|Desc"))
            With xeDescriptionEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded.Add("true")
                        .Add(xeisExcluded)
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add("Description")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add(Description)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeDescriptionEnt.Add(xeEBdy)
            End With
            .Add(xeDescriptionEnt)
            Dim xeBuildingTypeEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeBuildingTypeEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|5|BldTyp"))
            With xeBuildingTypeEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        ' No isExcluded child here, so Pr starts directly with PrN.
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add("Building type")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            ' Uses the defaulted local, which is never Nothing.
                            xeTxt.Add(strBuildingType)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeBuildingTypeEnt.Add(xeEBdy)
            End With
            .Add(xeBuildingTypeEnt)
            Dim xeProjectTypeEnt As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeProjectTypeEnt.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|6|ProTyp"))
            With xeProjectTypeEnt
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xePrN As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add("Project Type")
                            xePrN.Add(xeTxt)
                        End With
                        .Add(xePrN)
                        Dim xePrV As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV
                            Dim xeTxt As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt.Add(strProjectType)
                            xePrV.Add(xeTxt)
                        End With
                        .Add(xePrV)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeProjectTypeEnt.Add(xeEBdy)
            End With
            .Add(xeProjectTypeEnt)
        End With
        ' xmlClassName is just another reference to the finished Ents block.
        xmlClassName = xeEnts
        lstReturn.Add(xmlClassName)

        ' The declaration is version 1.0 with utf-8 encoding and no standalone attribute.
        xmlOutput = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
        With xmlOutput
            Dim xeQUAVOVEXPage As XElement = New XElement((XNamespace.Get("") + "QUAVOVEXPage"))
            ' The explicit empty xmlns matches the empty namespace used for every element name, so
            ' all elements stay in no namespace.
            xeQUAVOVEXPage.Add(New XAttribute((XNamespace.Get("") + "xmlns"), ""))
            With xeQUAVOVEXPage
                ' Header children in fixed order: Tpe, ClsT, Ttl, then checked-out user, time,
                ' machine and lock count.
                Dim xePInf As XElement = New XElement((XNamespace.Get("") + "PInf"))
                With xePInf
                    Dim xeTpe As XElement = New XElement((XNamespace.Get("") + "Tpe"))
                    xeTpe.Add("PROJECTDETAILS")
                    .Add(xeTpe)
                    Dim xeClsT As XElement = New XElement((XNamespace.Get("") + "ClsT"))
                    ' ClsT repeats the project number shown in the Reference row, and Ttl repeats
                    ' the title.
                    xeClsT.Add(ProjectNumber)
                    .Add(xeClsT)
                    Dim xeTtl As XElement = New XElement((XNamespace.Get("") + "Ttl"))
                    xeTtl.Add(Title)
                    .Add(xeTtl)
                    Dim xecheckedOutUserId As XElement = New XElement((XNamespace.Get("") + "checkedOutUserId"))
                    ' User and machine come from the refresh at the top; with no multiplayer flag
                    ' they are Nothing, Add ignores them, and the elements are empty.
                    xecheckedOutUserId.Add(CheckedOutUserId)
                    .Add(xecheckedOutUserId)
                    Dim xecheckedOutTime As XElement = New XElement((XNamespace.Get("") + "checkedOutTime"))
                    ' Format G is the current culture's short date plus long time, so the text
                    ' depends on the machine's regional settings; with no time the element holds
                    ' an empty string.
                    xecheckedOutTime.Add(If(CheckedOutTime.HasValue, CheckedOutTime.Value.ToString("G"), ""))
                    .Add(xecheckedOutTime)
                    Dim xecheckedOutMachine As XElement = New XElement((XNamespace.Get("") + "checkedOutMachine"))
                    xecheckedOutMachine.Add(CheckedOutMachine)
                    .Add(xecheckedOutMachine)
                    Dim xecheckedOutLockCount As XElement = New XElement((XNamespace.Get("") + "checkedOutLockCount"))
                    ' Uses the parent spec's lock count, not this object's CheckedOutLockCount; if
                    ' that is a Nullable with no value, Add ignores it and the element is empty.
                    xecheckedOutLockCount.Add(ParentSpec.CheckedOutLockCount)
                    .Add(xecheckedOutLockCount)
                End With
                xeQUAVOVEXPage.Add(xePInf)
            End With
            ' Adding the list appends its one Ents element after PInf.
            xeQUAVOVEXPage.Add(lstReturn)
            .Add(xeQUAVOVEXPage)
        End With
        Return xmlOutput
    End Function

#End Region 'XML
    ''' <summary>
    ''' Clears the dirty state with property-change reporting suppressed, so marking clean is not
    ''' itself reported; suppression is set back to False afterwards.
    ''' </summary>
    Public Sub SetNotDirty()
        SuppressPropertyChanged = True
        IsDirty = False
        SuppressPropertyChanged = False
    End Sub

End Class
