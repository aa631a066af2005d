Imports QUAVOVEXMultiplayerManager

''' <summary>
''' Project details for one specification: reference, titles, location, description and the two type
''' strings. Also mirrors who holds the JobDetails check-out flag.
''' </summary>
Public Class JobDetails
    Inherits QUAVOVEXSpecObject
    Implements ICheckOutable


#Region "Member Variables"
    Private m_strCheckedOutUserId As String
    Private m_objCheckedOutDate As Date?
    Private m_strCheckedOutMachine As String
    Private m_strProjectNumber As String
    Private m_strTitle As String
    Private m_strSubTitle As String
    ''' <summary>
    ''' This field is Shared, so every JobDetails instance reads and writes the same ID value.
    ''' </summary>
    Private Shared m_intID As Integer
    Private m_intCheckedOutLockCount As Integer?
    Private m_objCheckedOutTime As Date?
    Private m_strBuildingLocation As String
    Private m_strDescription As String
    Private m_strBuildingType As String
    Private m_strProjectType As String
#End Region 'Member Variables


    ''' <summary>
    ''' After the base update, posts a notification that carries the parent spec under the key
    ''' "Specification".
    ''' </summary>
    Public Overrides Sub Update(Optional objEditorID As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        MyBase.Update(objEditorID, saveQueueItemType)
        Dim objParameters As New Hashtable()
        objParameters.Add("Specification", ParentSpec)
        NotificationCentre.DefaultCentre.PostNotification("ClassificationItemDataMapper.Update", Me, objParameters)
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The key is the hash of "ProjectDetails" followed by the spec's JobDetailsEditorId. It
    ''' depends only on that id, so two objects in the same spec get the same key. Being a hash,
    ''' distinct ids can still collide.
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
    ''' Only a recorded Title change is passed up to the parent spec. That happens before the base
    ''' clean runs.
    ''' </summary>
    Public Overrides Sub Clean()
        If Changes.ContainsKey("Title") Then ParentSpec.ChangeSpecTitle(Title)

        MyBase.Clean()
    End Sub


#Region "Multiplayer"
    ''' <summary>
    ''' Copies user, machine and time from the JobDetails flag. Returns True when the flag exists.
    ''' Otherwise it clears all three and returns False. The lock count is never touched here.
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
    ''' The check-out setters never call OnPropertyChanged, so these values are not recorded as
    ''' changes.
    ''' </summary>
    Public Overridable Property CheckedOutUserId As String Implements ICheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(value As String)
            ' VB string = treats Nothing and "" as equal. Switching between them is therefore
            ' ignored.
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
            ' Nullable Equals counts two empty values as equal, so resetting Nothing to Nothing
            ' returns early.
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
            If m_intCheckedOutLockCount.Equals(value) Then Return
            Dim intOld = m_intCheckedOutLockCount
            m_intCheckedOutLockCount = value
        End Set
    End Property
#End Region 'Multiplayer

    ''' <summary>
    ''' Reads and writes the Shared field, so a change made through one instance shows on all of
    ''' them.
    ''' </summary>
    Public Property ID As Integer
        Get
            Return m_intID
        End Get
        Set(value As Integer)
            If value = m_intID Then Return
            Dim intOldValue = m_intID
            m_intID = value
            OnPropertyChanged("ID", intOldValue)
        End Set
    End Property

    Public Property ProjectNumber As String
        Get
            Return m_strProjectNumber
        End Get
        Set(value As String)
            ' Like the other string setters below, this relies on VB = treating Nothing and "" as
            ' equal. Neither that switch nor an unchanged value raises a change.
            If value = m_strProjectNumber Then Return
            Dim strOldValue = m_strProjectNumber
            m_strProjectNumber = value
            OnPropertyChanged("ProjectNumber", strOldValue)
        End Set
    End Property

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

        Dim strBuildingType As String = String.Empty
        Dim strProjectType As String = String.Empty

        'this will update checkedOutTime, checkedOutMachine and checkedOutUserID for later write
        UpdateCheckedOutInformation()

        ' Null type strings become empty text. A null ProjectNumber, Title or other field adds no
        ' content, which also leaves an empty Txt element.
        If BuildingTypeString IsNot Nothing Then strBuildingType = BuildingTypeString
        If ProjectTypeString IsNot Nothing Then strProjectType = ProjectTypeString

        Dim xmlOutput As XDocument
        Dim xmlClassName As XElement
        Dim lstReturn As New List(Of XElement)
        'create the xdocument
        Dim xeEnts_1 As New XElement((XNamespace.Get("") + "Ents"))
        xeEnts_1.Add(New XAttribute((XNamespace.Get("") + "cde"), "0"))
        xeEnts_1.Add(New XAttribute((XNamespace.Get("") + "ttl"), "General Details"))
        With xeEnts_1
            Dim xeEnt_1 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            ' Row ids follow "GenDet|index|name", with indexes 0 to 6 in output order. Keep the
            ' indexes matching the order the rows are added in.
            xeEnt_1.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|0|Ref"))
            With xeEnt_1
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        ' The first five rows are marked isExcluded "true".
                        Dim xeisExcluded_2 As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded_2.Add("true")
                        .Add(xeisExcluded_2)
                        Dim xePrN_3 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_3
                            Dim xeTxt_4 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_4.Add("Reference")
                            xePrN_3.Add(xeTxt_4)
                        End With
                        .Add(xePrN_3)
                        Dim xePrV_5 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_5
                            Dim xeTxt_6 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_6.Add(ProjectNumber)
                            xePrV_5.Add(xeTxt_6)
                        End With
                        .Add(xePrV_5)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_1.Add(xeEBdy)
            End With
            .Add(xeEnt_1)
            Dim xeEnt_8 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeEnt_8.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|1|Title"))
            With xeEnt_8
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded_12 As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded_12.Add("true")
                        .Add(xeisExcluded_12)
                        Dim xePrN_9 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_9
                            Dim xeTxt_10 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_10.Add("Title")
                            xePrN_9.Add(xeTxt_10)
                        End With
                        .Add(xePrN_9)
                        Dim xePrV_11 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_11
                            Dim xeTxt_12 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_12.Add(Title)
                            xePrV_11.Add(xeTxt_12)
                        End With
                        .Add(xePrV_11)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_8.Add(xeEBdy)
            End With
            .Add(xeEnt_8)
            Dim xeEnt_14 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeEnt_14.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|2|SubTitle"))
            With xeEnt_14
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded_18 As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded_18.Add("true")
                        .Add(xeisExcluded_18)
                        Dim xePrN_15 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_15
                            Dim xeTxt_16 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_16.Add("Subtitle")
                            xePrN_15.Add(xeTxt_16)
                        End With
                        .Add(xePrN_15)
                        Dim xePrV_17 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_17
                            Dim xeTxt_18 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_18.Add(SubTitle)
                            xePrV_17.Add(xeTxt_18)
                        End With
                        .Add(xePrV_17)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_14.Add(xeEBdy)
            End With
            .Add(xeEnt_14)
            Dim xeEnt_20 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeEnt_20.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|3|Loc"))
            With xeEnt_20
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded_24 As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded_24.Add("true")
                        .Add(xeisExcluded_24)
                        Dim xePrN_21 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_21
                            Dim xeTxt_22 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_22.Add("Location")
                            xePrN_21.Add(xeTxt_22)
                        End With
                        .Add(xePrN_21)
                        Dim xePrV_23 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_23
                            Dim xeTxt_24 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_24.Add(BuildingLocation)
                            xePrV_23.Add(xeTxt_24)
                        End With
                        .Add(xePrV_23)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_20.Add(xeEBdy)
            End With
            .Add(xeEnt_20)
            Dim xeEnt_26 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeEnt_26.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|4|Desc"))
            With xeEnt_26
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xeisExcluded_30 As XElement = New XElement((XNamespace.Get("") + "isExcluded"))
                        xeisExcluded_30.Add("true")
                        .Add(xeisExcluded_30)
                        Dim xePrN_27 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_27
                            Dim xeTxt_28 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_28.Add("Description")
                            xePrN_27.Add(xeTxt_28)
                        End With
                        .Add(xePrN_27)
                        Dim xePrV_29 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_29
                            Dim xeTxt_30 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_30.Add(Description)
                            xePrV_29.Add(xeTxt_30)
                        End With
                        .Add(xePrV_29)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_26.Add(xeEBdy)
            End With
            .Add(xeEnt_26)
            Dim xeEnt_32 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeEnt_32.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|5|BldTyp"))
            With xeEnt_32
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        ' The building and project type rows have no isExcluded element.
                        Dim xePrN_33 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_33
                            Dim xeTxt_34 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_34.Add("Building type")
                            xePrN_33.Add(xeTxt_34)
                        End With
                        .Add(xePrN_33)
                        Dim xePrV_35 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_35
                            Dim xeTxt_36 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_36.Add(strBuildingType)
                            xePrV_35.Add(xeTxt_36)
                        End With
                        .Add(xePrV_35)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_32.Add(xeEBdy)
            End With
            .Add(xeEnt_32)
            Dim xeEnt_38 As XElement = New XElement((XNamespace.Get("") + "Ent"))
            xeEnt_38.Add(New XAttribute((XNamespace.Get("") + "id"), "GenDet|6|ProTyp"))
            With xeEnt_38
                Dim xeEBdy As XElement = New XElement((XNamespace.Get("") + "EBdy"))
                With xeEBdy
                    Dim xePr As XElement = New XElement((XNamespace.Get("") + "Pr"))
                    With xePr
                        Dim xePrN_39 As XElement = New XElement((XNamespace.Get("") + "PrN"))
                        With xePrN_39
                            Dim xeTxt_40 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_40.Add("Project Type")
                            xePrN_39.Add(xeTxt_40)
                        End With
                        .Add(xePrN_39)
                        Dim xePrV_41 As XElement = New XElement((XNamespace.Get("") + "PrV"))
                        With xePrV_41
                            Dim xeTxt_42 As XElement = New XElement((XNamespace.Get("") + "Txt"))
                            xeTxt_42.Add(strProjectType)
                            xePrV_41.Add(xeTxt_42)
                        End With
                        .Add(xePrV_41)
                    End With
                    xeEBdy.Add(xePr)
                End With
                xeEnt_38.Add(xeEBdy)
            End With
            .Add(xeEnt_38)
        End With
        ' The list holds only the Ents element. It is appended after PInf, so PInf comes first in
        ' the page.
        xmlClassName = xeEnts_1
        lstReturn.Add(xmlClassName)

        xmlOutput = New XDocument(New XDeclaration("1.0", "utf-8", Nothing))
        With xmlOutput
            Dim xeQUAVOVEXPage As XElement = New XElement((XNamespace.Get("") + "QUAVOVEXPage"))
            ' Adds an empty default namespace declaration, so the page and its children carry no
            ' namespace.
            xeQUAVOVEXPage.Add(New XAttribute((XNamespace.Get("") + "xmlns"), ""))
            With xeQUAVOVEXPage
                Dim xePInf As XElement = New XElement((XNamespace.Get("") + "PInf"))
                With xePInf
                    Dim xeTpe As XElement = New XElement((XNamespace.Get("") + "Tpe"))
                    ' The page type is "PROJECTDETAILS". ClsT holds the project number.
                    xeTpe.Add("PROJECTDETAILS")
                    .Add(xeTpe)
                    Dim xeClsT As XElement = New XElement((XNamespace.Get("") + "ClsT"))
                    xeClsT.Add(ProjectNumber)
                    .Add(xeClsT)
                    Dim xeTtl As XElement = New XElement((XNamespace.Get("") + "Ttl"))
                    xeTtl.Add(Title)
                    .Add(xeTtl)
                    Dim xecheckedOutUserId As XElement = New XElement((XNamespace.Get("") + "checkedOutUserId"))
                    xecheckedOutUserId.Add(CheckedOutUserId)
                    .Add(xecheckedOutUserId)
                    Dim xecheckedOutTime As XElement = New XElement((XNamespace.Get("") + "checkedOutTime"))
                    ' "G" is the general date and long time pattern of the current culture, so the
                    ' text changes with the machine's regional settings. The element is empty when
                    ' no time is set.
                    xecheckedOutTime.Add(If(CheckedOutTime.HasValue, CheckedOutTime.Value.ToString("G"), ""))
                    .Add(xecheckedOutTime)
                    Dim xecheckedOutMachine As XElement = New XElement((XNamespace.Get("") + "checkedOutMachine"))
                    xecheckedOutMachine.Add(CheckedOutMachine)
                    .Add(xecheckedOutMachine)
                    Dim xecheckedOutLockCount As XElement = New XElement((XNamespace.Get("") + "checkedOutLockCount"))
                    ' Writes the parent spec's lock count, not this object's CheckedOutLockCount.
                    xecheckedOutLockCount.Add(ParentSpec.CheckedOutLockCount)
                    .Add(xecheckedOutLockCount)
                End With
                xeQUAVOVEXPage.Add(xePInf)
            End With
            xeQUAVOVEXPage.Add(lstReturn)
            .Add(xeQUAVOVEXPage)
        End With
        Return xmlOutput
    End Function

#End Region 'XML
    ''' <summary>
    ''' Notifications are switched off while IsDirty is cleared, so resetting the flag raises no
    ''' property change. They are switched back on afterwards.
    ''' </summary>
    Public Sub SetNotDirty()
        SuppressPropertyChanged = True
        IsDirty = False
        SuppressPropertyChanged = False
    End Sub

End Class
