Imports System.ComponentModel
Imports Microsoft.Practices.CompositeUI
Imports Microsoft.Practices.EnterpriseLibrary.Validation

Namespace Global.TALMEBEX.Infrastructure.Interface

    ''' <summary>
    ''' Base of every presenter: holds the view and the WorkItem, and reaches the main window for
    ''' the Save command and the system message list.
    ''' </summary>
    Public MustInherit Class Presenter(Of TView)
        Implements IDisposable

#Region " Properties "
        Public Property View As TView

        <ServiceDependency()> _
        Public Property WorkItem As WorkItem

        'The main window, registered as a service by the start
        Private ReadOnly Property Shell As TALMEBEX.Organizations.ShellForm
            Get
                Return WorkItem.RootWorkItem.Services.Get(Of TALMEBEX.Organizations.ShellForm)(True)
            End Get
        End Property
#End Region

#Region " Overridables "
        'Called by the view once it is loaded; presenters fill it here
        Public Overridable Sub OnViewReady()
        End Sub

        Protected Overridable Function Save() As Boolean
            Return True
        End Function

        'Called before the view leaves the main window
        Protected Overridable Sub PrepareToClose()
        End Sub
#End Region

#Region " Main Window "
        Protected Sub AddSaveTask(ByVal name As String, ByVal text As String)
            Shell.AddSaveTask(name, text, AddressOf Save)
        End Sub

        Protected Sub RemoveSaveTask()
            Shell.RemoveSaveTask()
        End Sub

        Protected Sub ShowSystemMessage()
            Shell.ShowSystemMessage(True)
        End Sub

        Protected Sub RemoveSystemMessage()
            Shell.ShowSystemMessage(False)
        End Sub

        Protected Sub CloseView()
            PrepareToClose()
            Dim ctl As System.Windows.Forms.Control = TryCast(CObj(View), System.Windows.Forms.Control)
            If ctl IsNot Nothing AndAlso ctl.Parent IsNot Nothing Then ctl.Parent.Controls.Remove(ctl)
        End Sub

        'Removes the presenter from its WorkItem, which also unregisters its events
        Public Sub Dispose() Implements IDisposable.Dispose
            WorkItem.Items.Remove(Me)
        End Sub
#End Region

    End Class

    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Sub New(ByVal data As T)
            Me.Data = data
        End Sub

        Public Property Data As T
    End Class

    Public Enum Level
        [Global]
        Local
        Clinic
        NoAccess
        None
    End Enum

    Public Interface IUnitAccess
        ReadOnly Property CanEdit As Boolean
    End Interface

    ''' <summary>
    ''' A broken rule: Message is the error-message number, Parameters fill its text.
    ''' </summary>
    Public Class WICValidationResult
        Inherits ValidationResult

        Public Sub New(ByVal messageNumber As Integer, ByVal ParamArray parameters() As Object)
            MyBase.New(messageNumber.ToString())
            Me.Parameters = parameters
        End Sub

        Public ReadOnly Property Parameters As Object()
    End Class

    Public Module WICExtensions
        'Compares two strings ignoring case
        <System.Runtime.CompilerServices.Extension()> _
        Public Function EqualsMe(ByVal value As String, ByVal other As String) As Boolean
            Return String.Equals(value, other, StringComparison.OrdinalIgnoreCase)
        End Function
    End Module

End Namespace

Namespace Global.TALMEBEX.Infrastructure.Interface.BusinessEntities

    ''' <summary>
    ''' Bindable list of entities; an item's PropertyChanged comes out as ListChanged ItemChanged.
    ''' </summary>
    Public Class ClientList(Of T)
        Inherits BindingList(Of T)

        'Refills target with the items whose properties equal every key
        Public Sub FindIntheList(ByVal keys As Hashtable, ByVal target As ClientList(Of T))
            target.Clear()
            For Each item As T In Me.Where(Function(i) Matches(i, keys)).ToList()
                target.Add(item)
            Next
        End Sub

        Public Function FindFirstInTheList(ByVal keys As Hashtable) As T
            Return Me.FirstOrDefault(Function(i) Matches(i, keys))
        End Function

        Private Shared Function Matches(ByVal item As T, ByVal keys As Hashtable) As Boolean
            For Each key As DictionaryEntry In keys
                If Not Object.Equals(GetType(T).GetProperty(key.Key).GetValue(item, Nothing), key.Value) Then Return False
            Next
            Return True
        End Function
    End Class

End Namespace

Namespace Global.TALMEBEX.Infrastructure.Interface.Services

    Public Interface IEntityTranslatorService
        Function Translate(Of T)(ByVal source As Object) As T
    End Interface

End Namespace
