Public Class NotificationCentre

#Region "Constructors"

    Shared m_objDefaultCentre As NotificationCentre

    Public Shared ReadOnly Property DefaultCentre() As NotificationCentre
        Get
            ' Created on first access.
            If m_objDefaultCentre Is Nothing Then
                m_objDefaultCentre = New NotificationCentre
            End If
            Return m_objDefaultCentre
        End Get
    End Property

    ''' <summary>
    ''' Protected, so instances come only from DefaultCentre or a subclass.
    ''' </summary>
    Protected Sub New()

    End Sub

#End Region

#Region "NotificationCentreObserver Class"

    Private Class NotificationCentreObserver

        Public Sub New(ByVal objObsever As Object, ByVal objDelegate As NotificationReceivedDelegate)
            ' Held weakly so that registration alone does not keep the observer from being
            ' collected.
            Me.Observer = New WeakReference(objObsever)
            If objDelegate IsNot Nothing AndAlso objDelegate.Target Is objObsever AndAlso objDelegate.GetInvocationList().Length = 1 Then
                ' A delegate bound to the observer itself is kept as its method only, so that it
                ' does not hold the observer either.
                m_objMethod = objDelegate.Method
            Else
                Me.NotificationReceivedDelegate = objDelegate
            End If
        End Sub

        Private m_objMethod As System.Reflection.MethodInfo

#Region "Properties"

        Public Property Observer() As WeakReference

        Public Property NotificationReceivedDelegate() As NotificationReceivedDelegate

#End Region

#Region "Methods"

        Public Sub SendNotification(ByVal strNotificationName As String, ByVal objSender As Object, ByVal objUserInfo As Hashtable)
            ' Entries whose observer has been collected are skipped here, not removed.
            Dim objTarget As Object = Me.Observer.Target
            If objTarget Is Nothing Then Return
            If m_objMethod IsNot Nothing Then
                DirectCast([Delegate].CreateDelegate(GetType(NotificationCentre.NotificationReceivedDelegate), objTarget, m_objMethod), NotificationCentre.NotificationReceivedDelegate).Invoke(strNotificationName, objSender, objUserInfo)
            ElseIf Me.NotificationReceivedDelegate IsNot Nothing Then
                Me.NotificationReceivedDelegate.Invoke(strNotificationName, objSender, objUserInfo)
            End If
        End Sub

        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            If Me.Observer.IsAlive Then
                Return Me.Observer.Target.Equals(obj)
            Else
                ' Once the target is collected, comparison falls back to the wrapper itself, so a
                ' dead entry never matches a caller's object.
                Return MyBase.Equals(obj)
            End If
        End Function

#End Region

    End Class

#End Region

#Region "Events"

    Public Delegate Sub NotificationReceivedDelegate(ByVal strNotificationName As String, ByVal objSender As Object, ByVal objUserInfo As Hashtable)

#End Region

#Region "Methods"

    Private m_objObservers As New List(Of NotificationCentreObserver)

    Public Sub AddObserver(ByVal objNotificationObserver As Object, ByVal objNotificationReceivedDelegate As NotificationReceivedDelegate)


        If objNotificationObserver Is Nothing Then
            Throw New ArgumentNullException("objNotificationObserver", "Observer cannot be a null reference")
        End If

        If objNotificationReceivedDelegate Is Nothing Then
            Throw New ArgumentNullException("objNotificationReceivedDelegate", "Delegate method cannot be null")
        End If

        'Check if observer (or the object referred to by the weak-reference object) is already in the list.
        If Not Me.ObserverRegistered(objNotificationObserver) Then
            'Create and add observer to the list.
            Dim objNewObserver As New NotificationCentreObserver(objNotificationObserver, objNotificationReceivedDelegate)
            Me.m_objObservers.Add(objNewObserver)
        End If
    End Sub

    Public Sub RemoveObserver(ByVal objNotificationObserver As Object)

        'Parameter validation.
        If objNotificationObserver Is Nothing Then
            Throw New ArgumentNullException("objNotificationObserver", "Observer cannot be a null reference")
        End If

        'Check the object is actually being observed.
        Dim intIndex As Integer = -1
        If Me.ObserverRegistered(objNotificationObserver, intIndex) Then
            'Remove the observer from the list.
            Me.m_objObservers.RemoveAt(intIndex)
        End If

        'Clean-up the observers array
        Me.CleanUpObservers()

    End Sub

    Public Sub PostNotification(ByVal strNotificationName As String, ByVal objNotificationSender As Object, ByVal objUserInfo As Hashtable)


        'Create an array the size of the observers list.
        Dim arrCopyList(0) As NotificationCentreObserver
        ' Count may be zero, which gives an empty array, so nothing is sent. Posting from this
        ' snapshot lets a handler add or remove observers without disturbing the loop.
        Array.Resize(arrCopyList, Me.m_objObservers.Count)

        'Take a copy of the observers list.
        Me.m_objObservers.CopyTo(arrCopyList)

        'Loop through ever item in the list.
        For Each item As NotificationCentreObserver In arrCopyList
            item.SendNotification(strNotificationName, objNotificationSender, objUserInfo)
        Next item

    End Sub

    ''' <summary>
    ''' Runs only from RemoveObserver, so dead entries stay in the list until some observer is
    ''' removed.
    ''' </summary>
    Private Sub CleanUpObservers()

        'Loop through the existing observers deleting any whose observer is not alive.
        'The loop runs from the end of the list to the start, so removing an item
        'does not move the items that are still to be checked.
        If Me.m_objObservers.Count > 0 Then
            For i As Integer = Me.m_objObservers.Count - 1 To 0 Step -1
                Dim item As NotificationCentreObserver = Me.m_objObservers(i)
                If Not item.Observer.IsAlive Then
                    Me.m_objObservers.RemoveAt(i)
                End If
            Next
        End If

    End Sub

    Private Function ObserverRegistered(ByVal objTestObserver As Object, _
                                            Optional ByRef intIndex As Integer = -1) As Boolean


        ' Reset first so a caller sees -1 when no match is found.
        intIndex = -1

        'Loop through the observers list.
        If Me.m_objObservers.Count > 0 Then
            For i As Integer = 0 To Me.m_objObservers.Count - 1
                Dim item As NotificationCentreObserver = Me.m_objObservers(i)
                ' Equals compares the observer's live target with the given object, so an object
                ' is registered at most once. A second AddObserver call for it is ignored and its
                ' first delegate is kept.
                If item.Equals(objTestObserver) Then
                    intIndex = i
                    Return True
                End If
            Next
        End If

        Return False

    End Function

#End Region

End Class
