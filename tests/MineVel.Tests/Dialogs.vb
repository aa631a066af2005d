Imports System.Windows.Forms

''' <summary>
''' Handles every modal form the code under test opens, from a timer on the UI thread: a form
''' with a registered action gets it (the action closes it), any other form (message boxes) is
''' closed with Cancel. The type name of each one is kept, so a test never blocks.
''' </summary>
Friend NotInheritable Class Dialogs
    Implements IDisposable

    Private ReadOnly m_tmr As New Timer With {.Interval = 50}
    Private ReadOnly m_seen As New HashSet(Of Form)
    Private ReadOnly m_actions As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly m_ready As New Dictionary(Of String, Func(Of Form, Boolean))
    Public ReadOnly Shown As New List(Of String)

    Public Sub New()
        AddHandler m_tmr.Tick, AddressOf Tick
        m_tmr.Start()
    End Sub

    ''' <summary>act runs once ready (default: at once) says the form has finished loading.</summary>
    Public Function Answer(Of T As Form)(ByVal act As Action(Of T), Optional ByVal ready As Func(Of T, Boolean) = Nothing) As Dialogs
        m_actions(GetType(T).Name) = Sub(f) act(DirectCast(f, T))
        If ready IsNot Nothing Then m_ready(GetType(T).Name) = Function(f) ready(DirectCast(f, T))
        Return Me
    End Function

    ''' <summary>For forms of types the test cannot name (the framework's file dialog).</summary>
    Public Function AnswerNamed(ByVal strTypeName As String, ByVal act As Action(Of Form)) As Dialogs
        m_actions(strTypeName) = act
        Return Me
    End Function

    Private Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not frm.Modal OrElse Not frm.Visible OrElse m_seen.Contains(frm) Then Continue For
            Dim ready As Func(Of Form, Boolean) = Nothing
            If m_ready.TryGetValue(frm.GetType().Name, ready) AndAlso Not ready(frm) Then Continue For
            m_seen.Add(frm)
            Shown.Add(frm.GetType().Name)
            Dim act As Action(Of Form) = Nothing
            If m_actions.TryGetValue(frm.GetType().Name, act) Then
                act(frm)
            Else
                frm.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_tmr.Dispose()
    End Sub
End Class

