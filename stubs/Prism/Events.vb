' Stand-in for Prism 4's event aggregator (Microsoft.Practices.Prism.Events), which no registry serves here.
' Only the members that the program calls are written.

Namespace Events

    ''' <summary>
    ''' Prism's ThreadOption also offers PublisherThread and BackgroundThread, but this stub offers
    ''' only UIThread.
    ''' </summary>
    Public Enum ThreadOption
        ''' <summary>The subscriber is called on the thread that subscribed (the UI thread).</summary>
        UIThread
    End Enum

    Public Interface IEventAggregator
        Function GetEvent(Of TEventType As {EventBase, New})() As TEventType
    End Interface

    ''' <summary>
    ''' Hands out one instance for each event type.
    ''' </summary>
    Public Class EventAggregator
        Implements IEventAggregator

        Private ReadOnly events As New Dictionary(Of Type, EventBase)

        Public Function GetEvent(Of TEventType As {EventBase, New})() As TEventType Implements IEventAggregator.GetEvent
            SyncLock events
                Dim existing As EventBase = Nothing
                If Not events.TryGetValue(GetType(TEventType), existing) Then
                    existing = New TEventType()
                    events.Add(GetType(TEventType), existing)
                End If
                Return CType(existing, TEventType)
            End SyncLock
        End Function

    End Class

    Public MustInherit Class EventBase
    End Class

    ''' <summary>
    ''' An event with a payload. A subscriber kept without a strong reference is dropped once it has
    ''' been collected.
    ''' </summary>
    Public Class CompositePresentationEvent(Of TPayload)
        Inherits EventBase

        Private ReadOnly subscriptions As New List(Of Subscription)

        ''' <summary>
        ''' The threadOption argument is ignored in this stub, and no filter overload or Unsubscribe
        ''' exists, unlike Prism.
        ''' </summary>
        Public Sub Subscribe(ByVal action As Action(Of TPayload), ByVal threadOption As ThreadOption, ByVal keepSubscriberReferenceAlive As Boolean)
            SyncLock subscriptions
                subscriptions.Add(New Subscription(action, keepSubscriberReferenceAlive))
            End SyncLock
        End Sub

        Public Sub Publish(ByVal payload As TPayload)
            Dim live As New List(Of Subscription)
            SyncLock subscriptions
                subscriptions.RemoveAll(Function(s) Not s.IsAlive)
                live.AddRange(subscriptions)
            End SyncLock
            For Each s In live
                s.Deliver(payload)
            Next
        End Sub

        Private Class Subscription
            Private ReadOnly strongAction As Action(Of TPayload)
            Private ReadOnly weakTarget As WeakReference
            Private ReadOnly method As System.Reflection.MethodInfo
            ' Both are taken on the subscribing thread.
            Private ReadOnly context As SynchronizationContext = SynchronizationContext.Current
            Private ReadOnly threadId As Integer = Thread.CurrentThread.ManagedThreadId

            Public Sub New(ByVal action As Action(Of TPayload), ByVal keepAlive As Boolean)
                If keepAlive OrElse action.Target Is Nothing Then
                    strongAction = action
                Else
                    weakTarget = New WeakReference(action.Target)
                    method = action.Method
                End If
            End Sub

            Public ReadOnly Property IsAlive As Boolean
                Get
                    Return strongAction IsNot Nothing OrElse weakTarget.IsAlive
                End Get
            End Property

            Public Sub Deliver(ByVal payload As TPayload)
                Dim action As Action(Of TPayload) = strongAction
                If action Is Nothing Then
                    Dim target As Object = weakTarget.Target
                    If target Is Nothing Then Return
                    action = CType([Delegate].CreateDelegate(GetType(Action(Of TPayload)), target, method), Action(Of TPayload))
                End If
                ' In this stub, a publish on the subscribing thread runs the action at once,
                ' synchronously. Prism 4 queues UIThread subscribers through the dispatcher's
                ' BeginInvoke instead.
                If context Is Nothing OrElse threadId = Thread.CurrentThread.ManagedThreadId Then
                    action(payload)
                Else
                    context.Post(Sub(state) action(payload), Nothing)
                End If
            End Sub
        End Class

    End Class

End Namespace
