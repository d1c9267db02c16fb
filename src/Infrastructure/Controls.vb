Imports System.ComponentModel

Namespace Global.TALMEBEX.Infrastructure.Control

#Region " AcceptedType "
    'Kind of value a text box accepts
    Public Enum AcceptedType
        ''' <summary>
        ''' Default for every control the extender registers, so typing stays unfiltered until a
        ''' text box is set to Int.
        ''' </summary>
        None
        Int
    End Enum
#End Region

#Region " WicBinding "
    'Binding with formatting turned on
    Public Class WicBinding
        Inherits System.Windows.Forms.Binding

        ''' <summary>
        ''' Takes the same arguments as the three-argument Binding constructor but always passes
        ''' True for formattingEnabled, so format strings and Format/Parse handlers apply to the
        ''' bound value.
        ''' </summary>
        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String)
            MyBase.New(propertyName, dataSource, dataMember, True)
            FormattingEnabled = True    'Mono's constructor drops the flag
        End Sub
    End Class
#End Region

#Region " WICComboBox "
    'Combo showing every item while read only and the active items while editable
    Public Class WICComboBox
        Inherits ComboBox

        Dim _myList As Object           'every item
        Dim _myActiveList As Object     'active items only
        ''' <summary>
        ''' Chooses the list SwapList shows: True shows _myList, False shows _myActiveList. It
        ''' starts False, so the active list is used first.
        ''' </summary>
        Dim _readOnly As Boolean

        Public Property AllowNull As Boolean
        Public Property Type As AcceptedType

        ''' <summary>
        ''' Each of the three setters ends in SwapList, so MyList, MyActiveList and ReadOnly can be
        ''' set in any order; the right list appears once the list for the current mode is set.
        ''' </summary>
        Public Property MyList As Object
            Get
                Return _myList
            End Get
            Set(ByVal value As Object)
                _myList = value
                SwapList()
            End Set
        End Property

        Public Property MyActiveList As Object
            Get
                Return _myActiveList
            End Get
            Set(ByVal value As Object)
                _myActiveList = value
                SwapList()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                ' A disabled combo can't be changed by the user, and the full list it switches to
                ' still holds items that are no longer active, so a record pointing at one still
                ' shows its value.
                Enabled = Not value
                SwapList()
            End Set
        End Property

        'Shows the list for the mode, then lets the bindings reselect the record's value
        Private Sub SwapList()
            Dim list As Object = If(_readOnly, _myList, _myActiveList)
            ' If the list for the current mode isn't set yet, the current DataSource stays; a
            ' later setter call tries again.
            If list Is Nothing Then Return
            ' Assigning the same list again is skipped, so the items are not reloaded for nothing.
            If DataSource IsNot list Then DataSource = list
            ' Replacing the DataSource changes the selection, so each binding reads the record's
            ' value again; a SelectedValue binding, for example, then reselects the matching item
            ' in the new list.
            For Each b As Binding In DataBindings
                b.ReadValue()
            Next
        End Sub
    End Class
#End Region

#Region " WICTreeView "
    'Check box tree built from a list, grouped by child lists
    Public Class WICTreeView
        Inherits TreeView

        Dim _dataSource As Object
        Dim _displayMember As String = ""
        Dim _valueMember As String = ""
        Dim _group As Group
        ''' <summary>
        ''' While True, OnBeforeCheck allows checks even when ReadOnly, and OnAfterCheck raises no
        ''' SelectedValuesChanged. Rebuild and BindData set it around the checks they make.
        ''' </summary>
        Dim _binding As Boolean         'checks are being set from code

        ''' <summary>
        ''' Raised only for checks made while no rebuild or BindData is running, which means the
        ''' user's own clicks.
        ''' </summary>
        Public Event SelectedValuesChanged As EventHandler

        Public Property DataMember As String
        Public Property [ReadOnly] As Boolean

        ''' <summary>
        ''' Each of these four setters rebuilds the whole tree, which clears every check, so
        ''' BindData has to run after the last of them.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                Rebuild()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return _displayMember
            End Get
            Set(ByVal value As String)
                _displayMember = value
                Rebuild()
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return _valueMember
            End Get
            Set(ByVal value As String)
                _valueMember = value
                Rebuild()
            End Set
        End Property

        Public Property Group As Group
            Get
                Return _group
            End Get
            Set(ByVal value As Group)
                _group = value
                Rebuild()
            End Set
        End Property

        'Values of the checked nodes on the deepest level
        Public ReadOnly Property SelectedValues As List(Of String)
            Get
                ' Depth counts the linked Group levels. With no Group it is 0 and top nodes count;
                ' with a Group that has its own Group it is 2, so only grandchildren count.
                Dim depth As Integer = 0
                Dim g As Group = _group
                While g IsNot Nothing
                    depth += 1
                    g = g.Group
                End While
                ' n.Name holds the value text that AddNodes gave each node, and checked nodes on
                ' higher levels are left out.
                Return (From n In AllNodes(Nodes) Where n.Checked AndAlso n.Level = depth Select n.Name).ToList()
            End Get
        End Property

        Public Sub ClearSelection()
            ' Clears only the highlighted node; every check stays.
            SelectedNode = Nothing
        End Sub

        'Checks exactly the nodes whose value is in the list
        Public Sub BindData(ByVal list As IEnumerable, ByVal valueMember As String, Optional ByVal topIndex As Integer = -1)
            ' Values become strings through Convert.ToString, as node names did, so a Guid matches
            ' its text form. A Nothing list unchecks every node.
            Dim values As New List(Of String)
            If list IsNot Nothing Then
                For Each item As Object In list
                    values.Add(Convert.ToString(GetMember(item, valueMember)))
                Next
            End If
            _binding = True
            ' Goes through every node on every level, parents included; a parent is checked only
            ' when its own value is in the list.
            For Each n As TreeNode In AllNodes(Nodes)
                n.Checked = values.Contains(n.Name)
            Next
            _binding = False
            ' A topIndex of -1 or one past the top-level nodes leaves the scroll position as it
            ' is.
            If topIndex >= 0 AndAlso topIndex < Nodes.Count Then TopNode = Nodes(topIndex)
        End Sub

#Region " Check Events "
        Protected Overrides Sub OnBeforeCheck(ByVal e As TreeViewCancelEventArgs)
            ' Cancels only user checks on a ReadOnly tree; checks set by code while _binding is
            ' True go through.
            If [ReadOnly] AndAlso Not _binding Then e.Cancel = True
            MyBase.OnBeforeCheck(e)
        End Sub

        Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If Not _binding Then RaiseEvent SelectedValuesChanged(Me, EventArgs.Empty)
        End Sub
#End Region

#Region " Building "
        'One node per item, children from the group relation; nothing checked afterwards
        Private Sub Rebuild()
            ' Covers Nodes.Clear as well, so removing the old nodes sends no notices.
            _binding = True
            Nodes.Clear()
            ' A Nothing or non-enumerable source leaves the tree empty.
            If TypeOf _dataSource Is IEnumerable Then AddNodes(Nodes, _dataSource, _displayMember, _valueMember, _group)
            _binding = False
        End Sub

        Private Sub AddNodes(ByVal nodes As TreeNodeCollection, ByVal list As IEnumerable, ByVal display As String, ByVal value As String, ByVal grp As Group)
            For Each item As Object In list
                ' The key is the value member's text, which SelectedValues and BindData read back
                ' as Name; the node text is the display member's.
                Dim n As TreeNode = nodes.Add(Convert.ToString(GetMember(item, value)), Convert.ToString(GetMember(item, display)))
                ' The Group names the item property that holds the children, plus the members used
                ' for them; its own Group goes one level deeper.
                If grp IsNot Nothing AndAlso grp.RelationName <> "" Then
                    Dim children As IEnumerable = TryCast(GetMember(item, grp.RelationName), IEnumerable)
                    ' An item whose relation property is Nothing or not enumerable gets no
                    ' children.
                    If children IsNot Nothing Then AddNodes(n.Nodes, children, grp.DisplayMember, grp.ValueMember, grp.Group)
                End If
            Next
        End Sub

        'Property value of an item, or the item itself when no member is named
        Private Shared Function GetMember(ByVal item As Object, ByVal member As String) As Object
            ' With no member named, the item itself is used, so a list of plain strings works as
            ' values and text.
            If String.IsNullOrEmpty(member) Then Return item
            ' A member name that the item does not have makes the indexer return Nothing, and
            ' calling GetValue on it throws.
            Return TypeDescriptor.GetProperties(item)(member).GetValue(item)
        End Function

        ''' <summary>
        ''' Depth first: each node comes before its children, then its next sibling.
        ''' </summary>
        Private Shared Iterator Function AllNodes(ByVal nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
            For Each n As TreeNode In nodes
                Yield n
                For Each c As TreeNode In AllNodes(n.Nodes)
                    Yield c
                Next
            Next
        End Function
#End Region
    End Class

    'Child level of a WICTreeView
    Public Class Group
        Public Property RelationName As String
        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property Group As Group
    End Class
#End Region

#Region " WICExtender "
    'Per control settings: required labels and integer-only text boxes
    Public Class WICExtender
        Inherits Component

        ''' <summary>
        ''' One Settings entry per control; having an entry means the control's KeyPress handler is
        ''' attached.
        ''' </summary>
        Dim _settings As New Dictionary(Of System.Windows.Forms.Control, Settings)

        Private Class Settings
            ''' <summary>
            ''' New entries start at False, 0 and None, so a control accepts any key until its
            ''' ValueType is Int.
            ''' </summary>
            Public NeverResize, CanBeNegative As Boolean
            Public IntegerLength As Byte
            Public ValueType As AcceptedType
        End Class

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            ' Joining the container lets the form's components be disposed together.
            container.Add(Me)
        End Sub

        'Red while required
        Public Sub SetRequired(ByVal ctrl As System.Windows.Forms.Control, ByVal value As Boolean)
            ' Registers nothing and attaches no handler; it only sets the text colour.
            ctrl.ForeColor = If(value, Color.Red, Color.Black)
        End Sub

        Public Sub SetNeverResize(ByVal ctrl As System.Windows.Forms.Control, ByVal value As Boolean)
            Item(ctrl).NeverResize = value
        End Sub

        Public Sub SetCanBeNegative(ByVal ctrl As System.Windows.Forms.Control, ByVal value As Boolean)
            Item(ctrl).CanBeNegative = value
        End Sub

        Public Sub SetIntegerLength(ByVal ctrl As System.Windows.Forms.Control, ByVal value As Byte)
            Item(ctrl).IntegerLength = value
        End Sub

        Public Sub SetValueType(ByVal ctrl As System.Windows.Forms.Control, ByVal value As AcceptedType)
            Item(ctrl).ValueType = value
        End Sub

        'Drops the handlers and settings
        Public Sub CleanUp()
            ' Detaches the handler from every registered control. A later setter call registers
            ' the control again.
            For Each ctrl As System.Windows.Forms.Control In _settings.Keys
                RemoveHandler ctrl.KeyPress, AddressOf OnKeyPress
            Next
            _settings.Clear()
        End Sub

        'Settings of a control, created with its KeyPress handler on first use
        Private Function Item(ByVal ctrl As System.Windows.Forms.Control) As Settings
            ' The handler is added only when the entry is created, so each control gets it once
            ' however many setters run.
            If Not _settings.ContainsKey(ctrl) Then
                _settings(ctrl) = New Settings
                AddHandler ctrl.KeyPress, AddressOf OnKeyPress
            End If
            Return _settings(ctrl)
        End Function

        'Int text boxes take digits only, '-' when negative is allowed
        Private Sub OnKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            Dim s As Settings = _settings(sender)
            Dim txt As TextBox = TryCast(sender, TextBox)
            ' Control characters such as Backspace always pass, so editing keys keep working.
            If txt Is Nothing OrElse s.ValueType <> AcceptedType.Int OrElse Char.IsControl(e.KeyChar) Then Return
            ' With CanBeNegative, '-' is accepted at any position; without it, '-' is not a digit
            ' and is refused below.
            If e.KeyChar = "-"c AndAlso s.CanBeNegative Then Return
            ' Counts the digits left after the typed key replaces the selection. Text "1234" with
            ' "34" selected leaves 2 digits, so with IntegerLength 4 a digit is accepted; with
            ' nothing selected 4 >= 4 refuses it.
            Dim digits As Integer = txt.Text.Remove(txt.SelectionStart, txt.SelectionLength).Count(AddressOf Char.IsDigit)
            ' An IntegerLength of 0 sets no limit on the number of digits.
            e.Handled = Not Char.IsDigit(e.KeyChar) OrElse (s.IntegerLength > 0 AndAlso digits >= s.IntegerLength)
        End Sub
    End Class
#End Region

End Namespace
