' Wraps one specification file for a tree view. It opens the file through the specification
' library, builds tree XML with each worksection's clauses attached, and maps tree nodes to icons,
' help-guide pages and manufacturer web links. OpenDoc must run first. When a hidden .tan file in
' a docinfo folder beside the spec is newer than both the spec and the tanDate setting and is
' marked DeepLoad, OpenDoc opens no library objects and GetTreeFormatXML returns that file.
' Otherwise GetTreeFormatXML generates the XML from the open specification, reporting progress
' through progressBarUpdate, and rewrites the .tan file for the next opening. Guidance lookups
' read the library location from the registry and may first copy the help file to a local cache,
' which the cache fields then point to.
Imports System.Text

Friend Class clsSpecDoc
    Implements iQUAVOVEXDoc

    ''' <summary>
    ''' Full path of the specification file. The .tan path, the spec type used for product ids and
    ''' registry keys, and the link choices all derive from it.
    ''' </summary>
    Private m_strFileName As String
    ''' <summary>
    ''' Path of the hidden .tan cache of the tree XML, built once in New. CreateTANFile writes it
    ''' and OpenDoc or GetTreeFormatXML read it back.
    ''' </summary>
    Private m_strDinFileName As String
  
    ''' <summary>
    ''' Set only by OpenDoc when it accepts a current, deep-loaded .tan file. In that case the
    ''' perspective and specification below stay Nothing, and GetTreeFormatXML reads the file
    ''' instead of generating.
    ''' </summary>
    Private m_boolUsingDinFile As Boolean

    ''' <summary>
    ''' Library perspective that opens the specification. Created on demand by OpenDoc and reused on
    ''' later calls. Cleared by CloseDoc or Dispose.
    ''' </summary>
    Private m_objPerspective As SpecData2.QuavovexPerspective
    ''' <summary>
    ''' Open specification returned by the perspective. GenerateAnnotatorXMLFromSpec looks
    ''' worksections up in it by group key and worksection key.
    ''' </summary>
    Private m_objSpecification As SpecData2.Specification

    'events passed back to the owner app for time-consuming processes
    Friend Event progressBarUpdate(ByVal intValue As Integer, ByVal intMax As Integer) Implements iQUAVOVEXDoc.progressBarUpdate

    'cached guidance variables
    Private m_boolSuppressCacheCheckWork As Boolean
    ''' <summary>
    ''' Becomes True once KickOffCaching has handled a help file on a network or non-fixed drive.
    ''' From then on GetGuidancePath builds its result from m_strGuidCachePath instead of the
    ''' library location. No code in this class sets it back to False.
    ''' </summary>
    Private m_boolGuidCached As Boolean
    ''' <summary>
    ''' Local folder holding the cached help file. It is only read while m_boolGuidCached is True.
    ''' </summary>
    Private m_strGuidCachePath As String

    ''' <summary>
    ''' Kept as Base64 text. GetSpecDataPwd decodes it before each call that opens or previews the
    ''' file.
    ''' </summary>
    Private Const SPECDATA_PWD As String = ""

    ''' <summary>
    ''' Only records paths. Nothing is opened here, so OpenDoc must be called before any tree or
    ''' workspace use.
    ''' </summary>
    Friend Sub New(ByVal strFileName As String)
        m_strFileName = strFileName

        ' Dots in the file name become dashes, so the extension becomes part of the .tan name. For
        ' example, C:\Specs\job.spec gives C:\Specs\docinfo\job-spec.tan. Replace runs over the
        ' whole path, but only the file-name part is kept.
        m_strDinFileName = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(m_strFileName), "docinfo", _
                                         System.IO.Path.GetFileName(m_strFileName.Replace(".", "-")) & ".tan")
      

        m_objPerspective = Nothing
        m_objSpecification = Nothing
    End Sub

    ''' <summary>
    ''' Returns Nothing when OpenDoc took the .tan route or has not run, because the perspective is
    ''' then never created.
    ''' </summary>
    Public ReadOnly Property QuavovexPerspectiveWorkspace() As Object Implements iQUAVOVEXDoc.QuavovexPerspectiveWorkspace
        Get
            'used to share Copy/cross/delete source perspective workspace
            Return m_objPerspective
        End Get
    End Property

    ''' <summary>
    ''' Closes the specification before the perspective that opened it. Any exception is swallowed,
    ''' so callers never see a failed close. Calling it again is harmless because both fields are
    ''' checked for Nothing.
    ''' </summary>
    Friend Sub CloseDoc() Implements iQUAVOVEXDoc.CloseDoc
        'close the SpecData Perspective/Specification object
        Try
            If Not m_objSpecification Is Nothing Then
                m_objSpecification.Close()
            End If
            m_objSpecification = Nothing

            If Not m_objPerspective Is Nothing Then
                m_objPerspective.Close()
                m_objPerspective = Nothing
            End If
        Catch ex As Exception
        End Try

        ' Forces a collection so that the released library objects are reclaimed now rather than
        ' at some later collection.
        System.GC.Collect()
    End Sub

    ''' <summary>
    ''' Precondition: OpenDoc has returned True. The choice between the .tan file and fresh
    ''' generation rests on the flag OpenDoc set.
    ''' </summary>
    Friend Function GetTreeFormatXML() As System.Xml.XmlDocument Implements iQUAVOVEXDoc.GetTreeFormatXML
        Dim xmlDoc As New System.Xml.XmlDocument
        'check whether the doc has a current DIN files and pass it back

        If m_boolUsingDinFile Then
            ' Reads the .tan file from disk again on every call. Nothing is kept in memory between
            ' calls.
            xmlDoc.Load(m_strDinFileName)

            If xmlDoc.DocumentElement.GetAttribute("DeepLoad") = "True" Then
                Return xmlDoc
            Else
                xmlDoc = Nothing
                ' Generation needs the perspective and specification. OpenDoc opens those only
                ' when it did not accept the .tan file.
                Return GenerateAnnotatorXMLFromSpec()
            End If
        Else
            Return GenerateAnnotatorXMLFromSpec()
        End If

    End Function

    
    ''' <summary>
    ''' Starts from the perspective's document preview, which gives the group and worksection
    ''' skeleton. Under each WS element it appends the worksection's clause elements taken from the
    ''' specification's print XML. The result is run through the NBStNConvert stylesheet, saved as
    ''' the .tan file, and returned. Progress is reported per worksection and reset to 0,0 at the
    ''' end.
    ''' </summary>
    Private Function GenerateAnnotatorXMLFromSpec() As System.Xml.XmlDocument
        'return an AnnotatorXML doc with all of the nodes set for deep loading

        Dim xmlClause As System.Xml.XmlDocument
        Dim strGroupCode, strWorksectionCode As String
        Dim objSpecWorksection As SpecData2.Worksection

        Dim NBStXmlDoc As New System.Xml.XmlDocument
        ' The preview is parsed from the string the perspective returns. Its WS elements and their
        ' parents must carry "key" attributes for the lookups below.
        NBStXmlDoc.LoadXml(m_objPerspective.GenerateDocumentPreview(m_strFileName, GetSpecDataPwd()))


        Dim intCount As Integer = 1
        ' Selects WS elements at any depth. The total count becomes the progress maximum.
        Dim xmlWSNodes As Xml.XmlNodeList = NBStXmlDoc.SelectNodes("//WS")
        Dim intMaxCount As Integer = xmlWSNodes.Count

        'loop thru all of the elements and populate with a full load if possible
        For Each xmlNode As Xml.XmlElement In xmlWSNodes
            'fire back progress event
            RaiseEvent progressBarUpdate(intCount, intMaxCount)
            ' The counter starts at 1, so with 12 worksections the events report 1/12 up to 12/12.
            ' The final 0,0 event then clears the bar.
            intCount += 1

            ' Each worksection has its own Try. A missing key, an unknown group or worksection, or
            ' bad print XML leaves that WS element with no clauses, and the loop moves on to the
            ' next one.
            Try
                xmlClause = New System.Xml.XmlDocument
                ' The group code comes from the WS element's parent, so each WS must sit directly
                ' under its group element.
                strGroupCode = xmlNode.ParentNode.Attributes.GetNamedItem("key").InnerText
                strWorksectionCode = xmlNode.Attributes.GetNamedItem("key").InnerText

                ' Both codes must match the specification's collection keys. Otherwise Item throws
                ' and the catch below skips this worksection.
                objSpecWorksection = m_objSpecification.Groups.Item(strGroupCode).Worksections.Item(strWorksectionCode)

                ' Asks for the print XML of all clauses. Only the Clause elements under
                ' Section/Clauses are used.
                xmlClause.LoadXml(objSpecWorksection.GetPrintXML(True, True, True, SpecData2.smReportType.AllClauses))

                'switch out the nodes
                For Each xmlClausenode As Xml.XmlElement In xmlClause.SelectNodes("//Section/Clauses/Clause")

                    ' The title is adjusted before the import, so the copied element already
                    ' carries the longer Title attribute.
                    DoSpeClauseTitleFix(xmlClausenode)

                    ' With deep set to False, ImportNode copies the Clause element and its
                    ' attributes but none of its children. Only clause headers end up in the tree.
                    xmlNode.AppendChild(NBStXmlDoc.ImportNode(xmlClausenode, False))
                Next

            Catch ex As Exception
            End Try

        Next

        'set the bar back to zero
        RaiseEvent progressBarUpdate(0, 0)

        'now transform into new format NBStnx for the annotator
        Dim NBStnxXmlDoc As New System.Xml.XmlDocument
        Dim NBStnConvertXdoc As New System.Xml.XmlDocument

        ' The stylesheet comes from the embedded NBStNConvert resource. It is compiled on every
        ' generation.
        Dim xslTransformer As New Xml.Xsl.XslCompiledTransform

        NBStnConvertXdoc.LoadXml(My.Resources.NBStNConvert)
        xslTransformer.Load(NBStnConvertXdoc)
        Dim sb As New StringBuilder
        ' The writer targets a StringBuilder. Close flushes it, and that must happen before
        ' sb.ToString is read.
        Dim wr As Xml.XmlWriter = Xml.XmlWriter.Create(sb)
        xslTransformer.Transform(NBStXmlDoc, wr)
        wr.Close()

        ' Reparses the transformed text so the caller and CreateTANFile get a real XmlDocument.
        NBStnxXmlDoc.LoadXml(sb.ToString)


        'save (irespective of if only the spec structure is needed) the doc for future needs
        CreateTANFile(NBStnxXmlDoc)

        ' The same document that was just written to the .tan file.
        Return NBStnxXmlDoc
    End Function

    ''' <summary>
    ''' Appends the text of a clause's first property to its Title. For example, Title "Concrete"
    ''' with a property Value/Fragment/Text of "C30" becomes "Concrete C30". The property is looked
    ''' for only as the second child of ClauseBody, and only when ClauseBody has more than two
    ''' children. Any failure, such as that child not being an element, leaves the title unchanged.
    ''' </summary>
    Private Sub DoSpeClauseTitleFix(ByVal xmlElement As System.Xml.XmlElement)

        'take any spec clauses first property and add the value to the title
        Dim strClauseTitle As String = xmlElement.GetAttribute("Title")
        Dim strTitleAdd As String = ""
        Try
            Dim xmlPropertyElement As System.Xml.XmlElement = Nothing
            Dim xmlClauseBody As System.Xml.XmlElement = xmlElement.SelectSingleNode("ClauseBody")

            If Not xmlClauseBody Is Nothing Then
                If xmlClauseBody.ChildNodes.Count > 2 Then
                    ' Takes the second child node (index 1), which must be an element named
                    ' Property for its text to be used.
                    xmlPropertyElement = CType(xmlClauseBody.ChildNodes(1), System.Xml.XmlElement)
                    If xmlPropertyElement.Name = "Property" Then
                        'get this fragment
                        Dim xmlFragmentElement As System.Xml.XmlElement = xmlPropertyElement.SelectSingleNode("Value/Fragment/Text")
                        If Not xmlFragmentElement Is Nothing Then
                            strTitleAdd = xmlFragmentElement.InnerText

                            'chuck out any text fragments that have _____ content
                            If strTitleAdd.Contains("___") Then
                                ' Fill-in placeholders made of underscores are not worth adding to
                                ' a title, so text containing "___" is dropped.
                                strTitleAdd = ""
                            End If
                        End If

                    End If

                End If
            End If

            ' An empty add-on leaves the Title attribute untouched.
            If strTitleAdd <> "" Then
                strClauseTitle &= " " & strTitleAdd
                xmlElement.SetAttribute("Title", strClauseTitle)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes the tree XML to the .tan path and marks it Hidden. It also creates the docinfo folder
    ''' as a hidden folder the first time.
    ''' </summary>
    Private Sub CreateTANFile(ByVal xmlDoc As System.Xml.XmlDocument)

        If System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(m_strDinFileName)) = False Then
            ' CreateDirectory returns the folder's DirectoryInfo, so the Hidden attribute is set
            ' on the new docinfo folder in the same statement.
            System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(m_strDinFileName)).Attributes = IO.FileAttributes.Hidden
        End If
        ' The old file is deleted first because it is Hidden, and creating a file over an existing
        ' hidden file is refused. Save would then throw.
        If System.IO.File.Exists(m_strDinFileName) Then System.IO.File.Delete(m_strDinFileName)

        ' The save's write time is what OpenDoc later compares against the spec file and the
        ' tanDate setting.
        xmlDoc.Save(m_strDinFileName)

        Dim fiSpecFile As New System.IO.FileInfo(m_strFileName)
        Dim fiDINFile As New System.IO.FileInfo(m_strDinFileName)
        ' Assigning Hidden replaces the file's other attributes with Hidden alone.
        fiDINFile.Attributes = IO.FileAttributes.Hidden
    End Sub


    ''' <summary>
    ''' Returns False after telling the user when the file is missing or opening throws. Returns
    ''' True either after accepting the .tan file or after opening the specification through the
    ''' perspective.
    ''' </summary>
    Friend Function OpenDoc() As Boolean Implements iQUAVOVEXDoc.OpenDoc
        'load the SpecData object for this file

        Try
            ' A missing file is reported with a plain message box and no exception.
            If My.Computer.FileSystem.FileExists(m_strFileName) = False Then
                MsgBox(m_strFileName & " could not be found")
                Return False
            End If

            If My.Computer.FileSystem.FileExists(m_strDinFileName) Then
                'only delete the din file is it is # than the tandate OR the spec file is NEWER than the din file date
                Dim fiSpecFile As New System.IO.FileInfo(m_strFileName)
                Dim fiDINFile As New System.IO.FileInfo(m_strDinFileName)
                ' The .tan file is accepted only when it was written after the tanDate setting and
                ' the spec has not been modified since. For example, a spec saved after the .tan
                ' file fails the second test, so the specification is reopened.
                If My.Settings.tanDate.CompareTo(fiDINFile.LastWriteTime) < 0 AndAlso fiSpecFile.LastWriteTime <= fiDINFile.LastWriteTime Then
                    'exists and is current, use it
                    Dim xmlDoc As New System.Xml.XmlDocument
                    xmlDoc.Load(m_strDinFileName)
                    ' A .tan file that is current but not marked DeepLoad still falls through to a
                    ' full open.
                    If xmlDoc.DocumentElement.GetAttribute("DeepLoad") = "True" Then
                        m_boolUsingDinFile = True
                        Return True
                    End If
                End If

            End If

            'kill prev openings
            If m_objPerspective Is Nothing Then
                ' An existing perspective is reused, so only the first open creates one.
                m_objPerspective = New SpecData2.QuavovexPerspective
            End If

            ' Maps the spec type to the library's product id. Any type other than the three listed
            ' is opened as a building spec.
            Select Case GetSpecType(m_strFileName)
                Case SpecFileTypes.Building
                    m_objPerspective.ProductId = SpecData2.smProductID.idBuilding
                Case SpecFileTypes.ES
                    m_objPerspective.ProductId = SpecData2.smProductID.idEngineeringServices
                Case SpecFileTypes.Landscape
                    m_objPerspective.ProductId = SpecData2.smProductID.idLandscape
                Case Else
                    m_objPerspective.ProductId = SpecData2.smProductID.idBuilding
            End Select
            ' The security file must sit in the system path returned by QuadeLix before
            ' OpenSpecification runs.
            m_objPerspective.SecurityFile = QuadeLix.modMakeResource.QUAVOVEXSystemPath() & "\security.psps"

            m_objSpecification = m_objPerspective.OpenSpecification(m_strFileName, GetSpecDataPwd())

            Return True
        Catch ex As Exception
            ' Any failure in the steps above is shown to the user with g_strCaption and turned
            ' into False. The perspective may still exist afterwards.
            MessageBox.Show(ex.Message, g_strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Chooses the tree icon from the node's NodeType attribute. Groups and worksections get a pie
    ''' image from 0 to 7 eighths, or a full pie, based on fractcomplete. Clauses get an icon from
    ''' their Status code. Anything unrecognised gets Blank.
    ''' </summary>
    Friend Function GetNodeImage(ByVal objNode As System.Xml.XmlElement) As ImageIndexes Implements iQUAVOVEXDoc.GetNodeImage
        Dim strNodeType As String = objNode.GetAttribute("NodeType")
        Select Case strNodeType
            Case "SpecGroup"
                If objNode.GetAttribute("isScheduleGroup") = "1" Then
                    Return ImageIndexes.EsQuavovexSchedOpenFolder
                Else    'node didn't return a pie diagram value therefore set mid open folder
                    Dim dblFractComplete As Double
                    Dim intPieIndex As Integer
                    Try
                        dblFractComplete = Convert.ToDouble(objNode.GetAttribute("fractcomplete"))
                        'turn into int
                        If objNode.GetAttribute("signedoff") = "1" Then
                            Return ImageIndexes.Exclude 'needs signed-off pie chart
                        Else
                            'gives us a range from 0 to 8, a not quite complete value stays below the full pie
                            intPieIndex = CInt(dblFractComplete * 8)
                            ' A rounded value of 8 below 1.0, such as 0.95, shows seven eighths.
                            ' Only a complete section shows the full pie.
                            If intPieIndex = 8 And dblFractComplete < 1 Then Return ImageIndexes.MidPie7

                            ' Relies on the MidPie images following MidPie0 in order in
                            ' ImageIndexes, so MidPie0 + 4 is the half pie.
                            Return CType(Convert.ToInt32(ImageIndexes.MidPie0) + intPieIndex, ImageIndexes)
                        End If
                    Catch ex As Exception
                        ' Unreadable progress is shown as no progress.
                        Return ImageIndexes.MidPie0
                    End Try
                End If
            Case "SpecWorksection"
                If objNode.GetAttribute("isExcelTable") = "1" Then
                    Return ImageIndexes.EsQuavovexSchedFolder
                Else
                    Dim dblFractComplete As Double
                    Dim intPieIndex As Integer
                    Try
                        ' Same scale as for groups, but with the small pie images starting at
                        ' SmPie0.
                        dblFractComplete = Convert.ToDouble(objNode.GetAttribute("fractcomplete"))
                        'turn into int
                        If objNode.GetAttribute("signedoff") = "1" Then
                            Return ImageIndexes.SignedOffSmall
                        Else
                            'gives us a range from 0 to 8, a not quite complete value stays below the full pie
                            intPieIndex = CInt(dblFractComplete * 8)
                            If intPieIndex = 8 And dblFractComplete < 1 Then Return ImageIndexes.SmPie7

                            Return CType(Convert.ToInt32(ImageIndexes.SmPie0) + intPieIndex, ImageIndexes)
                        End If
                    Catch ex As Exception
                        Return ImageIndexes.SmPie0
                    End Try
                End If
            Case "SpecClause"
                Dim strStatus As String = objNode.GetAttribute("Status")
                ' Status 10, 20 and 30 map to include, pending and exclude. Any other status
                ' leaves this Select without a return and ends at the Blank fallback.
                Select Case strStatus
                    Case "10"
                        Return ImageIndexes.Include
                    Case "20"
                        Return ImageIndexes.Pending
                    Case "30"
                        Return ImageIndexes.Exclude
                End Select
            Case Else
                Return ImageIndexes.Blank
        End Select

        Return ImageIndexes.Blank   'default fallback

    End Function

#Region " IDisposable Support "
    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' disposedValue makes the second and later calls do nothing. The objects are closed only
        ' when disposing is True, in the same order and with the same swallowing of errors as
        ' CloseDoc.
        If Not Me.disposedValue Then
            If disposing Then
                'close the SpecData Perspective/Specification object
                Try
                    If Not m_objSpecification Is Nothing Then
                        m_objSpecification.Close()
                    End If
                    m_objSpecification = Nothing

                    If Not m_objPerspective Is Nothing Then
                        m_objPerspective.Close()
                        m_objPerspective = Nothing
                    End If
                Catch ex As Exception

                End Try

                System.GC.Collect()
            End If

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' The managed close has already run, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Decodes SPECDATA_PWD from Base64 and reads the bytes as ASCII. The password is rebuilt on
    ''' each call rather than kept in a field.
    ''' </summary>
    Friend Function GetSpecDataPwd() As String
        Dim barr() As Byte = Convert.FromBase64String(SPECDATA_PWD)
        Dim ascii As Encoding = Encoding.ASCII
        GetSpecDataPwd = ascii.GetString(barr)
    End Function

    Friend Function GetGuidancePath(ByVal objNode As TreeNode) As String Implements iQUAVOVEXDoc.GetGuidancePath
        Try

            Dim objNodeTag As clsNodeTag = Nothing
            If Not objNode Is Nothing Then objNodeTag = CType(objNode.Tag, clsNodeTag)

            Dim strCode As String = ""
            Try
                ' A Nothing node or tag makes this line throw. The code then stays empty, which is
                ' fine because a Nothing node only needs the front page.
                strCode = objNodeTag.XmlAttributes("Code")

                ' Keeps only the digits, so a code such as "A12b" becomes "12". A code with no
                ' digits is returned as it was.
                strCode = ReturnNumbericCode(strCode)

            Catch ex As Exception
                strCode = ""
            End Try

            Dim strResultPath As String = ""
            Dim strLocatePath As String = ""

            Dim strRegKey As String = "" 'registry key
            'registry key
            Select Case GetSpecType(m_strFileName)
                Case SpecFileTypes.Building
                    strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Options"
                    Dim RK As Microsoft.Win32.RegistryKey = Nothing
                    Try

                        ' Opened read-only under LocalMachine. When the key is absent, the
                        ' Wow6432Node path is tried, which is where 32-bit entries appear on
                        ' 64-bit Windows.
                        RK = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If RK Is Nothing Then
                            'try the Wow six-four path
                            strRegKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Building\Options"

                            RK = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)

                            If RK Is Nothing Then
                                'no reg key or registry sorted now
                                Return "InvalidRegistry"
                            End If
                        End If

                        'get cached path or create it
                        KickOffCaching(RK.GetValue("QUAVOVEXLibLocation"), "QUAVOVEXGuidance_Bd_Full.chm")

                        'Check guidance path is valid and the file is present
                        If System.IO.File.Exists(RK.GetValue("QUAVOVEXLibLocation") & "QUAVOVEXGuidance_Bd_Full.chm") Then

                            ' Example: a location of C:\Lib Files\ gives
                            ' mk:@MSITStore:C:\Lib%20Files\<chm>::/ once spaces are replaced.
                            strResultPath = "mk:@MSITStore:" & RK.GetValue("QUAVOVEXLibLocation") & "QUAVOVEXGuidance_Bd_Full.chm::/"
                            strResultPath = strResultPath.Replace(" ", "%20") 'this seems to be the valid way to encode spaces in chm path
                        Else
                            'it's not there....
                            Return "NoGuidFile"
                        End If

                        'completed successfully, set by
                        If m_boolGuidCached Then
                            ' When the chm was cached locally, the URL is rebuilt on the cache
                            ' folder and replaces the library-location URL built above.
                            strResultPath = "mk:@MSITStore:" & My.Computer.FileSystem.CombinePath(m_strGuidCachePath, "QUAVOVEXGuidance_Bd_Full.chm") & "::/"
                            strResultPath = strResultPath.Replace(" ", "%20") 'this seems to be the valid way to encode spaces in chm path
                        End If

                    Catch ex As Exception

                    Finally
                        ' The key is closed on every exit from the Try, including the early marker
                        ' returns.
                        If RK IsNot Nothing Then RK.Close()
                    End Try

                    ' Any failure inside the Try above is swallowed. In that case strResultPath
                    ' keeps whatever it held, possibly empty, and the page below is still
                    ' appended.
                    If objNode Is Nothing Then
                        strLocatePath = "QUAVOVEXGuidance_Bd_Full.htm"
                    Else
                        Dim objNodeTagwd As clsNodeTag = CType(objNode.Tag, clsNodeTag)
                        ' For groups, the page uses the group's own numeric code. For
                        ' worksections, it uses groupCode plus the worksection code. For clauses,
                        ' it uses groupCode, wsCode and a five-digit clause number.
                        ' libraryDisplayID 1, 2 or 3 picks the SV, IV or MW folder, and any other
                        ' value keeps the SV default.
                        Select Case objNodeTagwd.NodeType
                            Case clsNodeTag.NodeTypes.SpecGroup
                                strLocatePath = "SV/%1/sv_contents_%1.htm"
                                Select Case objNodeTagwd.XmlAttributes("libraryDisplayID")
                                    Case "1"
                                        strLocatePath = "SV/%1/sv_contents_%1.htm"
                                    Case "2"
                                        strLocatePath = "IV/%1/iv_contents_%1.htm"
                                    Case "3"
                                        strLocatePath = "MW/%1/mv_contents_%1.htm"
                                End Select
                                ' Example: group code 12 gives SV/12/sv_contents_12.htm.
                                strLocatePath = strLocatePath.Replace("%1", strCode)
                            Case clsNodeTag.NodeTypes.SpecWorksection
                                strLocatePath = "SV/%1/%2/%1%2s_Contents.htm"
                                Select Case objNodeTagwd.XmlAttributes("libraryDisplayID")
                                    Case "1"
                                        strLocatePath = "SV/%1/%2/%1%2s_Contents.htm"
                                    Case "2"
                                        strLocatePath = "IV/%1/%2/%1%2i_Contents.htm"
                                    Case "3"
                                        strLocatePath = "MW/%1/%2/%1%2M_Contents.htm"
                                End Select
                                strLocatePath = strLocatePath.Replace("%1", objNodeTagwd.XmlAttributes("groupCode"))
                                strLocatePath = strLocatePath.Replace("%2", strCode)
                            Case clsNodeTag.NodeTypes.SpecClause

                                Dim intClauseNumber As Integer = 0
                                ' strCode has already passed through ReturnNumbericCode, so it
                                ' ends in "!" only when the raw code had no digits. Such clauses
                                ' link to their worksection's contents page.
                                If strCode.EndsWith("!") Then
                                    strLocatePath = "SV/%1/%2/%1%2s_Contents.htm"

                                    'change code to contents file
                                    Select Case objNodeTagwd.XmlAttributes("libraryDisplayID")
                                        Case "1"
                                            strLocatePath = "SV/%1/%2/%1%2s_Contents.htm"
                                        Case "2"
                                            strLocatePath = "IV/%1/%2/%1%2i_Contents.htm"
                                        Case "3"
                                            strLocatePath = "MW/%1/%2/%1%2M_Contents.htm"
                                    End Select

                                Else
                                    strLocatePath = "SV/%1/%2/Cl/%1%2s_Cl_%3.htm"
                                    Select Case objNodeTagwd.XmlAttributes("libraryDisplayID")
                                        Case "1"
                                            strLocatePath = "SV/%1/%2/Cl/%1%2s_Cl_%3.htm"
                                        Case "2"
                                            strLocatePath = "IV/%1/%2/Cl/%1%2I_Cl_%3.htm"
                                        Case "3"
                                            strLocatePath = "MW/%1/%2/Cl/%1%2M_Cl_%3.htm"
                                    End Select
                                    ' A code that is not a whole number sends the user to the
                                    ' front page. Exit Select leaves the node-type Select, which
                                    ' skips the placeholder replacements below.
                                    If Integer.TryParse(strCode, intClauseNumber) = False Then
                                        strLocatePath = "QUAVOVEXGuidance_Bd_Full.htm"
                                        Exit Select
                                    End If
                                End If
                                strLocatePath = strLocatePath.Replace("%1", objNodeTagwd.XmlAttributes("groupCode"))
                                strLocatePath = strLocatePath.Replace("%2", objNodeTagwd.XmlAttributes("wsCode"))
                                ' D5 pads to five digits. Example: group F, worksection 10 and
                                ' clause 40 with display id 1 give SV/F/10/Cl/F10s_Cl_00040.htm.
                                strLocatePath = strLocatePath.Replace("%3", intClauseNumber.ToString("D5"))
                        End Select

                    End If

                    'return the result
                    Return strResultPath & strLocatePath

                ' Same flow as the building branch with the engineering-services help file. Here
                ' libraryDisplayID 5, 6 or 7 picks the ESS, ESD or ESC folder, and ESC is the
                ' default.
                Case SpecFileTypes.ES
                    strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\Engineering Services\Options"

                    Dim RK As Microsoft.Win32.RegistryKey = Nothing
                    Try
                        RK = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If RK Is Nothing Then
                            'try the Wow six-four path
                            strRegKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Engineering Services\Options"
                            RK = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                            If RK Is Nothing Then
                                'no reg key or registry sorted now
                                Return "InvalidRegistry"
                            End If
                        End If

                        'get cached path or create it
                        KickOffCaching(RK.GetValue("QUAVOVEXLibLocation"), "QUAVOVEXGuidance_ES_Full.chm")

                        'Check guidance path is valid and the file is present
                        If System.IO.File.Exists(RK.GetValue("QUAVOVEXLibLocation") & "QUAVOVEXGuidance_ES_Full.chm") Then
                            strResultPath = "mk:@MSITStore:" & RK.GetValue("QUAVOVEXLibLocation") & "QUAVOVEXGuidance_ES_Full.chm::/"
                            strResultPath = strResultPath.Replace(" ", "%20") 'this seems to be the valid way to encode spaces in chm path
                        Else
                            Return "NoGuidFile"
                        End If

                        'completed successfully, set by
                        If m_boolGuidCached Then
                            strResultPath = "mk:@MSITStore:" & My.Computer.FileSystem.CombinePath(m_strGuidCachePath, "QUAVOVEXGuidance_ES_Full.chm") & "::/"
                            strResultPath = strResultPath.Replace(" ", "%20") 'this seems to be the valid way to encode spaces in chm path
                        End If


                    Catch ex As Exception

                    Finally
                        If RK IsNot Nothing Then RK.Close()
                    End Try

                    If objNode Is Nothing Then
                        strLocatePath = "QUAVOVEXGuidance_ES_Full.htm"
                    Else
                        Dim objNodeTagES As clsNodeTag = CType(objNode.Tag, clsNodeTag)
                        Select Case objNodeTagES.NodeType
                            Case clsNodeTag.NodeTypes.SpecGroup

                                ' Schedule groups and Excel-table worksections have no page of
                                ' their own and open the front page.
                                If objNodeTagES.XmlAttributes("isScheduleGroup") = "1" Then
                                    'return schedule placeholder
                                    strLocatePath = "QUAVOVEXGuidance_ES_Full.htm"
                                Else
                                    strLocatePath = "ESC/%1/ESC_contents_%1.htm"
                                    Select Case objNodeTagES.XmlAttributes("libraryDisplayID")
                                        Case "5"
                                            strLocatePath = "ESS/%1/ESS_contents_%1.htm"
                                        Case "6"
                                            strLocatePath = "ESD/%1/ESD_contents_%1.htm"
                                        Case "7"
                                            strLocatePath = "ESC/%1/ESC_contents_%1.htm"
                                    End Select
                                    strLocatePath = strLocatePath.Replace("%1", strCode)
                                End If
                            Case clsNodeTag.NodeTypes.SpecWorksection
                                If objNodeTagES.XmlAttributes("isExcelTable") = "1" Then
                                    'return schedule placeholder
                                    strLocatePath = "QUAVOVEXGuidance_ES_Full.htm"
                                Else
                                    strLocatePath = "ESC/%1/%2/%1%2c_Contents.htm"
                                    Select Case objNodeTagES.XmlAttributes("libraryDisplayID")
                                        Case "5"
                                            strLocatePath = "ESS/%1/%2/%1%2s_Contents.htm"
                                        Case "6"
                                            strLocatePath = "ESD/%1/%2/%1%2d_Contents.htm"
                                        Case "7"
                                            strLocatePath = "ESC/%1/%2/%1%2c_Contents.htm"
                                    End Select
                                    strLocatePath = strLocatePath.Replace("%1", objNodeTagES.XmlAttributes("groupCode"))
                                    strLocatePath = strLocatePath.Replace("%2", strCode)
                                End If
                            Case clsNodeTag.NodeTypes.SpecClause

                                Dim intClauseNumber As Integer = 0
                                If strCode.EndsWith("!") Then
                                    strLocatePath = "ESC/%1/%2/%1%2c_Contents.htm"
                                    'change code to contents file
                                    Select Case objNodeTagES.XmlAttributes("libraryDisplayID")
                                        Case "5"
                                            strLocatePath = "ESS/%1/%2/%1%2s_Contents.htm"
                                        Case "6"
                                            strLocatePath = "ESD/%1/%2/%1%2d_Contents.htm"
                                        Case "7"
                                            strLocatePath = "ESC/%1/%2/%1%2c_Contents.htm"
                                    End Select
                                Else
                                    strLocatePath = "ESC/%1/%2/Cl/%1%2C_Cl_%3.htm"
                                    Select Case objNodeTagES.XmlAttributes("libraryDisplayID")
                                        Case "5"
                                            strLocatePath = "ESS/%1/%2/Cl/%1%2S_Cl_%3.htm"
                                        Case "6"
                                            strLocatePath = "ESD/%1/%2/Cl/%1%2D_Cl_%3.htm"
                                        Case "7"
                                            strLocatePath = "ESC/%1/%2/Cl/%1%2C_Cl_%3.htm"
                                    End Select

                                    ' A code that is not a whole number falls back to the front
                                    ' page and skips the placeholder replacements, as in the
                                    ' building branch.
                                    If Integer.TryParse(strCode, intClauseNumber) = False Then
                                        strLocatePath = "QUAVOVEXGuidance_ES_Full.htm"
                                        Exit Select
                                    End If
                                End If
                                strLocatePath = strLocatePath.Replace("%1", objNodeTagES.XmlAttributes("groupCode"))
                                strLocatePath = strLocatePath.Replace("%2", objNodeTagES.XmlAttributes("wsCode"))
                                strLocatePath = strLocatePath.Replace("%3", intClauseNumber.ToString("D5"))
                        End Select
                    End If

                    'return the result
                    Return strResultPath & strLocatePath

                ' The landscape branch ignores libraryDisplayID. Groups use the LS folder, and
                ' worksections and clauses use IV.
                Case SpecFileTypes.Landscape
                    strRegKey = "Software\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Options"

                    Dim RK As Microsoft.Win32.RegistryKey = Nothing
                    Try
                        RK = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                        If RK Is Nothing Then
                            'try the Wow six-four path
                            strRegKey = "SOFTWARE\Wow6432Node\QUAVABEX Ltd.\QUAVOVEX Specifier\QUAVOVEX Landscape\Options"
                            RK = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(strRegKey, False)
                            If RK Is Nothing Then
                                'no reg key or registry sorted now
                                Return "InvalidRegistry"
                            End If
                        End If

                        'get cached path or create it
                        KickOffCaching(RK.GetValue("QUAVOVEXLibLocation"), "QUAVOVEXGuidance_Ls.chm")

                        'Check guidance path is valid and the file is present
                        If System.IO.File.Exists(RK.GetValue("QUAVOVEXLibLocation") & "QUAVOVEXGuidance_Ls.chm") Then
                            strResultPath = "mk:@MSITStore:" & RK.GetValue("QUAVOVEXLibLocation") & "QUAVOVEXGuidance_Ls.chm::/"
                            strResultPath = strResultPath.Replace(" ", "%20") 'this seems to be the valid way to encode spaces in chm path

                        Else

                            Return "NoGuidFile"
                        End If

                        'completed successfully, set by
                        If m_boolGuidCached Then
                            strResultPath = "mk:@MSITStore:" & My.Computer.FileSystem.CombinePath(m_strGuidCachePath, "QUAVOVEXGuidance_Ls.chm") & "::/"
                            strResultPath = strResultPath.Replace(" ", "%20") 'this seems to be the valid way to encode spaces in chm path
                        End If

                    Catch ex As Exception

                    Finally
                        If RK IsNot Nothing Then RK.Close()
                    End Try

                    If objNode Is Nothing Then
                        strLocatePath = "QUAVOVEXGuidance_LS.htm"
                    Else
                        Dim objNodeTagLS As clsNodeTag = CType(objNode.Tag, clsNodeTag)
                        Select Case objNodeTagLS.NodeType
                            Case clsNodeTag.NodeTypes.SpecGroup
                                strLocatePath = "LS/%1/LS_contents_%1.htm"
                                strLocatePath = strLocatePath.Replace("%1", strCode)
                            Case clsNodeTag.NodeTypes.SpecWorksection
                                strLocatePath = "IV/%1/%2/%1%2I_Contents.htm"
                                strLocatePath = strLocatePath.Replace("%1", objNodeTagLS.XmlAttributes("groupCode"))
                                strLocatePath = strLocatePath.Replace("%2", strCode)
                            Case clsNodeTag.NodeTypes.SpecClause

                                Dim intClauseNumber As Integer = 0
                                ' As in the other branches, a code with no digits links to the
                                ' worksection contents. Other codes must parse as whole numbers.
                                If strCode.EndsWith("!") Then
                                    strLocatePath = "IV/%1/%2/%1%2I_Contents.htm"
                                Else
                                    strLocatePath = "IV/%1/%2/Cl/%1%2I_Cl_%3.htm"
                                    If Integer.TryParse(strCode, intClauseNumber) = False Then
                                        strLocatePath = "QUAVOVEXGuidance_LS.htm"
                                        Exit Select
                                    End If
                                End If
                                strLocatePath = strLocatePath.Replace("%1", objNodeTagLS.XmlAttributes("groupCode"))
                                strLocatePath = strLocatePath.Replace("%2", objNodeTagLS.XmlAttributes("wsCode"))
                                strLocatePath = strLocatePath.Replace("%3", intClauseNumber.ToString("D5"))
                        End Select

                    End If

                    'return the result
                    Return strResultPath & strLocatePath

                Case Else
                    ' Spec types other than the three handled get no guidance URL.
                    Return ""

            End Select

        Catch ex As Exception
            'fall back to return nothing
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Clears the suppress flag so the next guidance lookup runs the cache check again.
    ''' </summary>
    Friend Sub ForceCacheReset()
        m_boolSuppressCacheCheckWork = False
    End Sub
    ''' <summary>
    ''' For a help file on a network or non-fixed drive, it copies the file into the all-users
    ''' application data folder when the copy there is missing or older. It then records that folder
    ''' as the cache. Local libraries and missing source files leave the cache fields unchanged.
    ''' Errors are swallowed, so GetGuidancePath always continues.
    ''' </summary>
    Private Sub KickOffCaching(ByVal strLibPath As String, ByVal strFileName As String)

        Try

            If m_boolSuppressCacheCheckWork = False Then

                Dim strCacheDir As String = My.Computer.FileSystem.SpecialDirectories.AllUsersApplicationData
                'doesn't exist is it a local file?

                If IsNetworkLibs(strLibPath) = False Then Exit Sub 'local libs

                ' strLibPath comes straight from the registry value. CombinePath joins it to the
                ' file name with or without a trailing separator.
                Dim fiSource As New IO.FileInfo(My.Computer.FileSystem.CombinePath(strLibPath, strFileName))
                Dim fiDestination As New IO.FileInfo(My.Computer.FileSystem.CombinePath(strCacheDir, strFileName))
                If fiSource.Exists = False Then
                    'no guidance on this machine, so don't bother with cache file check etc
                    Exit Sub
                End If

                'check guidance cache and if required, populate
                'is the cache exists
                Dim boolRefreshCache As Boolean = False

                ' Example: a cached copy last written before the library's copy is refreshed. An
                ' equal or later write time keeps the existing cache.
                If fiDestination.Exists Then
                    'check dates
                    If fiDestination.LastWriteTime < fiSource.LastWriteTime Then
                        boolRefreshCache = True
                    End If
                Else
                    boolRefreshCache = True
                End If

                ' The copy shows the standard progress and overwrite dialogs. Because of
                ' UICancelOption.DoNothing, a user cancel does not throw.
                If boolRefreshCache = True Then
                    Dim strMSGBoxString As String = "QUAVOVEX Guidance must be cached to a local drive." & ControlChars.CrLf & _
                    "Would you like to perform this caching now?"
                    'perform the copy

                    My.Computer.FileSystem.CopyFile(fiSource.FullName, fiDestination.FullName, Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing)
                End If
                ' Reached after a refresh or when the cache was already current. GetGuidancePath
                ' then points at the cache folder.
                m_boolGuidCached = True
                m_strGuidCachePath = strCacheDir
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Treats UNC paths and any drive letter whose type is not Fixed as network locations. A
    ''' Nothing path or an unreadable drive also counts as network, because the catch returns True.
    ''' </summary>
    Private Function IsNetworkLibs(ByVal strSourcePath As String) As Boolean
        'support function used only for cache checking 

        Try
            If strSourcePath.StartsWith("\\") Then Return True

            'else examine the drive letter (hope that SpecData only uses DriveLetters if files are not UNC
            Dim strDriveLetter As String = strSourcePath.Substring(0, 1)

            ' DriveInfo accepts a single letter, so "C" from "C:\Lib\" names the C drive.
            Dim dInfo As New System.IO.DriveInfo(strDriveLetter)
            If dInfo.DriveType <> IO.DriveType.Fixed Then Return True
            Return False 'defaults to false cause this is a pretty robust test
        Catch ex As Exception
            'just return the default condition that network libs are used
            Return True
        End Try
    End Function

    ''' <summary>
    ''' With no node, returns the manufacturer site's landing page for the spec's library. For a
    ''' clause node, returns the collection page for that clause's group, worksection and clause
    ''' number. Every other node, and any exception, gives an empty string.
    ''' </summary>
    Friend Function GetManufPath(ByVal objNode As TreeNode) As String Implements iQUAVOVEXDoc.GetManufPath
        Try
            Dim objNodeTag As clsNodeTag = Nothing
            If Not objNode Is Nothing Then

                objNodeTag = CType(objNode.Tag, clsNodeTag)

            Else

                Select Case GetSpecType(m_strFileName)
                    Case SpecFileTypes.Landscape
                        Return g_strQUAVOVEXPlusURL & "/DefaultLive.aspx?&ll=QUAVOVEXLandscape"
                    Case SpecFileTypes.ES
                        Return g_strQUAVOVEXPlusURL & "/DefaultLive.aspx?&ll=NBSESFull"
                    Case Else
                        Return g_strQUAVOVEXPlusURL & "/DefaultLive.aspx?&ll=QUAVOVEXBuildingFull"
                End Select

            End If


            ' Only clause nodes get a specific link. Group and worksection nodes drop out of the
            ' If and reach the empty-string return.
            If Not objNodeTag Is Nothing And objNodeTag.NodeType = clsNodeTag.NodeTypes.SpecClause Then
                'get the exact MPath
                Dim strGroupCode As String = objNodeTag.XmlAttributes("groupCode")
                Dim strWSCode As String = objNodeTag.XmlAttributes("wsCode")
                Dim strLibCode As String
                Dim strClauseCode As String = objNodeTag.XmlAttributes("Code")

                ' Digits only. For example, "040" stays "040" and then parses to 40, so any
                ' leading zeros are dropped in the URL.
                strClauseCode = ReturnNumbericCode(strClauseCode)

                Dim clauseNum As Integer
                ' A clause code with no usable number gives no link at all.
                If Integer.TryParse(strClauseCode, clauseNum) = False Then
                    strLibCode = ""
                    Return ""
                Else
                    strLibCode = clauseNum.ToString
                End If


                Dim strPDB2Lib As String
                Select Case GetSpecType(m_strFileName)
                    Case SpecFileTypes.Landscape
                        strPDB2Lib = "QUAVOVEXLandscape"
                    Case SpecFileTypes.ES
                        strPDB2Lib = "NBSESFull"

                    Case Else
                        strPDB2Lib = "QUAVOVEXBuildingFull"
                End Select

                ' Example: group F, worksection 10 and clause 40 in a building spec give
                ' /QUAVOVEXPlusManufacturerCollection.aspx?g=F&ws=10&c=40&ll=QUAVOVEXBuildingFull
                ' on the g_strQUAVOVEXPlusURL base.
                Return g_strQUAVOVEXPlusURL & "/QUAVOVEXPlusManufacturerCollection.aspx?g=" & strGroupCode & "&ws=" & strWSCode & "&c=" & strLibCode & "&ll=" & strPDB2Lib
            End If


        Catch ex As Exception
            'just eat up the exception
        End Try

        'if we get here then just return no manufacturers path
        Return ""

    End Function

    ''' <summary>
    ''' Trims the input and keeps each character that IsNumeric accepts, in order. For example, "
    ''' A12b3 " gives "123". When no digit is found, or anything throws, the original untrimmed
    ''' value is returned, so "abc" stays "abc".
    ''' </summary>
    Private Function ReturnNumbericCode(ByVal value As String) As String
        'iterate along the string pulling out all the numerical content

        Dim strOutput As String = ""
        ' Kept before Trim so the fallback returns the caller's exact text.
        Dim strDefault As String = value
        Dim lPointer As Long
        Dim strChar As String = ""
        Try
            value = Trim(value)
            For lPointer = 1 To Len(value)
                strChar = Mid(value, CInt(lPointer), 1)
                If IsNumeric(Mid(value, CInt(lPointer), 1)) Then
                    strOutput &= strChar
                End If
            Next

            If strOutput <> "" Then
                Return strOutput
            Else
                Return strDefault
            End If
        Catch ex As Exception
            Return strDefault
        End Try
    End Function

    ''' <summary>
    ''' The path given to New, unchanged.
    ''' </summary>
    Public ReadOnly Property FileName() As String Implements iQUAVOVEXDoc.FileName
        Get
            Return m_strFileName
        End Get
    End Property

End Class
