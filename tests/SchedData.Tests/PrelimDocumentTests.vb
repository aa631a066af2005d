Imports System.IO
Imports System.Xml
Imports SchedData
Imports Xunit

''' <summary>
''' Tests of clsPrelimDocument and clsPrelimSection. The tests that use a file build a temporary
''' prelims file with MakePrelims and delete it only after the document's Using block has released
''' it.
''' </summary>
Public Class PrelimDocumentTests

    <Fact>
    Public Sub OpenPrelims_MergesTheDefaultIntoTheSummary()
        Dim strFile As String = MakePrelims(True)
        Using doc As New clsPrelimDocument(strFile)
            ' Sections come from the summary stream, so A20 is listed next to A10 even though the
            ' default stream holds clauses only for A10.
            Assert.Equal(New String() {"A10", "A20"}, doc.AllSections().Select(Function(s) s.SectionKey).ToArray())
            ' Single expects exactly one printable section, because A10 has chk='1' in
            ' PRELIM_SUMMARY and A20 has chk='0'.
            Dim sect As clsPrelimSection = doc.PrintableSections().Single()
            Assert.Equal("A10", sect.SectionKey)
            ' c1 is listed although its chk is '0'; its only difference from the unlisted c3 is
            ' heading='1'.
            Assert.Equal(New String() {"Heading one", "Site address"}, sect.ListOfClauseTitlesToPrint.ToArray())
            Assert.Equal(New String() {"c1", "c2"}, sect.ListOfClauseIDsToPrint.ToArray())
            ' The style sheet is handed to the section before any clause is fetched, and the
            ' fragment checked below carries a StyleSheet/TitleStyle node.
            sect.SetStyleSheetElement(doc.GetNamedPrintStyleSheet("Prelims").RetrieveStyleSheet().DocumentElement)
            Dim clause = sect.GetNamedClause("Site address")
            Assert.NotNull(clause.SelectSingleNode("/Fragment/StyleSheet/TitleStyle"))
            ' Each fetched clause is a document of its own rooted at Fragment, so absolute paths
            ' reach the clause id.
            Assert.Equal("c2", clause.SelectSingleNode("/Fragment/Clause/@id").Value)
            Assert.Equal("c1", sect.GetNamedClauseFromID("c1").SelectSingleNode("/Fragment/Clause/@id").Value)
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub PrelimSection_CommentAfterAHeading_AndATitleWithAnApostrophe()
        Dim xml As New XmlDocument
        ' A comment node follows c1 and the second title contains an apostrophe. Both clauses must
        ' still be listed, and the apostrophe title must be found by name.
        xml.LoadXml("<SectionHeading key='A10' title='Project particulars' chk='1'>" &
            "<Clause id='c1' title='Heading one' heading='1' disabled='0' chk='0'/><!-- site -->" &
            "<Clause id='c2' title=""Employer's agent"" chk='1' disabled='0'/></SectionHeading>")
        Dim sect As New clsPrelimSection(xml.DocumentElement)
        Assert.Equal(New String() {"c1", "c2"}, sect.ListOfClauseIDsToPrint.ToArray())
        Assert.Equal("c2", sect.GetNamedClause("Employer's agent").SelectSingleNode("/Fragment/Clause/@id").Value)
    End Sub

    <Fact>
    Public Sub PrelimSection_ClausesWithNoDisabledAttributeAreListedAndFetched()
        Dim xml As New XmlDocument
        ' Neither clause has a disabled attribute, and the expected lists treat that as not
        ' disabled.
        xml.LoadXml("<SectionHeading key='A10' title='Project particulars' chk='1'>" &
            "<Clause id='c1' title='Heading one' heading='1' chk='0'/><Clause id='c2' title='Site address' chk='1'/></SectionHeading>")
        Dim sect As New clsPrelimSection(xml.DocumentElement)
        Assert.Equal(New String() {"c1", "c2"}, sect.ListOfClauseIDsToPrint.ToArray())
        ' Every listed id and title is fed back to its lookup, which must return the clause it
        ' names.
        For Each strId As String In sect.ListOfClauseIDsToPrint
            Assert.Equal(strId, sect.GetNamedClauseFromID(strId).SelectSingleNode("/Fragment/Clause/@id").Value)
        Next
        For Each strTitle As String In sect.ListOfClauseTitlesToPrint
            Assert.Equal(strTitle, sect.GetNamedClause(strTitle).SelectSingleNode("/Fragment/Clause/@title").Value)
        Next
    End Sub

    <Fact>
    Public Sub BuildFromXml_Reload_AndTextExportKeepsOnlyChosenClauses()
        Dim strFile As String = MakePrelims(False)
        Dim raw As New XmlDocument
        raw.LoadXml(PRELIM_DEFAULT)
        ' The file holds only an empty Prelims storage, so the sections here come from the raw XML
        ' passed in.
        Using doc As New clsPrelimDocument(strFile, raw)
            Dim export = doc.GetSectionsForTextExport()
            ' Only c2 is exported. c1 is a heading with chk='0' and is dropped here, although the
            ' print list in the first test kept it.
            Assert.Equal(New String() {"c2"},
                export.SelectNodes("/TextExport/SectionHeading/Clause").Cast(Of XmlElement)().Select(Function(e) e.GetAttribute("id")).ToArray())
            ' A key list narrows the export to the named sections.
            Assert.Single(doc.GetSectionsForTextExport(New List(Of String) From {"A10"}).SelectNodes("/TextExport/SectionHeading"))

            ' Reload swaps in the summary-only XML, so both sections remain but no clause is left
            ' to export.
            raw.LoadXml(PRELIM_SUMMARY)
            doc.Reload(raw)
            Assert.Equal(2, doc.AllSections().Count)
            Assert.Empty(doc.GetSectionsForTextExport().SelectNodes("//Clause"))
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub PrintStyleSheet_SavedToTheFile()
        Dim strFile As String = MakePrelims(True)
        Using doc As New clsPrelimDocument(strFile)
            ' The sheet is cloned, edited, replaced by name and then written. Reopening the file
            ' shows that the footer reached the stream.
            Dim sheet As clsPrintStyleSheet = DirectCast(doc.GetNamedPrintStyleSheet("Prelims").Clone(), clsPrintStyleSheet)
            sheet.FooterRight = "Page"
            doc.ReplaceNamedPrintStyleSheet("Prelims", sheet)
            doc.SavePrintSettingsToFile()
        End Using
        Using doc As New clsPrelimDocument(strFile)
            Assert.Equal("Page", doc.GetNamedPrintStyleSheet("Prelims").FooterRight)
        End Using
        File.Delete(strFile)
    End Sub

    <Fact>
    Public Sub PrintStyleSheet_AnOlderSheetGetsTheMasterStylesItLacks()
        Dim strFile As String = MakePrelims(True)
        Dim sheet As XmlElement
        Using doc As New clsPrelimDocument(strFile)
            sheet = DirectCast(doc.GetPrintStyleSheets().SelectSingleNode("//StyleSheet[@id='Prelims']"), XmlElement)
        End Using
        ' The sheet is marked as version 1.0.8 and loses its Title style before it is written back
        ' to Prelims/PrintSettings. On reopening, the test expects Title to be filled in from the
        ' master sheet.
        sheet.SetAttribute("version", "1.0.8")
        sheet.SelectSingleNode("Styles").RemoveChild(sheet.SelectSingleNode("Styles/StyleElement[@id='Title']"))
        Using fa As New clsFileAccessor(strFile)
            fa.StreamSave("Prelims/PrintSettings", "Prelims", sheet.OuterXml)
        End Using
        Using doc As New clsPrelimDocument(strFile)
            Assert.NotNull(doc.GetNamedPrintStyleSheet("Prelims").GetSelectedStyle("Title"))
        End Using
        File.Delete(strFile)
    End Sub

End Class
