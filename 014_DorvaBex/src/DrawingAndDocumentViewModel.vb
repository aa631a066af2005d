' Builds one shared view model over the specification's drawings and documents and serialises
' them, with the current check-out state, into a PROJECTDETAILS page XML document. Instance
' creates the object for the first specification passed and keeps returning it until
' RemoveInstance clears it. GetXML refreshes the check-out properties from the document check-out
' flag, then wraps one row element per drawing or document in a single Ents group. Update and Add
' only mark the object dirty. Clean resets that flag only when the save list holds no pending
' DrawingAndDocument items.
Imports System.Xml.Linq
Imports System.Globalization
Imports QUAVOVEXMultiplayerManager

Public Class DrawingAndDocumentViewModel
    Inherits QUAVOVEXSpecObject
    Implements iCheckOutable
    Private Shared _instance As DrawingAndDocumentViewModel = Nothing
    ''' <summary>
    ''' Later calls ignore their argument while an instance exists, so RemoveInstance must run
    ''' before binding to another specification.
    ''' </summary>
    Public Shared Function Instance(specification As Specification) As DrawingAndDocumentViewModel
        If _instance Is Nothing Then _instance = New DrawingAndDocumentViewModel(specification)
        Return _instance
    End Function
    Public Shared Sub RemoveInstance()
        _instance = Nothing
    End Sub
    Private Sub New(specification As Specification)
        ParentSpec = specification
    End Sub

#Region "Properties"

    Public ReadOnly Property DrawingsAndDocuments As List(Of DrawingAndDocument)
        Get
            ' Each read calls GetDrawingsAndDocuments on the parent again, so GetXML sees the list
            ' as it is at the moment of serialising.
            Return ParentSpec.GetDrawingsAndDocuments
        End Get
    End Property
    Protected Friend Overrides ReadOnly Property EntityKey() As Integer
        Get
            ' Keyed on the documents editor id with the same "ProjectDetails" prefix the contract
            ' view model uses, so the two keys differ only through their editor ids.
            Dim strResult As String = "ProjectDetails" & ParentSpec.DocumentsEditorId.ToString()
            Return strResult.GetHashCode()
        End Get
    End Property

#End Region

#Region "XML Functions"
    Public Function GetXML(bCheckOut As Boolean) As XDocument
        ' Must run before the header below is built, or the check-out elements would show stale
        ' values.
        UpdateCheckedOutInformation()

        ' Only ever receives the one Ents element built below, so the page body holds exactly one
        ' group, even when the list is empty.
        Dim arrDrawingAndDocumentsHash As New List(Of XElement)

        Dim currentDrawingAndDocumentsXML As XElement

        ' An empty list leaves this element with no children but it is still emitted.
        currentDrawingAndDocumentsXML = <Ents cde="1" ttl="Documents And Drawings"></Ents>
        For Each objDrawOrDoc As DrawingAndDocument In Me.DrawingsAndDocuments
            Dim objTempDrawOrDocRow As XElement = ReturnProjectInfoDrawingAndDocumentRowXML(objDrawOrDoc)
            currentDrawingAndDocumentsXML.Add(objTempDrawOrDocRow)
        Next

        arrDrawingAndDocumentsHash.Add(currentDrawingAndDocumentsXML)

        Return <?xml version="1.0" encoding="utf-8"?>
               <QUAVOVEXPage xmlns="">
                   <PInf>
                       <Tpe>PROJECTDETAILS</Tpe>
                       <ClsT><%= ParentSpec.ProjectNumber %></ClsT>
                       <Ttl><%= ParentSpec.Title %></Ttl>
                       <checkedOutUserId><%= CheckedOutUserId %></checkedOutUserId>
                       <checkedOutTime><%= If(CheckedOutTime.HasValue, CheckedOutTime.Value.ToString("G"), "") %></checkedOutTime>
                       <checkedOutMachine><%= CheckedOutMachine %></checkedOutMachine>
                       <checkedOutLockCount><%= CheckedOutLockCount %></checkedOutLockCount>
                   </PInf>
                   <%= arrDrawingAndDocumentsHash %>
               </QUAVOVEXPage>
    End Function
    ''' <summary>
    ''' Shared and reads nothing from the view model, so any caller can build a row for a single
    ''' item without an instance.
    ''' </summary>
    Public Shared Function ReturnProjectInfoDrawingAndDocumentRowXML(objDrawOrDoc As DrawingAndDocument) As XElement
        ' A fixed en-GB culture keeps the casing rules the same whatever culture the machine runs
        ' under.
        Dim objTextInfo As TextInfo = New CultureInfo("en-GB", False).TextInfo
        Return <Ent id=<%= objDrawOrDoc.DocumentID %>>
                   <EBdy>
                       <Pr id="ref">
                           <PrN>
                               <Txt>Reference</Txt>
                           </PrN>
                           <PrV>
                               <Txt><%= objDrawOrDoc.Reference %></Txt>
                           </PrV>
                       </Pr>
                       <Pr id="ttl">
                           <PrN>
                               <Txt>Title</Txt>
                           </PrN>
                           <PrV>
                               <Txt><%= objDrawOrDoc.Title %></Txt>
                           </PrV>
                       </Pr>
                       <Pr id="typ">
                           <PrN>
                               <Txt>Type</Txt>
                           </PrN>
                           <PrV>
                               <Txt><%= objTextInfo.ToTitleCase(objDrawOrDoc.Type.ToString().ToLower().Replace("_", " ")) %></Txt>
                           </PrV>
                       </Pr>
                       <Pr id="loc">
                           <PrN>
                               <Txt>Location</Txt>
                           </PrN>
                           <PrV>
                               <Txt><%= objDrawOrDoc.Location %></Txt>
                           </PrV>
                       </Pr>
                       <Pr id="purp">
                           <PrN>
                               <Txt>Purpose</Txt>
                           </PrN>
                           <PrV>
                               <Txt><%= objTextInfo.ToTitleCase(objDrawOrDoc.Purpose.ToString().ToLower().Replace("_", " ")) %></Txt>
                           </PrV>
                       </Pr>
                   </EBdy>
               </Ent>
    End Function

#End Region

#Region "Multiplayer Functions"

    Public Function UpdateCheckedOutInformation() As Boolean
        ' Same flow as the contract view model, but reads the document check-out flag. The flag
        ' must implement IBinaryFileItem or the casts throw.
        Dim objCheckOutInfo As IFlagItem = ParentSpec.MultiplayerManager.GetFlag(BinaryFlagType.DocumentCheckout)
        If objCheckOutInfo IsNot Nothing Then
            CheckedOutUserId = DirectCast(objCheckOutInfo, IBinaryFileItem).User
            CheckedOutMachine = DirectCast(objCheckOutInfo, IBinaryFileItem).MachineName
            CheckedOutTime = objCheckOutInfo.TimeStamp
            Return True
        End If
        CheckedOutUserId = Nothing
        CheckedOutMachine = Nothing
        CheckedOutTime = Nothing
        Return False
    End Function

    Private m_strCheckedOutUserId As String
    Public Overridable Property CheckedOutUserId As String Implements iCheckOutable.CheckedOutUserId
        Get
            Return m_strCheckedOutUserId
        End Get
        Set(value As String)
            ' VB's <> treats Nothing and "" as the same string, so switching between them stores
            ' nothing new.
            If value <> m_strCheckedOutUserId Then
                Dim strOldCheckedOutUserId As String = m_strCheckedOutUserId
                m_strCheckedOutUserId = value
            End If
        End Set
    End Property

    Private m_strCheckedOutMachine As String
    Public Overridable Property CheckedOutMachine As String Implements iCheckOutable.CheckedOutMachine
        Get
            Return m_strCheckedOutMachine
        End Get
        Set(value As String)
            If value <> m_strCheckedOutMachine Then
                Dim strOldCheckedOutMachine As String = m_strCheckedOutMachine
                m_strCheckedOutMachine = value
            End If
        End Set
    End Property

    Private m_objCheckedOutTime As Date?
    Public Overridable Property CheckedOutTime As Date? Implements iCheckOutable.CheckedOutTime
        Get
            Return m_objCheckedOutTime
        End Get
        Set(value As Date?)
            If Not m_objCheckedOutTime.Equals(value) Then
                Dim objOldCheckedOutTime As Date? = m_objCheckedOutTime
                m_objCheckedOutTime = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the contract view model, the field itself is nullable, so setting Nothing is stored
    ''' and GetXML then writes an empty lock count element.
    ''' </summary>
    Private m_intCheckedOutLockCount As Integer? = 1
    Public Property CheckedOutLockCount As Integer? Implements iCheckOutable.CheckedOutLockCount
        Get
            Return m_intCheckedOutLockCount
        End Get
        Set(value As Integer?)
            If Not m_intCheckedOutLockCount.Equals(value) Then
                Dim intOldCheckedOutLockCount As Integer? = m_intCheckedOutLockCount
                m_intCheckedOutLockCount = value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Neither Update nor Add uses its arguments here; each only sets IsDirty.
    ''' </summary>
    Public Overrides Sub Update(Optional objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        IsDirty = True
    End Sub

    Public Overrides Sub Add(Optional suppressNotification As Boolean = False, Optional objEditorIDs As List(Of Guid) = Nothing, Optional saveQueueItemType As SaveListItemType = SaveListItemType.Editor)
        IsDirty = True
    End Sub

    Public Overrides Sub Clean()
        ' Pending changes are always dropped. The dirty flag stays set while the save list still
        ' has DrawingAndDocument items waiting, so the view model keeps reporting unsaved work
        ' until those are saved.
        Changes.Clear()
        If ParentSpec.SaveListManager.HasSaveItemsOfType(GetType(DrawingAndDocument)) = False Then
            IsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the dirty flag without the save-list check that Clean makes.
    ''' </summary>
    Public Sub SetNotDirty()
        IsDirty = False
    End Sub
End Class
