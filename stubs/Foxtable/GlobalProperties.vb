' Stands in for the Foxtable host program: the project's tables, forms, user and functions, and the
' opening of a project from its folder (its data file is a DataSet XML file with its schema inline,
' its form designs a small XML file beside it).
Imports System.Collections.Generic
Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

Namespace Foxtable

    Public Module GlobalProperties
        ''' <summary>The project's data file, in the project's folder.</summary>
        Public Const DataFileName As String = "data.xml"
        ''' <summary>The project's form designs, beside the data file.</summary>
        Public Const DesignFileName As String = "forms.xml"
        ''' <summary>The assembly that holds the project's functions (A&lt;name&gt;).</summary>
        Public Const FunctionsAssembly As String = "Part005"

        Private _dataSet As System.Data.DataSet
        Private _dataTables As DataTableCollection
        Private _tables As TableCollection
        Private _forms As New WinForm.FormCollection()
        Private ReadOnly _functions As New ProjectFunctions()

        Public Property ProjectPath As String = ""
        Public Property MainTable As Table
        Public Property TableCaptionVisible As Boolean = True
        Public Property User As New ProjectUser()

        Public ReadOnly Property DataTables As DataTableCollection
            Get
                Return _dataTables
            End Get
        End Property

        Public ReadOnly Property Tables As TableCollection
            Get
                Return _tables
            End Get
        End Property

        Public ReadOnly Property Forms As WinForm.FormCollection
            Get
                Return _forms
            End Get
        End Property

        Public ReadOnly Property Functions As ProjectFunctions
            Get
                Return _functions
            End Get
        End Property

        ''' <summary>Opens the project in the folder: reads its data file and form designs, with no form open.</summary>
        Public Sub OpenProject(ByVal folder As String)
            ProjectPath = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            _dataSet = New System.Data.DataSet()
            _dataSet.ReadXml(ProjectPath & DataFileName, System.Data.XmlReadMode.ReadSchema)
            _dataSet.AcceptChanges()
            _dataTables = New DataTableCollection(_dataSet)
            _tables = New TableCollection(_dataSet)
            _forms = New WinForm.FormCollection(XDocument.Load(ProjectPath & DesignFileName).Root)
            MainTable = Nothing
            TableCaptionVisible = True
            User = New ProjectUser()
        End Sub

        ''' <summary>Writes the saved state of every table back to the data file.</summary>
        Friend Sub WriteDataFile()
            Dim copy As System.Data.DataSet = _dataSet.Copy()
            For Each t As DataTable In _dataTables.All
                For Each r As System.Data.DataRow In t.Unloaded.Rows
                    copy.Tables(t.Name).ImportRow(r)
                Next
            Next
            copy.RejectChanges()
            copy.WriteXml(ProjectPath & DataFileName, System.Data.XmlWriteMode.WriteSchema)
        End Sub
    End Module

    ''' <summary>The signed-in user; the host side sets it.</summary>
    Public Class ProjectUser
        Public Property Name As String = ""
        Public Property Type As Integer
    End Class

    ''' <summary>Runs the project's functions: the function name is the method A&lt;name&gt; of UserCode.</summary>
    Public Class ProjectFunctions
        Public Function Execute(ByVal name As String, ByVal ParamArray args() As Object) As Object
            Dim method As MethodInfo = Find(name)
            If method Is Nothing Then
                Assembly.Load(FunctionsAssembly)
                method = Find(name)
            End If
            If method Is Nothing Then Throw New MissingMethodException("UserCode", "A" & name)
            Return method.Invoke(Nothing, New Object() {args})
        End Function

        Private Shared Function Find(ByVal name As String) As MethodInfo
            For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies()
                Dim code As Type = asm.GetType("UserCode", False)
                If code IsNot Nothing AndAlso code.GetMethod("A" & name) IsNot Nothing Then Return code.GetMethod("A" & name)
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>The host's ribbon status bar.</summary>
    Public NotInheritable Class RibbonMenu
        Public Shared ReadOnly Property StatusBar As New RibbonStatusBar()
    End Class

    Public Class RibbonStatusBar
        Public Property Message1 As String = ""
    End Class

    ''' <summary>A form's print document; Preview writes the form's name and its controls' texts to standard output.</summary>
    Public Class PrintDoc
        Private ReadOnly _form As WinForm.Form

        Friend Sub New(ByVal form As WinForm.Form)
            _form = form
        End Sub

        Public Sub Preview()
            Console.WriteLine(_form.Name)
            For Each c As WinForm.Control In _form.Controls
                Console.WriteLine(c.Name & ": " & c.Text)
            Next
        End Sub
    End Class

    Public Class TableCollection
        Private ReadOnly _dataSet As System.Data.DataSet
        Private ReadOnly _tables As New Dictionary(Of String, Table)

        Friend Sub New(ByVal dataSet As System.Data.DataSet)
            _dataSet = dataSet
        End Sub

        ''' <summary>Tables("X") is the view of the data table X; Tables("A.B") shows the B rows related to A's current row.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Table
            Get
                If Not _tables.ContainsKey(name) Then
                    Dim parts() As String = name.Split("."c)
                    If parts.Length = 1 Then
                        _tables(name) = New Table(name, DataTables(name), Nothing, Nothing)
                    Else
                        Dim relation As System.Data.DataRelation = Nothing
                        For Each r As System.Data.DataRelation In _dataSet.Relations
                            If r.ParentTable.TableName = parts(0) AndAlso r.ChildTable.TableName = parts(1) Then relation = r
                        Next
                        If relation Is Nothing Then Throw New ArgumentException("No relation " & name)
                        _tables(name) = New Table(name, DataTables(parts(1)), Item(parts(0)), relation)
                    End If
                End If
                Return _tables(name)
            End Get
        End Property
    End Class

    Public Class DataTableCollection
        Private ReadOnly _tables As New Dictionary(Of String, DataTable)

        Friend Sub New(ByVal dataSet As System.Data.DataSet)
            For Each t As System.Data.DataTable In dataSet.Tables
                _tables(t.TableName) = New DataTable(t)
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal name As String) As DataTable
            Get
                If Not _tables.ContainsKey(name) Then Throw New ArgumentException("No table " & name)
                Return _tables(name)
            End Get
        End Property

        Friend ReadOnly Property All As IEnumerable(Of DataTable)
            Get
                Return _tables.Values
            End Get
        End Property
    End Class

End Namespace
