' Stands in for the Foxtable host program's forms, which its form designer makes: a form of each name,
' and controls made on first use, of the type that their default name says, with what the project's
' form designs give them (a NavBar's pages, the column a control is bound to). Nothing is drawn.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Linq

Namespace Foxtable.WinForm

    Public Class FormCollection
        Implements IEnumerable(Of Form)

        Private ReadOnly _forms As New List(Of Form)
        Private ReadOnly _designs As XElement

        ''' <summary>The forms of the project's form designs (a &lt;forms&gt; element; Nothing for none).</summary>
        Friend Sub New(Optional ByVal designs As XElement = Nothing)
            _designs = designs
        End Sub

        ''' <summary>The form of that name; one object per name.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Form
            Get
                For Each f As Form In _forms
                    If f.Name = name Then Return f
                Next
                ' Any name gives a form here, made on first use. It takes the design of the same
                ' name, or keeps Design as Nothing when the designs have none. In the host, only
                ' the forms made in its form designer exist.
                Dim made As New Form(name)
                If _designs IsNot Nothing Then made.Design = _designs.Elements("form").FirstOrDefault(Function(d) d.@name = name)
                _forms.Add(made)
                Return made
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Form) Implements IEnumerable(Of Form).GetEnumerator
            Return New List(Of Form)(_forms).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Form
        Public ReadOnly Property Name As String
        Public ReadOnly Property Opened As Boolean
        Public ReadOnly Property Controls As ControlCollection
        Public Property ActiveControl As Control
        ''' <summary>The form's design (a &lt;form&gt; element), or Nothing.</summary>
        Friend Property Design As XElement

        Friend Sub New(ByVal name As String)
            Me.Name = name
            Controls = New ControlCollection(Me)
        End Sub

        ''' <summary>
        ''' The position arguments are ignored and nothing is shown here, since only Opened is set;
        ''' the host's Open displays the form window.
        ''' </summary>
        Public Sub Open(Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
            _Opened = True
        End Sub

        ''' <summary>Closes the form and drops its controls: the next use makes them afresh from the design.</summary>
        Public Sub Close()
            _Opened = False
            Controls.Clear()
        End Sub

        Public Function GernatePrintDoc() As PrintDoc
            Return New PrintDoc(Me)
        End Function
    End Class

    Public Class ControlCollection
        Implements IEnumerable(Of Control)

        Private ReadOnly _form As Form
        Private ReadOnly _controls As New List(Of Control)

        Friend Sub New(ByVal form As Form)
            _form = form
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As Control
            Get
                For Each c As Control In _controls
                    If c.Name = name Then Return c
                Next
                ' Any name gives a control here, made on first use and typed by its name's prefix.
                ' In the host, a form has just the controls its designer placed on it.
                Dim made As Control = Make(name)
                made.Name = name
                made.Form = _form
                Dim design As XElement = Nothing
                If _form.Design IsNot Nothing Then design = _form.Design.Elements("control").FirstOrDefault(Function(d) d.@name = name)
                If design IsNot Nothing Then
                    If design.@bind IsNot Nothing Then
                        made.BoundTable = design.@bind.Split("."c)(0)
                        made.BoundColumn = design.@bind.Split("."c)(1)
                    End If
                    If design.@pages IsNot Nothing Then
                        For Each caption As String In design.@pages.Split("|"c)
                            CType(made, NavBar).Pages.Add(New NavBarPage With {.ButtonText = caption})
                        Next
                    End If
                End If
                _controls.Add(made)
                Return made
            End Get
        End Property

        Friend Sub Clear()
            _controls.Clear()
        End Sub

        Private Shared Function Make(ByVal name As String) As Control
            If name.StartsWith("TextBox") Then Return New TextBox()
            If name.StartsWith("DropBox") Then Return New DropDownBox()
            If name.StartsWith("ComboBox") Then Return New ComboBox()
            If name.StartsWith("NumericComboBox") Then Return New NumericComboBox()
            If name.StartsWith("Label") Then Return New Label()
            If name.StartsWith("Button") Then Return New Button()
            If name.StartsWith("ListBox") Then Return New ListBox()
            If name.StartsWith("TreeView") Then Return New TreeView()
            If name.StartsWith("NavBar") Then Return New NavBar()
            If name.StartsWith("RadioButton") Then Return New RadioButton()
            If name.StartsWith("CheckBox") Then Return New CheckBox()
            If name.StartsWith("GroupBox") Then Return New GroupBox()
            If name.StartsWith("DateTimePicker") Then Return New DateTimePicker()
            If name.StartsWith("ProgressBar") Then Return New ProgressBar()
            If name.StartsWith("TabControl") Then Return New TabControl()
            Return New Control()
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Control) Implements IEnumerable(Of Control).GetEnumerator
            Return New List(Of Control)(_controls).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A control: its value, and its text as the value reads.</summary>
    Public Class Control
        Public Property Name As String
        Public Property Form As Form
        Public Property Enabled As Boolean = True
        ''' <summary>The table and column that the design binds the control to; Nothing when it is not bound.</summary>
        Friend Property BoundTable As String
        Friend Property BoundColumn As String
        Private _value As Object

        ''' <summary>A bound control's value is that column of its table's current row (Nothing with no current row).</summary>
        Public Property Value As Object
            Get
                If BoundTable Is Nothing Then Return _value
                Dim row As Row = Tables(BoundTable).Current
                Return If(row Is Nothing, Nothing, row(BoundColumn))
            End Get
            Set(ByVal v As Object)
                If BoundTable Is Nothing Then
                    _value = v
                    Return
                End If
                Dim row As Row = Tables(BoundTable).Current
                If row IsNot Nothing Then row(BoundColumn) = v
            End Set
        End Property

        Public Property Text As String
            Get
                Return If(Value Is Nothing, "", Value.ToString())
            End Get
            Set(ByVal v As String)
                Value = v
            End Set
        End Property

        ''' <summary>Gives the control the focus.</summary>
        Public Sub [Select]()
            Form.ActiveControl = Me
        End Sub
    End Class

    Public Class TextBox
        Inherits Control
    End Class

    Public Class DropDownBox
        Inherits Control
    End Class

    Public Class ComboBox
        Inherits Control
        Public Property ComboList As String = ""

        Public ReadOnly Property SelectedValue As Object
            Get
                Return Text
            End Get
        End Property
    End Class

    Public Class NumericComboBox
        Inherits Control
    End Class

    Public Class Label
        Inherits Control
    End Class

    Public Class Button
        Inherits Control
    End Class

    Public Class GroupBox
        Inherits Control
    End Class

    Public Class DateTimePicker
        Inherits Control
    End Class

    Public Class RadioButton
        Inherits Control
        Public Property Checked As Boolean
    End Class

    Public Class CheckBox
        Inherits Control
        Public Property Checked As Boolean
    End Class

    Public Class ProgressBar
        Inherits Control
        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
    End Class

    Public Class TabControl
        Inherits Control
        Public Property SelectedIndex As Integer
    End Class

    Public Class ListBox
        Inherits Control
        Public ReadOnly Property Items As New List(Of Object)
        Public Property SelectedIndex As Integer = -1

        ''' <summary>The selected item, or "" with none selected.</summary>
        Public ReadOnly Property SelectedValue As Object
            Get
                If SelectedIndex < 0 OrElse SelectedIndex >= Items.Count Then Return ""
                Return Items(SelectedIndex)
            End Get
        End Property
    End Class

    ''' <summary>A NavBar; the captions of its pages come from the form's design.</summary>
    Public Class NavBar
        Inherits Control
        Public ReadOnly Property Pages As New List(Of NavBarPage)
        Public Property SelectedIndex As Integer

        Public ReadOnly Property SelectedPage As NavBarPage
            Get
                If SelectedIndex < 0 OrElse SelectedIndex >= Pages.Count Then Return Nothing
                Return Pages(SelectedIndex)
            End Get
        End Property
    End Class

    Public Class NavBarPage
        Public Property ButtonText As String = ""
    End Class

    Public Class TreeView
        Inherits Control
        Public ReadOnly Property Nodes As New TreeNodeCollection(Nothing)

        ''' <summary>One level per column (empty names ignored), each node a distinct value.</summary>
        Public Sub BuildTree(ByVal table As String, ByVal columns As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "")
            Dim names As New List(Of String)
            For Each c As String In columns.Split("|"c)
                If c <> "" Then names.Add(c)
            Next
            If sort = "" Then sort = String.Join(",", names.ConvertAll(Function(c) "[" & c & "]"))
            For Each r As DataRow In DataTables(table).Select(filter, sort)
                Dim level As TreeNodeCollection = Nodes
                For Each c As String In names
                    Dim text As String = r(c).ToString()
                    Dim node As TreeNode = level.Find(text)
                    If node Is Nothing Then node = level.Add(text)
                    level = node.Nodes
                Next
            Next
        End Sub

        ''' <summary>Host UI: nothing is drawn.</summary>
        Public Sub ExpandAll()
        End Sub
    End Class

    Public Class TreeNodeCollection
        Private ReadOnly _owner As TreeNode
        Private ReadOnly _nodes As New List(Of TreeNode)

        Friend Sub New(ByVal owner As TreeNode)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As TreeNode
            Get
                Return _nodes(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _nodes.Count
            End Get
        End Property

        Public Function Add(ByVal text As String) As TreeNode
            Return Insert(text, text, _nodes.Count)
        End Function

        Public Function Add(ByVal name As String, ByVal text As String) As TreeNode
            Return Insert(name, text, _nodes.Count)
        End Function

        Public Function Insert(ByVal name As String, ByVal text As String, ByVal index As Integer) As TreeNode
            Dim node As New TreeNode(name, text, _owner)
            _nodes.Insert(index, node)
            Return node
        End Function

        Public Sub Clear()
            _nodes.Clear()
        End Sub

        Friend Function Find(ByVal text As String) As TreeNode
            Return _nodes.Find(Function(n) n.Text = text)
        End Function
    End Class

    Public Class TreeNode
        Public Property Name As String
        Public Property Text As String
        Public ReadOnly Property Parent As TreeNode
        Public ReadOnly Property Nodes As TreeNodeCollection

        Friend Sub New(ByVal name As String, ByVal text As String, ByVal parent As TreeNode)
            Me.Name = name
            Me.Text = text
            Me.Parent = parent
            Nodes = New TreeNodeCollection(Me)
        End Sub

        ''' <summary>0 at the top.</summary>
        Public ReadOnly Property Level As Integer
            Get
                Return If(Parent Is Nothing, 0, Parent.Level + 1)
            End Get
        End Property

        ''' <summary>The texts from the top, joined with "\".</summary>
        Public ReadOnly Property FullPath As String
            Get
                Return If(Parent Is Nothing, Text, Parent.FullPath & "\" & Text)
            End Get
        End Property
    End Class

End Namespace
