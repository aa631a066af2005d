Imports System.IO
Imports System.Windows.Forms
Imports NBSAWPI
Imports Xunit

''' <summary>
''' The command-file program run as it starts: My.MyApplication on a command line, in this
''' process, with its dialogs answered from a timer. Every result file must pass XSD_NBSResults.
''' </summary>
<Collection("WinForms")>
Public Class CommandFileTests
    Implements IDisposable

    ''' <summary>
    ''' The spec has one clause, F/10/110. displayClause and retrieveClause resolve annotations
    ''' against it.
    ''' </summary>
    Private Const SPEC_XML As String =
        "<Specification Title='Office'><Group Key='F' Title='Masonry'><Worksection Key='10' Title='Brick walling'>" &
        "<Clause Number='110' Title='Clay facing brickwork' Status='10'/></Worksection></Group></Specification>"

    ''' <summary>Answers every dialog of a run, so that none is left open.</summary>
    Private ReadOnly d As New Dialogs
    ''' <summary>
    ''' xUnit makes a new instance of the class for each test, so each test gets its own folder and
    ''' its own Dialogs timer.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "NBSAWPITests", Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Both globals are module state that an earlier run may have changed. They are reset
        ' before each test; the no-file test then relies on the results location still being "".
        Directory.CreateDirectory(m_strFolder)
        g_strResultsFileLocation = ""
        g_strCommandElementName = "command"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Disposing stops the timer that answers dialogs. The temp folder is left in place.
        d.Dispose()
    End Sub

    Private Function SpecFile() As String
        Dim strFile As String = Path.Combine(m_strFolder, "Office.spec")
        File.WriteAllText(strFile, SPEC_XML)
        Return strFile
    End Function

    Private Function Command(ByVal strCommand As String, ByVal strBody As String) As String
        ' Every call writes the same command.xml, replacing the last one. The command element
        ' always carries commandID='1'.
        Dim strFile As String = Path.Combine(m_strFolder, "command.xml")
        File.WriteAllText(strFile, "<?xml version=""1.0"" encoding=""utf-8""?>" & vbCrLf &
                          "<nbsCommand parent='CAD' version='1'><" & strCommand & " commandID='1'>" & strBody & "</" & strCommand & "></nbsCommand>")
        Return strFile
    End Function

    Private Shared Sub Run(ParamArray args() As String)
        ' A fresh MyApplication runs in this process with args as its command line. Run returns
        ' when it exits, and the Dialogs timer answers modal forms in the meantime.
        Call New Global.NBSAWPI.My.MyApplication().Run(args)
    End Sub

    ''' <summary>The result element, after checking the file against the schema and the flag file.</summary>
    Private Function Result() As Xml.XmlElement
        ' A result file that passes the schema makes ValidateXML return "". The flag file must
        ' hold exactly "Complete", which shows the program finished writing.
        Dim strResult As String = Path.Combine(m_strFolder, "NBSResult.xml")
        Assert.Equal("", ValidateXML(strResult, MineVel.AnnotationManager.XSD_NBSResults()))
        Assert.Equal("Complete", File.ReadAllText(Path.Combine(m_strFolder, "NBSFlag.txt")))
        Dim xmlResult As New Xml.XmlDocument
        xmlResult.Load(strResult)
        ' The first child of the root is the element for the command answered; its name and
        ' attributes carry the outcome.
        Return CType(xmlResult.DocumentElement.FirstChild, Xml.XmlElement)
    End Function

    <Fact>
    Public Sub WithoutACommandFileOnlyAMessageIsShown()
        Run()
        ' With no arguments the program only shows a message box and never sets a results
        ' location.
        Assert.Equal({"MessageBoxForm"}, d.Shown)
        Assert.Equal("", g_strResultsFileLocation)
    End Sub

    <Fact>
    Public Sub AMissingCommandFileIsABadXmlResult()
        ' No command file exists at this path, so there is nothing to read and the result reports
        ' badXML.
        Run(Path.Combine(m_strFolder, "missing.xml"))
        Dim xmlElem As Xml.XmlElement = Result()
        Assert.Equal("badXML", xmlElem.GetAttribute("error"))
        Assert.Equal("Command file does not exist", xmlElem.GetAttribute("errorDetails"))
    End Sub

    <Fact>
    Public Sub ACommandFileThatFailsTheSchemaIsABadXmlResult()
        ' deleteEverything is not in the command schema. errorDetails is checked only by its
        ' prefix, since the text after it varies.
        Run(Command("deleteEverything", ""))
        Dim xmlElem As Xml.XmlElement = Result()
        Assert.Equal("badXML", xmlElem.GetAttribute("error"))
        Assert.StartsWith("Failed to validate against schema", xmlElem.GetAttribute("errorDetails"))
    End Sub

    <Fact>
    Public Sub SelectSpecificationWritesTheChosenPath()
        Dim strSpec As String = SpecFile()
        ' The framework's open dialog cannot be named as a type, so it is matched by its type name
        ' "DialogForm".
        d.AnswerNamed("DialogForm", Sub(f) ChooseFile(f, strSpec))
        Run(Command("selectSpecification", ""))
        Dim xmlElem As Xml.XmlElement = Result()
        Assert.Equal("selectSpecification", xmlElem.Name)
        Assert.Equal(strSpec, xmlElem.SelectSingleNode("nbsPath").InnerText)
    End Sub

    ''' <summary>Types the file name into the framework's open dialog and presses Open.</summary>
    Private Shared Sub ChooseFile(ByVal frm As Form, ByVal strFile As String)
        Dim lstControls As New List(Of Control)
        ' The stack visits every control below the form without recursion, in no fixed order.
        Dim stack As New Stack(Of Control)({frm})
        While stack.Count > 0
            Dim c As Control = stack.Pop()
            lstControls.Add(c)
            For Each child As Control In c.Controls
                stack.Push(child)
            Next
        End While
        ' An exact type match skips ComboBox subclasses. The editable DropDown style picks the
        ' file-name box, which is given the full path.
        lstControls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
        ' "&" is removed because a button text carries its mnemonic marker. First throws if the
        ' dialog has no Open button.
        lstControls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
    End Sub

    <Fact>
    Public Sub SelectSpecificationCancelledIsUserCancelled()
        ' No answer is registered, so Dialogs cancels the open dialog and the result reports
        ' userCancelled.
        Run(Command("selectSpecification", ""))
        Dim xmlElem As Xml.XmlElement = Result()
        Assert.Equal("userCancelled", xmlElem.GetAttribute("error"))
    End Sub

    <Fact>
    Public Sub DisplayClauseLaunchesTheDocumentAndAnswersNoError()
        Dim strSpec As String = SpecFile()
        Run(Command("displayClause", "<nbsPath>" & strSpec & "</nbsPath><annotation><section>F</section><code>10</code><number>110</number></annotation>"))
        ' No product is installed here, which the launch says in a message.
        Assert.Equal({"MessageBoxForm"}, d.Shown)
        Dim xmlElem As Xml.XmlElement = Result()
        Assert.Equal("displayClause", xmlElem.Name)
        Assert.False(xmlElem.HasAttribute("error"))
        ' With the Viewer installed it starts with \an, the path (spaces as "||") and the keys.
        Dim strSpaced As String = Path.Combine(m_strFolder, "My Docs", "Office.spec")
        Directory.CreateDirectory(Path.GetDirectoryName(strSpaced))
        File.Copy(strSpec, strSpaced)
        Dim strBody As String = "<nbsPath>" & strSpaced & "</nbsPath><annotation><section>F</section><code>10</code><number>110</number></annotation>"
        ' The script brackets each argument. The copy under "My Docs" has a space, so the second
        ' argument shows it as "||", followed by section, code and number.
        Assert.Equal("[\an][" & strSpaced.Replace(" ", "||") & "][F][10][110]", ViewerArguments(Sub() Run(Command("displayClause", strBody))))
    End Sub

    <Fact>
    Public Sub DisplayClauseOfAMissingDocumentIsSpecificationNotFound()
        ' The path names no file, so the result reports specificationNotFound.
        Run(Command("displayClause", "<nbsPath>" & Path.Combine(m_strFolder, "gone.spec") & "</nbsPath>"))
        Assert.Equal("specificationNotFound", Result().GetAttribute("error"))
    End Sub

    <Fact>
    Public Sub RetrieveClauseAnswersWithTheAnnotationsAsTheDocumentHasThem()
        ' The first annotation matches clause F/10/110. The second, F_10_999, matches no clause
        ' and arrives with hasBeenReassigned -1.
        Run(Command("retrieveClause", "<nbsPath>" & SpecFile() & "</nbsPath><annotations>" &
                    "<annotation><section>F</section><code>10</code><number>110</number><hiddenNumber>F_10_110</hiddenNumber><modelDisplayTitle>Brick</modelDisplayTitle></annotation>" &
                    "<annotation><hiddenNumber>F_10_999</hiddenNumber><hasBeenReassigned>-1</hasBeenReassigned></annotation></annotations>"))
        Dim xmlAnnotations As Xml.XmlNodeList = Result().SelectNodes("annotations/annotation")
        ' A match fills nbsTitle from the spec, echoes modelDisplayTitle and reports
        ' hasBeenReassigned as "0".
        Assert.Equal({"Clay facing brickwork", "Brick", "0"},
                     {xmlAnnotations(0).SelectSingleNode("nbsTitle").InnerText, xmlAnnotations(0).SelectSingleNode("modelDisplayTitle").InnerText, xmlAnnotations(0).SelectSingleNode("hasBeenReassigned").InnerText})
        ' With no match nbsTitle comes back empty and hasBeenReassigned keeps the -1 it was sent.
        Assert.Equal({"", "-1"}, {xmlAnnotations(1).SelectSingleNode("nbsTitle").InnerText, xmlAnnotations(1).SelectSingleNode("hasBeenReassigned").InnerText})
    End Sub

    <Fact>
    Public Sub DisplayReportShowsTheReportOfTheCommandsAnnotations()
        ' -1 shows whether the handler never ran. Closing the report ends its modal loop, so Run
        ' can return.
        Dim nRows As Integer = -1
        d.Answer(Of NBSAWPI.frmReport)(Sub(f)
                                           nRows = f.Controls.OfType(Of ListView)().Single().Items.Count
                                           f.Close()
                                       End Sub)
        Run(Command("displayReport", "<nbsPath>" & SpecFile() & "</nbsPath><modelPath>model.dwg</modelPath><annotations>" &
                    "<annotation><hiddenNumber>F_10_110</hiddenNumber></annotation><annotation><hiddenNumber>F_10_120</hiddenNumber></annotation></annotations>"))
        Assert.Equal({"frmReport"}, d.Shown)
        ' Both annotations give a row, although F_10_120 is not a clause in the spec.
        Assert.Equal(2, nRows)
        ' displayReport writes no result file.
        Assert.False(File.Exists(Path.Combine(m_strFolder, "NBSResult.xml")))
    End Sub

    <Fact>
    Public Sub AFailureWhileCarryingOutTheCommandIsAnUndefinedResult()
        ' A document of no known kind is read as a specification that was never opened.
        Dim strNotes As String = Path.Combine(m_strFolder, "notes.txt")
        File.WriteAllText(strNotes, "notes")
        ' notes.txt has an extension of no known kind, and the command ends with the undefined
        ' error.
        Run(Command("retrieveClause", "<nbsPath>" & strNotes & "</nbsPath><annotations/>"))
        Assert.Equal("undefined", Result().GetAttribute("error"))
    End Sub

End Class
