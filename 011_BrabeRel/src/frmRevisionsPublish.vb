' A dialog that lists the work sections still needing a revision and creates revisions for them.
' The caller passes a specification and a collection of item details; each row's Tag keeps its
' item, which GetSection resolves back to a live Worksection through its group and section keys.
' Creating revisions applies one code and purpose to every selected section, then drops rows whose
' sections no longer accept a revision. When the form closes, it recomputes whether any remaining
' row still needs a revision, and the caller reads the result through the read-only properties.
Option Strict On
Option Explicit On
Imports SpecData2
Imports MelreRix.modPublicValues

Public Class frmRevisionsPublish

    Private m_objSpecification As Specification
    Private m_colNonRevisedSections As Collection
    Private m_bStillIncomplete As Boolean
    Private m_bHaveRevisionsBeenMade As Boolean

<CLSCompliant(False)> _
    Public Sub New(ByVal spec As Specification, ByVal colNonRevisedSections As Collection, Optional ByVal parentLeft As Integer = 0, Optional ByVal parentTop As Integer = 0)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The designer call must come first, because InitializeCustom fills the list view that it
        ' creates.
        Call InitializeCustom(spec, colNonRevisedSections, parentLeft, parentTop)

    End Sub

    Private Sub InitializeCustom(ByVal objSpecification As Specification, _
                                ByVal colNonRevisedSections As Collection, _
                                ByVal parentLeft As Integer, _
                                ByVal parentTop As Integer)
        m_objSpecification = objSpecification
        m_colNonRevisedSections = colNonRevisedSections
        FillListView()
        ' A positive left offset places the form 100 pixels right of and 150 pixels below the
        ' parent's position; zero or less centers it on the parent instead.
        If parentLeft > 0 Then
            Me.Left = parentLeft + 100
            Me.Top = parentTop + 150
        Else
            StartPosition = FormStartPosition.CenterParent
        End If
    End Sub

    ''' <summary>
    ''' Becomes True once any CreateRevision call has returned, and it stays True even if a later
    ''' section in the same click throws.
    ''' </summary>
    Friend ReadOnly Property HaveRevisionsBeenMade() As Boolean
        Get
            HaveRevisionsBeenMade = m_bHaveRevisionsBeenMade
        End Get
    End Property

    ''' <summary>
    ''' Only meaningful after the form has closed, since the Closing handler is the only place that
    ''' sets it.
    ''' </summary>
    Public ReadOnly Property HasIncompleteRevisions() As Boolean
        Get
            HasIncompleteRevisions = m_bStillIncomplete
        End Get
    End Property

    ''' <summary>
    ''' Returns the collection passed to the constructor; this form's code never alters it when rows
    ''' are removed from the list.
    ''' </summary>
    Public ReadOnly Property IncompleteRevisions() As Collection
        Get
            IncompleteRevisions = m_colNonRevisedSections
        End Get
    End Property

    ''' <summary>
    ''' Builds one row per item detail, with key, title, latest revision code, label and date, or
    ''' dashes when the section has no revisions.
    ''' </summary>
    Private Sub FillListView(Optional ByVal indexselect As Integer = 0)
        Dim objItem As System.Windows.Forms.ListViewItem
        Dim objSection As Worksection
        Dim objRevision As Revision
        Dim objSectionItem As clsItemDetails

        If Not m_colNonRevisedSections Is Nothing Then
            Me.lvSectionsRequiringRevision.BeginUpdate()
            Me.lvSectionsRequiringRevision.Items.Clear()
            For Each objSectionItem In m_colNonRevisedSections
                objSection = GetSection(objSectionItem)
                objItem = New System.Windows.Forms.ListViewItem
                objItem.Text = objSection.Key
                objItem.Tag = objSectionItem
                Me.lvSectionsRequiringRevision.Items.Add(objItem)
                objItem.SubItems.Add(objSection.Title)
                If objSection.Revisions.Count > 0 Then
                    ' The latest revision is taken as the item at index Count, so the revisions
                    ' collection is read as one-based.
                    objRevision = objSection.Revisions.Item(objSection.Revisions.Count)
                    objItem.SubItems.Add(objRevision.Code)
                    objItem.SubItems.Add(objRevision.Label)
                    objItem.SubItems.Add(Format(objRevision.DateTime, "dd MMM yyyy"))
                Else
                    objItem.SubItems.Add("-")
                    objItem.SubItems.Add("-")
                    objItem.SubItems.Add("-")
                End If
            Next
            Me.lvSectionsRequiringRevision.EndUpdate()

            ' The row at indexselect is selected first, but the loop below then selects every row,
            ' so all sections start out selected.
            Me.lvSectionsRequiringRevision.Items(indexselect).Selected = True
        End If

        For Each objItem In Me.lvSectionsRequiringRevision.Items
            objItem.Selected = True
        Next

        Me.lvSectionsRequiringRevision.Focus()
        Me.lvSectionsRequiringRevision.Select()

    End Sub


    ''' <summary>
    ''' Resolves an item detail to its worksection by looking up the group by GroupKey and then the
    ''' section by SectionKey. Any lookup exception is swallowed, so a missing group or section, or
    ''' a Nothing argument, returns Nothing.
    ''' </summary>
    Private Function GetSection(ByVal objSectionItem As clsItemDetails) As Worksection
        Dim strSectionKey As String
        Dim strGroupKey As String

        GetSection = Nothing

        Try
            If Not objSectionItem Is Nothing Then
                strGroupKey = objSectionItem.GroupKey
                strSectionKey = objSectionItem.SectionKey
                GetSection = m_objSpecification.Groups.Item(strGroupKey).Worksections.Item(strSectionKey)
            End If
        Catch ex As Exception
            'do nothing
        End Try

    End Function

    ''' <summary>
    ''' Only the first selected row is used, even when several are selected.
    ''' </summary>
    Private Function GetSelectedSection() As Worksection
        Dim objSection As Worksection
        Dim objSelectedSectionItem As clsItemDetails

        If Me.lvSectionsRequiringRevision.SelectedItems.Count > 0 Then
            objSelectedSectionItem = CType(Me.lvSectionsRequiringRevision.SelectedItems.Item(0).Tag, clsItemDetails)
            objSection = GetSection(objSelectedSectionItem)
            GetSelectedSection = objSection
        Else
            GetSelectedSection = Nothing
        End If

    End Function

    Private Sub lvSectionsRequiringRevision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvSectionsRequiringRevision.SelectedIndexChanged
        Dim objSection As Worksection
        Dim objSectionItem As clsItemDetails

        ' An empty list clears and disables the input fields; a list with no selection leaves the
        ' fields as they were.
        If Me.lvSectionsRequiringRevision.Items.Count = 0 Then
            Me.txtCode.Text = ""
            Me.txtPurpose.Text = ""
            Me.txtCode.Enabled = False
            Me.txtPurpose.Enabled = False
            Me.btnCreateNewRevisionNow.Enabled = False
            Exit Sub
        End If

        If Me.lvSectionsRequiringRevision.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        objSectionItem = CType(Me.lvSectionsRequiringRevision.SelectedItems.Item(0).Tag, clsItemDetails)
        objSection = GetSection(objSectionItem)
        ' The fields are enabled only when the first selected section can take a revision. The
        ' code field is pre-filled with the section's next revision code, or "0" when it has no
        ' revisions yet.
        If objSection.Revisions.IsRevisionValid Then
            If objSection.Revisions.Count > 0 Then
                Me.txtCode.Text = objSection.Revisions.NextRevisionCode
            Else
                Me.txtCode.Text = "0"
            End If
            Me.txtCode.Enabled = True
            Me.txtPurpose.Enabled = True
            Me.btnCreateNewRevisionNow.Enabled = True
        Else
            Me.txtCode.Text = ""
            Me.txtPurpose.Text = ""
            Me.txtCode.Enabled = False
            Me.txtPurpose.Enabled = False
            Me.btnCreateNewRevisionNow.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Splits the section key after the length of the group key and joins the two parts with a
    ''' space; for example, group "AB" and section "AB12" give "AB 12".
    ''' </summary>
    Private Function WSString(ByVal grpkey As String, ByVal wskey As String) As String
        Dim strResult As String

        strResult = Strings.Left(wskey, grpkey.Length) & " " & Strings.Right(wskey, wskey.Length - grpkey.Length)

        WSString = strResult
    End Function


    Private Sub btnCreateNewRevisionNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreateNewRevisionNow.Click
        Dim i As Integer
        Dim intNoItemsSelected As Integer
        Dim objSection As Worksection = Nothing
        Dim strRevisionCode As String

        ' A blank code box falls back to the next revision code of the first selected section, and
        ' that one code is then used for every selected section.
        strRevisionCode = Me.txtCode.Text
        If strRevisionCode = "" Then
            objSection = GetSelectedSection()
            If Not objSection Is Nothing Then
                strRevisionCode = objSection.Revisions.NextRevisionCode
            End If
        End If

        Try

            If Me.lvSectionsRequiringRevision.SelectedItems.Count > 0 Then

                If Me.txtPurpose.Text = "" Then
                    MsgBox("Please enter a purpose for this revision", MsgBoxStyle.Information, GetProductName())
                    Exit Sub
                End If

                intNoItemsSelected = Me.lvSectionsRequiringRevision.SelectedItems.Count
                ' Sections that can't take a revision are skipped silently, but the success
                ' message still counts every selected row.
                For i = 1 To Me.lvSectionsRequiringRevision.SelectedItems.Count
                    objSection = GetSection(CType(Me.lvSectionsRequiringRevision.SelectedItems.Item(i - 1).Tag, clsItemDetails))
                    If objSection.Revisions.IsRevisionValid Then
                        objSection.CreateRevision(Me.txtPurpose.Text, strRevisionCode)
                        m_bHaveRevisionsBeenMade = True
                    End If
                Next
                If intNoItemsSelected = 1 Then
                    MsgBox("Revision has been successfully created.", MsgBoxStyle.Information, GetProductName())
                Else
                    MsgBox("Revisions have been successfully created.", MsgBoxStyle.Information, GetProductName())
                End If

                'Remove the item from the listview in reverse order
                For i = Me.lvSectionsRequiringRevision.Items.Count To 1 Step -1
                    objSection = GetSection(CType(Me.lvSectionsRequiringRevision.Items.Item(i - 1).Tag, clsItemDetails))
                    If objSection.Revisions.IsRevisionValid = False Then
                        Me.lvSectionsRequiringRevision.Items.Item(i - 1).Remove()
                        Me.txtCode.Text = ""
                        Me.txtPurpose.Text = ""
                    End If
                Next
                If Me.lvSectionsRequiringRevision.Items.Count = 0 Then
                    Me.btnCreateNewRevisionNow.Enabled = False
                    Exit Sub
                End If

            Else
                MsgBox("Please select the section to create a revision for.", MsgBoxStyle.Information, GetProductName())
            End If

        Catch excep As Exception
            ' Any exception here, including one from CreateRevision partway through the selection,
            ' ends the click with its message; revisions already created for earlier sections
            ' remain.
            MsgBox(excep.Message, MsgBoxStyle.Information, GetProductName())
        End Try


    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmRevisionsPublish_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim i As Integer = 0
        Dim objSection As Worksection

        ' The flag is reset and then set only if some remaining row's section still accepts a
        ' revision, so closing with an empty list reports nothing incomplete.
        m_bStillIncomplete = False

        For i = 0 To Me.lvSectionsRequiringRevision.Items.Count - 1
            objSection = GetSection(CType(Me.lvSectionsRequiringRevision.Items.Item(i).Tag, clsItemDetails))
            If objSection.Revisions.IsRevisionValid Then
                m_bStillIncomplete = True
            End If
        Next

    End Sub
End Class
