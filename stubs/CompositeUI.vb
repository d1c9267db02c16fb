' Stand-in for the Composite UI Application Block (CAB) and ObjectBuilder: one WorkItem,
' a tiny builder with service injection, and a synchronous in-process event broker.
Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports Microsoft.Practices.CompositeUI.EventBroker
Imports Microsoft.Practices.ObjectBuilder

Namespace Microsoft.Practices.CompositeUI

#Region " Attributes "
    ' Marks a constructor parameter or property to be filled from WorkItem.Services.
    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)>
    Public Class ServiceDependencyAttribute
        Inherits Attribute
    End Class
#End Region

#Region " WorkItem "
    ' The single (root) work item: services, managed items, shared state.
    Public Class WorkItem
        Friend ReadOnly EventBroker As New Broker

        Public Sub New()
            Services.Add(Of WorkItem)(Me)
            Items = New ManagedObjectCollection(Me)
        End Sub

        Public ReadOnly Property Services As New ServiceCollection
        Public ReadOnly Property Items As ManagedObjectCollection
        ' Missing keys read Nothing.
        Public ReadOnly Property State As New Hashtable

        ' Only one work item here, so it is its own root.
        Public ReadOnly Property RootWorkItem As WorkItem
            Get
                Return Me
            End Get
        End Property
    End Class
#End Region

#Region " ServiceCollection "
    ' Services keyed by their registered type.
    Public Class ServiceCollection
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Public Sub Add(Of T)(service As T)
            _services(GetType(T)) = service
        End Sub

        Public Function [Get](Of T)(Optional ensureExists As Boolean = False) As T
            Return DirectCast([Get](GetType(T), ensureExists), T)
        End Function

        Friend Function [Get](serviceType As Type, ensureExists As Boolean) As Object
            Dim service As Object = Nothing
            If Not _services.TryGetValue(serviceType, service) AndAlso ensureExists Then
                Throw New InvalidOperationException("Service not found: " & serviceType.FullName)
            End If
            Return service
        End Function
    End Class
#End Region

#Region " ManagedObjectCollection "
    ' Builds objects with injection and keeps them registered with the broker.
    Public Class ManagedObjectCollection
        Private ReadOnly _workItem As WorkItem
        Private ReadOnly _items As New List(Of Object)

        Friend Sub New(workItem As WorkItem)
            _workItem = workItem
        End Sub

        Public Function AddNew(Of T)() As T
            Return DirectCast(Build(GetType(T)), T)
        End Function

        Public Sub Remove(item As Object)
            _items.Remove(item)
            _workItem.EventBroker.Unregister(item)
        End Sub

        Private Function Build(type As Type) As Object
            ' Widest public constructor; <ServiceDependency> parameters come from Services.
            Dim ctor = type.GetConstructors().OrderByDescending(Function(c) c.GetParameters().Length).First()
            Dim args = ctor.GetParameters().Select(Function(p) If(p.IsDefined(GetType(ServiceDependencyAttribute), False), _workItem.Services.Get(p.ParameterType, True), Nothing)).ToArray()
            Dim item = ctor.Invoke(args)
            ' Property injection, then <CreateNew> children.
            For Each prop In type.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
                If prop.IsDefined(GetType(ServiceDependencyAttribute), True) Then
                    prop.SetValue(item, _workItem.Services.Get(prop.PropertyType, True), Nothing)
                ElseIf prop.IsDefined(GetType(CreateNewAttribute), True) Then
                    prop.SetValue(item, Build(prop.PropertyType), Nothing)
                End If
            Next
            _items.Add(item)
            _workItem.EventBroker.Register(item)
            Return item
        End Function
    End Class
#End Region

#Region " Broker "
    ' Synchronous topic broker; subscribers run on the publisher's thread.
    Friend Class Broker
        Private ReadOnly _subscriptions As New List(Of Tuple(Of String, Object, MethodInfo))
        Private ReadOnly _publications As New List(Of Publication)

        Friend Sub Register(item As Object)
            For Each ev In item.GetType().GetEvents(BindingFlags.Public Or BindingFlags.Instance)
                For Each attr As EventPublicationAttribute In ev.GetCustomAttributes(GetType(EventPublicationAttribute), True)
                    Dim pub As New Publication With {.Broker = Me, .Topic = attr.Topic, .Source = item, .EventInfo = ev}
                    pub.Handler = [Delegate].CreateDelegate(ev.EventHandlerType, pub, GetType(Publication).GetMethod("Fire"))
                    ev.AddEventHandler(item, pub.Handler)
                    _publications.Add(pub)
                Next
            Next
            ' Public methods only; non-public ones with the attribute are ignored.
            For Each m In item.GetType().GetMethods(BindingFlags.Public Or BindingFlags.Instance)
                For Each attr As EventSubscriptionAttribute In m.GetCustomAttributes(GetType(EventSubscriptionAttribute), True)
                    _subscriptions.Add(Tuple.Create(attr.Topic, item, m))
                Next
            Next
        End Sub

        Friend Sub Unregister(item As Object)
            _subscriptions.RemoveAll(Function(s) s.Item2 Is item)
            For Each pub In _publications.FindAll(Function(p) p.Source Is item)
                pub.EventInfo.RemoveEventHandler(item, pub.Handler)
                _publications.Remove(pub)
            Next
        End Sub

        ' Calls a copy of the topic's subscribers with the same sender and args.
        Friend Sub Fire(topic As String, sender As Object, e As System.EventArgs)
            For Each s In _subscriptions.FindAll(Function(x) x.Item1 = topic)
                Try
                    s.Item3.Invoke(s.Item2, {sender, e})
                Catch ex As TargetInvocationException
                    ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                End Try
            Next
        End Sub
    End Class

    ' Handler attached to one published event; forwards to the broker.
    Friend Class Publication
        Public Broker As Broker, Topic As String, Source As Object, EventInfo As EventInfo, Handler As [Delegate]

        Public Sub Fire(sender As Object, e As System.EventArgs)
            Broker.Fire(Topic, sender, e)
        End Sub
    End Class
#End Region

End Namespace

Namespace Microsoft.Practices.CompositeUI.EventBroker

#Region " Broker attributes "
    Public Enum PublicationScope
        [Global]
        WorkItem
        Descendants
    End Enum

    Public Enum ThreadOption
        Publisher
        UserInterface
        Background
    End Enum

    ' Publishes an event under a topic (scope is ignored here).
    <AttributeUsage(AttributeTargets.Event)>
    Public Class EventPublicationAttribute
        Inherits Attribute

        Public Sub New(topic As String, scope As PublicationScope)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic As String
    End Class

    ' Subscribes a public method to a topic (always called synchronously here).
    <AttributeUsage(AttributeTargets.Method)>
    Public Class EventSubscriptionAttribute
        Inherits Attribute

        Public Sub New(topic As String)
            Me.Topic = topic
        End Sub

        Public ReadOnly Property Topic As String
        Public Property Thread As ThreadOption
    End Class
#End Region

End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts
    ' Marks a view class as a smart part.
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SmartPartAttribute
        Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.ObjectBuilder
    ' Property gets a newly built object of its type.
    <AttributeUsage(AttributeTargets.Property)>
    Public Class CreateNewAttribute
        Inherits Attribute
    End Class
End Namespace
