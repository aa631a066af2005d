Imports System.IO

''' <summary>Writes a small specification in the SpecData2 stand-in's XML format and opens it.</summary>
Friend Module SpecFile
    ''' <summary>
    ''' Group A holds two worksections. Section 10 is marked Modified and has three clauses: 120
    ''' carries two Guidance notes and 130 has Status 30 where the others have 10. Section 20 is
    ''' half complete and already holds a Revision with code A, so the two sections start in
    ''' different revision states.
    ''' </summary>
    Friend Const SPEC_XML As String =
        "<Specification Title=""Test job"">" &
        "<StyleSheet CashColumnCount=""0""><Style Name=""ClauseTitle"" Font=""Arial"" Size=""200"" Bold=""1""/></StyleSheet>" &
        "<PageLayout TopMargin=""1440"" BottomMargin=""1440"" LeftMargin=""1080"" RightMargin=""1080"" FooterCentre=""Page [!PageNo]""/>" &
        "<Group Key=""A"" Title=""Preliminaries"" IsSchedule=""0"">" &
        "<Worksection Key=""10"" Title=""Project particulars"" FractionComplete=""1"" Modified=""1"">" &
        "<Clause Number=""110"" Title=""The project"" HeadingOrder=""1"" Status=""10""><ClauseBody><Fragment><Text>Build a school.</Text></Fragment></ClauseBody></Clause>" &
        "<Clause Number=""120"" Title=""Employer"" HeadingOrder=""1"" Status=""10""><ClauseBody><Fragment><Text>The county.</Text></Fragment></ClauseBody>" &
        "<Guidance Type=""1"" User=""Fred"" CanDelete=""1"">Own note</Guidance><Guidance Type=""1"" User=""QUAVOVEX"">Library note</Guidance></Clause>" &
        "<Clause Number=""130"" Title=""Dropped clause"" HeadingOrder=""1"" Status=""30""><ClauseBody><Fragment><Text>Gone.</Text></Fragment></ClauseBody></Clause>" &
        "</Worksection>" &
        "<Worksection Key=""20"" Title=""Tender and contract documents"" FractionComplete=""0.5"">" &
        "<Clause Number=""110"" Title=""Tendering"" HeadingOrder=""1"" Status=""10""><ClauseBody><Fragment><Text>Single stage.</Text></Fragment></ClauseBody></Clause>" &
        "<Revision Code=""A"" Label=""Tender"" Title=""Tender"" DateTime=""2020-01-31""><Clause id=""110"" title=""Tendering"" previousStatus=""0"" status=""1"" userClause=""False""/></Revision>" &
        "</Worksection></Group></Specification>"

    ''' <summary>A fresh copy of the specification in its own folder.</summary>
    Friend Function Write() As String
        ' Each call makes a new folder named by a GUID in its 32-digit "N" form under the temp
        ' path, so no two tests write to or edit the same file.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "BrabeRelTests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strDir)
        Dim strFile As String = Path.Combine(strDir, "Job.spec")
        File.WriteAllText(strFile, SPEC_XML)
        Return strFile
    End Function

    ''' <summary>
    ''' ByRef lets a caller learn where the file was written. Whatever value is passed in is
    ''' overwritten by Write before use.
    ''' </summary>
    Friend Function Open(Optional ByRef strFile As String = Nothing) As SpecData2.Specification
        strFile = Write()
        Return New SpecData2.Workspace().OpenSpecification(strFile, "")
    End Function

    ''' <summary>
    ''' Builds the item the revisions form takes to pick one worksection, keyed as in SPEC_XML. For
    ''' example, Section("A", "10") names the Modified section of group A.
    ''' </summary>
    Friend Function Section(ByVal strGroup As String, ByVal strSection As String) As BrabeRel.clsItemDetails
        Dim objItem As New BrabeRel.clsItemDetails()
        objItem.GroupKey = strGroup
        objItem.SectionKey = strSection
        Return objItem
    End Function
End Module

Friend Module Options
    ''' <summary>The print options arMainReport uses when given none (contents on, entire document).</summary>
    Friend Function Defaults() As BrabeRel.clsPrintOptions
        ' Every argument is positional, so this call must follow the clsPrintOptions constructor
        ' parameter by parameter. Adding, removing or reordering a parameter there means editing
        ' this list.
        Return New BrabeRel.clsPrintOptions(True, True, False, False, False, SpecData2.smReportType.smRTUnknown, False,
            "", True, False, False, False, False, False, False, "", False, False, False, True, "", False, 0, 0, False,
            0, 0, 0, 0, 0, False, False, BrabeRel.modPublicMethods.ExportType.PDF, False, 0, False, False, Nothing)
    End Function
End Module
