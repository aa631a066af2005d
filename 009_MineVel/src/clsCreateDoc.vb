' Presents a specification file as a document for a tree view. OpenDoc loads the specification and
' primes its cache, passing this object in as the cache's progress sink. GetTreeFormatXML turns
' groups, subgroups, work sections and clause entities into a nested TreeNodes XML document, and
' the image and path methods map each node of that tree to an icon or a link. The XML is kept in
' the temp folder and reused while it is newer than the source file, so only a rebuild needs
' OpenDoc to have set the specification first. Guidance links depend on a registry value that is
' read again on each call.
Imports System.ComponentModel
Imports Microsoft.Win32

Imports DorvaBex
Imports QuadeLix

Friend Class clsCreateDoc : Implements iQUAVOVEXDoc
  Implements ICacheProgress

  ''' <summary>
  ''' Raised as (current, maximum) while the tree XML is built. A final (0, 0) marks the end of the
  ''' build.
  ''' </summary>
  Public Event progressBarUpdate(ByVal intValue As Integer, ByVal intMax As Integer) Implements iQUAVOVEXDoc.progressBarUpdate

  Private m_strFileName As String
  ''' <summary>
  ''' Stays Nothing until OpenDoc succeeds, and is set back to Nothing by a failed OpenDoc and by
  ''' CloseDoc.
  ''' </summary>
  Private m_objSpecification As Specification

  Friend Sub New(ByVal strFileName As String)
    MyBase.New()

    m_strFileName = strFileName
    m_objSpecification = Nothing
  End Sub

  Public Sub CloseDoc() Implements iQUAVOVEXDoc.CloseDoc
    ' The reference is dropped and a collection is forced only when a specification is open, so a
    ' second CloseDoc does nothing.
    If m_objSpecification IsNot Nothing Then
      m_objSpecification = Nothing
      GC.Collect()
    End If
  End Sub

  Public ReadOnly Property FileName() As String Implements iQUAVOVEXDoc.FileName
    Get
      Return m_strFileName
    End Get
  End Property

  Public ReadOnly Property QuavovexPerspectiveWorkspace() As Object Implements iQUAVOVEXDoc.QuavovexPerspectiveWorkspace
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Returns an empty string when no guidance URL is configured or the node type has no page. With
  ''' no node it returns the base URL. Otherwise the node's Tag must be a clsNodeTag, and its
  ''' annotation picks the page.
  ''' </summary>
  Public Function GetGuidancePath(ByVal objNode As TreeNode) As String Implements iQUAVOVEXDoc.GetGuidancePath
    Dim strPath As String

    strPath = ""

    If ShowQUAVOVEXCreateGuidance() Then
      If objNode Is Nothing Then
        strPath = QUAVOVEXCreateGuidanceURL()
      Else
        With CType(objNode.Tag, clsNodeTag)
          If ShowQUAVOVEXCreateGuidance() Then
            Select Case .NodeType
              Case clsNodeTag.NodeTypes.CreateSystem, clsNodeTag.NodeTypes.CreateProduct
                ' For example, a system or product node with Group "20" and SectionKey "310" gets
                ' the base URL followed by WorkSection.aspx?parentNotation=20_310.
                strPath = String.Format("{0}/{1}", QUAVOVEXCreateGuidanceURL, "WorkSection.aspx?parentNotation=" + .Annotation.Group + "_" + .Annotation.SectionKey)
              Case clsNodeTag.NodeTypes.CreateProjectManagement, clsNodeTag.NodeTypes.CreatePrelim, clsNodeTag.NodeTypes.CreateWorkSection
                strPath = String.Format("{0}/{1}", QUAVOVEXCreateGuidanceURL, "WorkSection.aspx?parentNotation=" + .Annotation.Number)
              Case clsNodeTag.NodeTypes.CreateSubGroup
                strPath = String.Format("{0}/{1}", QUAVOVEXCreateGuidanceURL, "SubGroup.aspx?parentNotation=" + .Annotation.Number)
              Case clsNodeTag.NodeTypes.CreateGroup
                strPath = String.Format("{0}/{1}", QUAVOVEXCreateGuidanceURL, "Group.aspx?parentNotation=" + .Annotation.Number)
            End Select
          End If

        End With
      End If
    End If

    Return strPath
  End Function

  ''' <summary>
  ''' The node is ignored, so every node gets the same link built from the global base URL.
  ''' </summary>
  Public Function GetManufPath(ByVal objNode As TreeNode) As String Implements iQUAVOVEXDoc.GetManufPath
    Return g_strQUAVOVEXPlusURL & "/DefaultLive.aspx?&ll=QUAVOVEXBuildingFull"
  End Function

  ''' <summary>
  ''' Group, subgroup and work section nodes share the folder icon, and any NodeType not listed
  ''' falls to the Admin icon.
  ''' </summary>
  Public Function GetNodeImage(ByVal objNode As System.Xml.XmlElement) As modAnnot.ImageIndexes Implements iQUAVOVEXDoc.GetNodeImage
    Select Case objNode.GetAttribute("NodeType")
      Case "CreateGroup"
        Return modAnnot.ImageIndexes.CreateFolder

      Case "CreateSubGroup"
        Return modAnnot.ImageIndexes.CreateFolder

      Case "CreatePrelim"
        Return modAnnot.ImageIndexes.CreatePrelim

      Case "CreateWorkSection"
        Return modAnnot.ImageIndexes.CreateFolder

      Case "CreateSystem"
        Return modAnnot.ImageIndexes.CreateSystem

      Case "CreateProduct"
        Return modAnnot.ImageIndexes.CreateProduct

      Case "CreateProjectManagement"
        Return modAnnot.ImageIndexes.CreateProjectManagement

      Case Else
        Return modAnnot.ImageIndexes.Admin
    End Select
  End Function

  Public Function GetTreeFormatXML() As System.Xml.XmlDocument Implements iQUAVOVEXDoc.GetTreeFormatXML
    Dim xmlRetVal As Xml.XmlDocument
    Dim xmlElement As XElement
    Dim xmlDocElem As Xml.XmlElement
    Dim xmlChildElement As XElement
    Dim xmlSubChildElement As XElement
    Dim xmlProductElement As XElement
    Dim strTempFile As String
    Dim blnOpenNew As Boolean

    ' The cache file name comes from the hash of the source path, so each path maps to its own
    ' .tan file in the temp folder.
    strTempFile = IO.Path.GetTempPath.ToString & m_strFileName.GetHashCode.ToString & ".tan"
    blnOpenNew = False

    ' The cached tree is reused only when it exists and the source file was last written before
    ' it. Any later save of the source forces a rebuild.
    If My.Computer.FileSystem.FileExists(strTempFile) = True AndAlso My.Computer.FileSystem.GetFileInfo(m_strFileName).LastWriteTimeUtc < My.Computer.FileSystem.GetFileInfo(strTempFile).LastWriteTimeUtc Then
      blnOpenNew = True
    End If

    xmlRetVal = New Xml.XmlDocument
    ' A rebuild reads m_objSpecification, so OpenDoc must have succeeded before this branch runs.
    If blnOpenNew = False Then

      xmlRetVal.LoadXml("<TreeNodes/>")
      xmlDocElem = xmlRetVal.DocumentElement

      Dim objNodes As XElement
      Dim objNodeTextAttr, objCodeAttr, objGroupCodeAttr, objNodeTypeAttr, objClauseNumberAttr, objTitleAttr, objWorkSectionCodeAttr, objCopyTextAttr, objSubGroupCodeAttr, objSuffixAttr As XAttribute
      Dim recGroup, recWorksection, recSubgroup As ClassificationItem
      Dim groupCode As String

      objNodes = New XElement("TreeNodes")
      ' Starts at -100 so that the first group's +100 reports 0.
      Dim cctProgress As Double = -100

      Dim recGroups = m_objSpecification.GetGroups()
      For Each recGroup In recGroups
        ' The maximum is 100 units per group, counting excluded groups too. With 4 groups the
        ' maximum is 400, and the third group starts at 200.
        Dim ctProgress As Double = recGroups.Length * 100
        cctProgress += 100
        Dim cItemProgress As Double = 0
        RaiseEvent progressBarUpdate(cctProgress, ctProgress)
        ' A group is shown if it is not excluded and is "90", "45" or has systems. An NRM2 group
        ' "00" with editable work sections is also shown, even when excluded.
        If (
            (recGroup.Excluded = False AndAlso (recGroup.Notation = "90" Or recGroup.Notation = "45" Or recGroup.HasSystems)) _
            Or (recGroup.Type = ClassificationItem.ClassificationItemType.NRM2_Group AndAlso recGroup.Notation = "00" AndAlso recGroup.HasEditableWorksections)
            ) Then
          Dim pm As Boolean = False

          xmlElement = New XElement("TreeNode")

          ' Group "00" becomes a project management node rather than a plain group.
          If recGroup.Notation = "00" Then
            pm = True
          End If

          ' Underscores become dashes only in the displayed code. The Code attribute keeps the raw
          ' notation.
          groupCode = recGroup.Notation.Replace("_", "-")
          objNodeTextAttr = New XAttribute("NodeText", String.Format("{0} {1}", groupCode, recGroup.Title))
          objCodeAttr = New XAttribute("Code", recGroup.Notation)
          If pm = True Then
            objNodeTypeAttr = New XAttribute("NodeType", "CreateProjectManagement")
          Else
            objNodeTypeAttr = New XAttribute("NodeType", "CreateGroup")
          End If
          objTitleAttr = New XAttribute("Title", If(String.IsNullOrEmpty(recGroup.Title), "Untitled", recGroup.Title))
          objCopyTextAttr = New XAttribute("CopyText", String.Format("{0} {1}", groupCode, If(String.IsNullOrEmpty(recGroup.Title), "Untitled", recGroup.Title)))
          xmlElement.Add(objNodeTextAttr, objCodeAttr, objNodeTypeAttr, objTitleAttr, objCopyTextAttr)

          objNodes.Add(xmlElement)

          ' One attribute object is added to many descendants. LINQ to XML copies an attribute
          ' that already has a parent, so each element gets its own copy.
          objGroupCodeAttr = New XAttribute("GroupCode", recGroup.Notation)

          'make subgroup node
          Dim recSubGroups = recGroup.GetSubGroups(True)
          For Each recSubgroup In recSubGroups
            ' Each group's 100 units are split evenly among its subgroups. With 5 subgroups, each
            ' step adds 20.
            cItemProgress += (100 / recSubGroups.Length)
            RaiseEvent progressBarUpdate(cctProgress + cItemProgress, ctProgress)

            If (
              (recGroup.Excluded = False AndAlso (recGroup.Notation = "90" Or recGroup.Notation = "45" Or recGroup.HasSystems)) _
              Or (recSubgroup.Type = ClassificationItem.ClassificationItemType.NRM2_Group AndAlso recSubgroup.Notation.StartsWith("00") AndAlso recSubgroup.HasEditableWorksections)
              ) Then
              ' The subgroup code is the second underscore-separated part, so "20_30" shows as
              ' "30". A notation without an underscore throws here.
              groupCode = recSubgroup.Notation.Split(CChar("_"))(1)

              xmlChildElement = New XElement("TreeNode")
              objNodeTextAttr = New XAttribute("NodeText", String.Format("{0} {1}", groupCode, recSubgroup.Title))
              objCodeAttr = New XAttribute("Code", recSubgroup.Notation)
              objNodeTypeAttr = New XAttribute("NodeType", "CreateSubGroup")
              objTitleAttr = New XAttribute("Title", If(String.IsNullOrEmpty(recSubgroup.Title), "Untitled", recSubgroup.Title))
              objCopyTextAttr = New XAttribute("CopyText", String.Format("{0} {1}", groupCode, recSubgroup.Title))
              xmlChildElement.Add(objNodeTextAttr, objCodeAttr, objNodeTypeAttr, objTitleAttr, objCopyTextAttr, objGroupCodeAttr)
              xmlElement.Add(xmlChildElement)

              objSubGroupCodeAttr = New XAttribute("SubGroupCode", recSubgroup.Notation)

              For Each recWorksection In recSubgroup.GetWorkSections(True)
                'generate nodes for prelim/worksections
                If recWorksection.Type = ClassificationItem.ClassificationItemType.NRM2_Preliminaries Or recWorksection.Type = ClassificationItem.ClassificationItemType.NRM2_Employers_Requirements Then
                  ' Work section notations need at least three underscore-separated parts. The
                  ' third part is displayed, so "20_30_10" shows as "10".
                  groupCode = recWorksection.Notation.Split(CChar("_"))(2)
                  xmlSubChildElement = New XElement("TreeNode")
                  objNodeTextAttr = New XAttribute("NodeText", String.Format("{0} {1}", groupCode, recWorksection.Title))
                  objCodeAttr = New XAttribute("Code", recWorksection.Notation)
                  objNodeTypeAttr = New XAttribute("NodeType", "CreatePrelim")
                  objTitleAttr = New XAttribute("Title", If(String.IsNullOrEmpty(recWorksection.Title), "Untitled", recWorksection.Title))
                  objCopyTextAttr = New XAttribute("CopyText", String.Format("{0} {1}", groupCode, recWorksection.Title))
                  xmlSubChildElement.Add(objNodeTextAttr, objCodeAttr, objNodeTypeAttr, objTitleAttr, objCopyTextAttr, objGroupCodeAttr, objSubGroupCodeAttr)
                  xmlChildElement.Add(xmlSubChildElement)
                Else
                  groupCode = recWorksection.Notation.Split(CChar("_"))(2)
                  xmlSubChildElement = New XElement("TreeNode")
                  objNodeTextAttr = New XAttribute("NodeText", String.Format("{0} {1}", groupCode, recWorksection.Title))
                  objCodeAttr = New XAttribute("Code", recWorksection.Notation)
                  objNodeTypeAttr = New XAttribute("NodeType", "CreateWorkSection")
                  objTitleAttr = New XAttribute("Title", If(String.IsNullOrEmpty(recWorksection.Title), "Untitled", recWorksection.Title))
                  objCopyTextAttr = New XAttribute("CopyText", String.Format("{0} {1}", groupCode, recWorksection.Title))
                  xmlSubChildElement.Add(objNodeTextAttr, objCodeAttr, objNodeTypeAttr, objTitleAttr, objCopyTextAttr, objGroupCodeAttr, objSubGroupCodeAttr)
                  xmlChildElement.Add(xmlSubChildElement)

                  ' Set only for ordinary work sections. Prelim nodes get no children, so they
                  ' carry no work section code.
                  objWorkSectionCodeAttr = New XAttribute("WorkSectionCode", recWorksection.Notation)

                  Dim entTitle, entTitleSuffix As String

                  For Each recSystem In recWorksection.GetChildClassificationItems(True)
                    For Each recProduct In recSystem.GetEntities
                      ' The fourth part of the entity notation is the clause key. CInt throws if
                      ' that part is not numeric, and the whole build fails.
                      Dim AnnotationCodes As String() = recProduct.Notation.Split("_")
                      Dim SectionKey As String = AnnotationCodes(3)
                      Dim SectionKeyAsNumber As Integer = CInt(SectionKey)

                      ' Keys 100–199 become system nodes and 300–599 become product nodes. Other
                      ' keys, such as 200–299, and excluded entities are skipped.
                      If recProduct.IsExcluded = False And ((SectionKeyAsNumber >= 100 And SectionKeyAsNumber <= 199) Or (SectionKeyAsNumber >= 300 And SectionKeyAsNumber <= 599)) Then
                        groupCode = String.Format("{0}-{1}-{2}", AnnotationCodes(0), AnnotationCodes(1), AnnotationCodes(2))

                        entTitle = recProduct.Title
                        entTitleSuffix = ""

                        If Not String.IsNullOrEmpty(recProduct.Suffix) Then
                          entTitle += " " + recProduct.Suffix

                          ' Only the exact lowercase text "type " is removed. A suffix "type A"
                          ' turns the title "Wall" into "Wall type A" and the clause suffix into
                          ' "A".
                          entTitleSuffix = Replace(recProduct.Suffix, "type ", "")
                        End If

                        xmlProductElement = New XElement("TreeNode")
                        ' For notation "20_30_10_310" with suffix "type A", the NodeText reads
                        ' "Wall type A (20-30-10/310A)". The Code becomes "20_30_10_310A" and the
                        ' ClauseNumber becomes "310A".
                        objNodeTextAttr = New XAttribute("NodeText", String.Format("{0} ({1}/{2})", entTitle, groupCode, SectionKey & entTitleSuffix))
                        objCodeAttr = New XAttribute("Code", recProduct.Notation & entTitleSuffix)
                        If SectionKeyAsNumber >= 300 And SectionKeyAsNumber <= 599 Then
                          objNodeTypeAttr = New XAttribute("NodeType", "CreateProduct")
                        Else
                          objNodeTypeAttr = New XAttribute("NodeType", "CreateSystem")
                        End If
                        objTitleAttr = New XAttribute("Title", entTitle)
                        objSuffixAttr = New XAttribute("Suffix", entTitleSuffix)
                        objClauseNumberAttr = New XAttribute("ClauseNumber", SectionKey & entTitleSuffix)
                        objCopyTextAttr = New XAttribute("CopyText", String.Format("{0}/{1} {2}", groupCode, SectionKey & entTitleSuffix, recProduct.ClauseTitleFull))
                        xmlProductElement.Add(objNodeTextAttr, objCodeAttr, objNodeTypeAttr, objTitleAttr, objCopyTextAttr, objGroupCodeAttr, objSubGroupCodeAttr, objWorkSectionCodeAttr, objClauseNumberAttr, objSuffixAttr)
                        xmlSubChildElement.Add(xmlProductElement)
                      End If
                    Next
                  Next
                End If
              Next

            End If

          Next

        End If

      Next

      RaiseEvent progressBarUpdate(0, 0)

      ' The LINQ tree is serialised and parsed into the XmlDocument the interface returns. It is
      ' also saved as the cache for later calls.
      xmlRetVal.LoadXml(objNodes.ToString)
      xmlRetVal.Save(strTempFile)
    Else
      xmlRetVal.Load(strTempFile)
    End If
    Return xmlRetVal
  End Function

  Public Function OpenDoc() As Boolean Implements iQUAVOVEXDoc.OpenDoc
    Dim objSpecMan As DorvaBex.QUAVOVEXSpecMan

    Try

      ' A missing file returns False without showing a message.
      If My.Computer.FileSystem.FileExists(m_strFileName) = False Then Return False

      Dim objViewLogger As New QUAVOVEXCreateUpgradeListener()

      objSpecMan = New DorvaBex.QUAVOVEXSpecMan
      m_objSpecification = objSpecMan.OpenSpecification(m_strFileName, objViewLogger, Nothing)

      Dim args As New DoWorkEventArgs(Me)
      ' The worker is assigned before priming because PrimeCache receives this object, and its
      ' Worker property returns whatever was last assigned here.
      Worker = New System.ComponentModel.BackgroundWorker With {
        .WorkerReportsProgress = True,
        .WorkerSupportsCancellation = True
      }

      m_objSpecification.CacheAccessor.PrimeCache(Me, args)

      ' Success also requires that the upgrade listener was not cancelled during opening.
      If m_objSpecification IsNot Nothing AndAlso objViewLogger.Cancel = False Then
        Return True
      End If

    Catch ex As Exception
      ' Only a wrong-version inner message gets the version handling. Every other failure shows
      ' the raw exception text.
      If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message.Contains("Database is the wrong version for this software") Then
        ' Set before any message so the version error is not reported a second time elsewhere.
        GlobalOptions.SuppressVersionError = True

        Dim requiredVersion As String
        Dim detectedVersion As String

        Dim upgradeMessage = ex.InnerException.Message
        Dim startOfReq = "Require: "
        Dim endOfReqStart = "; Actual: "

        ' Takes the text between the last "Require: " and the last "; Actual: ". For "...Require:
        ' 5.2; Actual: 5.1", required is "5.2" and detected is "5.1".
        requiredVersion = upgradeMessage.Substring(upgradeMessage.LastIndexOf(startOfReq) + startOfReq.Length, upgradeMessage.LastIndexOf(endOfReqStart) - (upgradeMessage.LastIndexOf(startOfReq) + startOfReq.Length))
        ' Takes everything after the last "; Actual: " to the end of the message.
        detectedVersion = upgradeMessage.Substring(upgradeMessage.LastIndexOf(endOfReqStart) + endOfReqStart.Length, upgradeMessage.Length - (upgradeMessage.LastIndexOf(endOfReqStart) + endOfReqStart.Length))

        ' The versions are compared as versions, and equal versions show no message. A detected
        ' version that does not parse counts as older, as it does when the job is opened.
        Dim objRequired As Version = Nothing
        Dim objDetected As Version = Nothing
        Version.TryParse(requiredVersion, objRequired)
        Version.TryParse(detectedVersion, objDetected)
        ' A detected version newer than the required one asks the user to upgrade this tool.
        ' Version.CompareTo treats a Nothing argument as smaller, so an unparsable required
        ' version also lands here.
        If objDetected IsNot Nothing AndAlso objDetected.CompareTo(objRequired) > 0 Then
          MsgBox("QUAVOVEX Annotator can't open this file" & vbCrLf & vbCrLf & "Upgrade to the latest version of QUAVOVEX Annotator from http://www.vendor.example/tools/.")
        ElseIf objDetected Is Nothing OrElse objDetected.CompareTo(objRequired) < 0 Then
          MsgBox("QUAVOVEX Annotator can't open this file" & vbCrLf & vbCrLf & "Please open your job in QUAVOVEX Create to automatically upgrade it to " + requiredVersion)
        End If
      Else
        MsgBox("line 299 clscreatedoc" + ex.Message.ToString + " - - " + If(ex.InnerException IsNot Nothing, ex.InnerException.ToString, ""))
      End If
      ' The specification is cleared on every failure, so later calls see no open document.
      m_objSpecification = Nothing
      Return False
    End Try
  End Function

#Region " IDisposable Support "
  Private disposedValue As Boolean = False        ' To detect redundant calls

  ''' <summary>
  ''' Returns True only when the registry key exists and holds a non-empty guidance URL. Any
  ''' exception gives False.
  ''' </summary>
  Public Shared Function ShowQUAVOVEXCreateGuidance() As Boolean
    Dim strBasePath As String
    Dim strURL As String


    Try
      strBasePath = GetRegistryPathForPlatform("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Tools\QUAVOVEX Annotator")

      strURL = ""
      Using reg As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(strBasePath)
        If Not reg Is Nothing Then
          strURL = CStr(reg.GetValue("QUAVOVEXCreateGuidanceURL", ""))
        End If
      End Using

      If strURL = "" Then
        ShowQUAVOVEXCreateGuidance = False
        Exit Function
      End If

      ShowQUAVOVEXCreateGuidance = True

    Catch ex As Exception
      ShowQUAVOVEXCreateGuidance = False
    End Try

  End Function

  Public Shared Function QUAVOVEXCreateGuidanceURL() As String
    Dim strBasePath As String


    Try
      strBasePath = GetRegistryPathForPlatform("SOFTWARE\QUAVABEX Ltd.\QUAVOVEX Tools\QUAVOVEX Annotator")
      Using reg As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey(strBasePath)
        ' If the key is missing, reg is Nothing and the call throws, which the Catch turns into an
        ' empty string.
        QUAVOVEXCreateGuidanceURL = CStr(reg.GetValue("QUAVOVEXCreateGuidanceURL", ""))
      End Using

    Catch ex As Exception
      QUAVOVEXCreateGuidanceURL = ""
    End Try

  End Function

  ' IDisposable
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then

    End If
    ' Only the flag is set. No resources are released here.
    Me.disposedValue = True
  End Sub

#Region " IDisposable Support "
  ' Do not change or add Overridable to these methods.
  ' Put cleanup code in Dispose(ByVal disposing As Boolean).
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    ' Tells the runtime that no finaliser work is left for this object.
    GC.SuppressFinalize(Me)
  End Sub

#End Region

#End Region

  Private _CacheProgressWorker As System.ComponentModel.BackgroundWorker


  ''' <summary>
  ''' The cache callbacks do nothing here. Progress for the tree comes only from progressBarUpdate
  ''' in GetTreeFormatXML.
  ''' </summary>
  Public Sub CacheSchedule(objSpec As Specification, ByRef schedule As Schedule) Implements ICacheProgress.CacheSchedule

  End Sub

  Public Sub CacheWorkSection(objSpec As Specification, workSection As ClassificationItem) Implements ICacheProgress.CacheWorkSection

  End Sub

  ''' <summary>
  ''' Always reports not cancelled, and assignments are discarded.
  ''' </summary>
  Public Property Cancel As Boolean Implements ICacheProgress.Cancel
    Get
      Return False
    End Get
    Set(value As Boolean)

    End Set
  End Property

  Public Sub ErrorHandler(ex As Exception) Implements ICacheProgress.ErrorHandler

  End Sub

  Public Function FilePicker(suggestedPath As String, suggestedFile As String, defaultExt As String, filter As String) As FilePickerResult Implements ICacheProgress.FilePicker

  End Function

  Public Function FolderPicker(suggestedPath As String) As FolderPickerResult Implements ICacheProgress.FolderPicker

  End Function

  Public ReadOnly Property IsMarquee As Boolean Implements ICacheProgress.IsMarquee
    Get
      ' Nothing converts to False for a Boolean, so marquee mode is never reported.
      Return Nothing
    End Get
  End Property

  Public Sub OpenOutlineSpec(objSpec As Specification) Implements ICacheProgress.OpenOutlineSpec

  End Sub

  Public Sub OpenSystem(objSpec As Specification, ByRef systemEntity As Entity) Implements ICacheProgress.OpenSystem

  End Sub

  Public Sub PrimeCache(objSpec As Specification) Implements ICacheProgress.PrimeCache

  End Sub

  Public ReadOnly Property Result As Object Implements ICacheProgress.Result
    Get
      Return Nothing
    End Get
  End Property

  Public Sub SetBlock() Implements ICacheProgress.SetBlock

  End Sub

  Public Sub SetCancelEnabled(state As Boolean) Implements ICacheProgress.SetCancelEnabled

  End Sub

  Public Sub SetMarquee() Implements ICacheProgress.SetMarquee

  End Sub

  ''' <summary>
  ''' Backed by _CacheProgressWorker, which OpenDoc replaces with a new worker on each open.
  ''' </summary>
  Public Property Worker As ComponentModel.BackgroundWorker Implements DorvaBex.ICacheProgress.Worker
    Get
      Return _CacheProgressWorker
    End Get
    Set(value As ComponentModel.BackgroundWorker)
      _CacheProgressWorker = value
    End Set
  End Property

End Class
