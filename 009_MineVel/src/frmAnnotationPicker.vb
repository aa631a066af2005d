Partial Friend Class frmAnnotationPicker

    Private m_strSpecificationPath As String
    Private m_objSelectedAnnotation As Annotation

    Private m_bSupressCloseResultFile As Boolean = False
    Private m_strClosingError As String = ""

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        acQuavovexMain.GetWindowSize()
    End Sub

    ''' <summary>
    ''' request the path to the QUAVOVEX file you want to load
    ''' </summary>
    Friend Property SpecificationPath() As String
        Get
            Return m_strSpecificationPath
        End Get
        Set(ByVal Value As String)
            m_strSpecificationPath = Value
        End Set
    End Property

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateTreeView()
    End Sub

    Private Sub PopulateTreeView()
        acQuavovexMain.InitForWinAPIApp()
        ' A missing path leaves the control empty without raising an error.
        If IO.File.Exists(m_strSpecificationPath) = True Then
            acQuavovexMain.OpenFile(m_strSpecificationPath)
        End If
    End Sub

    ''' <summary>
    ''' only after being shown through the .show method
    ''' contains the Annotation object selected
    ''' </summary>
    Friend ReadOnly Property Annotation() As Annotation
        Get
            ' Stays Nothing unless an annotation is picked before the form closes.
            Return m_objSelectedAnnotation
        End Get
    End Property

    Private Sub acQuavovexMain_AnnotationSelected(objAnn As Annotation) Handles acQuavovexMain.AnnotationSelected
        ' A Nothing selection is ignored and the form stays open.
        If objAnn IsNot Nothing Then
            ' Stored before Close so that Annotation can still be read after the form has closed.
            m_objSelectedAnnotation = objAnn
            Me.Close()
        End If
    End Sub

    Private Sub frmAnnotationPicker_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Paired with the GetWindowSize call in the constructor.
        acQuavovexMain.SetWindowSize()
    End Sub

End Class
