Imports System.IO

''' <summary>
''' File > Export As: writes the tree of the open document to a file, as XML (the tree
''' format of each top node) or as text (one item block per node).
''' </summary>
Friend Class frmExport

    Private ReadOnly m_tvDocument As TreeView
    Private ReadOnly m_strDocument As String

    Friend Sub New(ByVal tvDocument As TreeView, ByVal strDocument As String)
        InitializeComponent()
        m_tvDocument = tvDocument
        m_strDocument = strDocument
        ' The default target sits next to the document with its extension swapped, so "job.sdlx"
        ' becomes "job.xml".
        txtPath.Text = Path.ChangeExtension(strDocument, ".xml")
    End Sub

    ''' <summary>Writes the export file; XML keeps the tree's nesting, text lists every node.</summary>
    Friend Sub Export(ByVal strPath As String, ByVal bAsXml As Boolean)
        Dim sb As New System.Text.StringBuilder
        If bAsXml Then
            Dim xmlOut As New Xml.XmlDocument
            xmlOut.LoadXml("<TreeNodes/>")
            xmlOut.DocumentElement.SetAttribute("FileName", m_strDocument)
            ' Only top-level nodes are walked here. Any nesting in the file is whatever
            ' ReportingString(True) returns for each node.
            For Each objNode As TreeNode In m_tvDocument.Nodes
                Dim objTag As clsNodeTag = TryCast(objNode.Tag, clsNodeTag)
                If objTag IsNot Nothing Then
                    Dim xmlFrag As Xml.XmlDocumentFragment = xmlOut.CreateDocumentFragment()
                    ' Assigning InnerXml parses the string, so malformed XML throws.
                    ' btnExport_Click catches that and shows the message.
                    xmlFrag.InnerXml = objTag.ReportingString(True)
                    xmlOut.DocumentElement.AppendChild(xmlFrag)
                End If
            Next
            xmlOut.Save(strPath)
        Else
            AppendText(sb, m_tvDocument.Nodes)
            File.WriteAllText(strPath, sb.ToString())
        End If
    End Sub

    Private Sub AppendText(ByVal sb As System.Text.StringBuilder, ByVal colNodes As TreeNodeCollection)
        For Each objNode As TreeNode In colNodes
            Dim objTag As clsNodeTag = TryCast(objNode.Tag, clsNodeTag)
            ' Depth-first: a node's block comes before its children's, with a blank line after
            ' each block. Nodes without a clsNodeTag write nothing, but their children are still
            ' visited.
            If objTag IsNot Nothing Then sb.AppendLine(objTag.ReportingString(False)).AppendLine()
            AppendText(sb, objNode.Nodes)
        Next
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when rbXml is checked and when it is unchecked, so this one
    ''' handler covers switching in either direction.
    ''' </summary>
    Private Sub rbFormat_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbXml.CheckedChanged
        txtPath.Text = Path.ChangeExtension(txtPath.Text, If(rbXml.Checked, ".xml", ".txt"))
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Using sfd As New SaveFileDialog
            sfd.Filter = If(rbXml.Checked, "XML files (*.xml)|*.xml", "Text files (*.txt)|*.txt")
            sfd.FileName = txtPath.Text
            ' Cancelling the dialog keeps the current path.
            If sfd.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = sfd.FileName
        End Using
    End Sub

    Private Sub btnExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExport.Click
        ' On any failure the error is shown and the dialog stays open, so the path or format can
        ' be changed and export retried.
        Try
            Export(txtPath.Text, rbXml.Checked)
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, g_strCaption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
