' Stands in for the Foxtable host program: its data tables and their table views, done through
' System.Data. An empty cell reads as "" for text and 0 for numbers.
Imports System.Collections.Generic

Namespace Foxtable

    Public Enum DataRowState
        Detached = 1
        Unchanged = 2
        Added = 4
        Deleted = 8
        Modified = 16
    End Enum

    Public Class DataCol
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>A row of a data table.</summary>
    Public Class DataRow
        Friend ReadOnly Base As System.Data.DataRow

        Friend Sub New(ByVal row As System.Data.DataRow)
            Base = row
        End Sub

        Default Public Property Item(ByVal name As String) As Object
            Get
                Dim value As Object = Base(name)
                If Not IsDBNull(value) Then Return value
                Dim type As Type = Base.Table.Columns(name).DataType
                If type Is GetType(String) Then Return ""
                If type.IsPrimitive OrElse type Is GetType(Decimal) Then Return Convert.ChangeType(0, type)
                Return Nothing
            End Get
            Set(ByVal value As Object)
                If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "" AndAlso Base.Table.Columns(name).DataType IsNot GetType(String)) Then
                    Base(name) = DBNull.Value
                Else
                    Base(name) = value
                End If
            End Set
        End Property

        Public ReadOnly Property RowState As DataRowState
            Get
                Return CType(Base.RowState, DataRowState)
            End Get
        End Property

        Public Function IsNull(ByVal name As String) As Boolean
            Return Base.IsNull(name)
        End Function

        ''' <summary>Brings the row back to its last saved values; an added row goes away.</summary>
        Public Sub RejectChanges()
            Base.RejectChanges()
        End Sub

        Public Sub Delete()
            Base.Delete()
        End Sub

        ''' <summary>Commits the row and writes the data file.</summary>
        Public Sub Save()
            Base.AcceptChanges()
            WriteDataFile()
        End Sub
    End Class

    ''' <summary>A table's data, as loaded.</summary>
    Public Class DataTable
        Friend ReadOnly Base As System.Data.DataTable
        ''' <summary>Rows taken out of the loaded table with RemoveFor: still in the data file.</summary>
        Friend ReadOnly Unloaded As System.Data.DataTable
        Public Property AllowEdit As Boolean = True

        Friend Sub New(ByVal table As System.Data.DataTable)
            Base = table
            Unloaded = table.Clone()
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Base.TableName
            End Get
        End Property

        Public ReadOnly Property DataCols(ByVal name As String) As DataCol
            Get
                Return New DataCol(Base.Columns(name).ColumnName)
            End Get
        End Property

        Public ReadOnly Property DataRows As List(Of DataRow)
            Get
                Return Me.Select("")
            End Get
        End Property

        ''' <summary>The index-th row (in sort order) that the filter takes, or Nothing.</summary>
        Public Function Find(ByVal filter As String, Optional ByVal sort As String = "", Optional ByVal index As Integer = 0) As DataRow
            Dim rows() As System.Data.DataRow = Base.Select(filter, sort)
            If index < 0 OrElse index >= rows.Length Then Return Nothing
            Return New DataRow(rows(index))
        End Function

        Public Function [Select](ByVal filter As String, Optional ByVal sort As String = "") As List(Of DataRow)
            Dim result As New List(Of DataRow)
            For Each r As System.Data.DataRow In Base.Select(filter, sort)
                result.Add(New DataRow(r))
            Next
            Return result
        End Function

        ''' <summary>The distinct values of the column among the rows the filter takes, sorted.</summary>
        Public Function GetUniqueValues(Optional ByVal filter As String = "", Optional ByVal column As String = "") As List(Of String)
            Dim result As New List(Of String)
            For Each r As System.Data.DataRow In Base.Select(filter)
                Dim value As String = If(r.IsNull(column), "", r(column).ToString())
                If Not result.Contains(value) Then result.Add(value)
            Next
            result.Sort(StringComparer.Ordinal)
            Return result
        End Function

        Public Function GetComboListString(ByVal column As String, Optional ByVal filter As String = "", Optional ByVal sort As String = "") As String
            Return String.Join("|", GetUniqueValues(filter, column))
        End Function

        ''' <summary>Computes the aggregate over the rows the filter takes; an aggregate over no rows gives 0.</summary>
        Public Function Compute(ByVal expression As String, Optional ByVal filter As String = "") As Object
            Dim value As Object = Base.Compute(expression, filter)
            Return If(IsDBNull(value), 0, value)
        End Function

        Public Function AddNew() As DataRow
            Dim row As System.Data.DataRow = Base.NewRow()
            Base.Rows.Add(row)
            Return New DataRow(row)
        End Function

        ''' <summary>Takes the rows the filter takes out of the loaded table; the data file keeps them.</summary>
        Public Sub RemoveFor(ByVal filter As String)
            For Each r As System.Data.DataRow In Base.Select(filter)
                Unloaded.ImportRow(r)
                Base.Rows.Remove(r)
            Next
        End Sub

        ''' <summary>Commits the table and writes the data file.</summary>
        Public Sub Save()
            Base.AcceptChanges()
            WriteDataFile()
        End Sub
    End Class

    ''' <summary>A column of a table view.</summary>
    Public Class Col
        Public ReadOnly Property Name As String
        Public Property Visible As Boolean = True
        Public Property AllowEdit As Boolean = True

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class ColCollection
        Inherits System.Collections.ObjectModel.Collection(Of Col)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Col
            Get
                For Each c As Col In Me
                    If c.Name = name Then Return c
                Next
                Throw New ArgumentException("No column " & name)
            End Get
        End Property
    End Class

    ''' <summary>A row as a table view shows it.</summary>
    Public Class Row
        Private ReadOnly _table As Table
        Public ReadOnly Property DataRow As DataRow

        Friend Sub New(ByVal table As Table, ByVal row As System.Data.DataRow)
            _table = table
            DataRow = New DataRow(row)
        End Sub

        Default Public Property Item(ByVal name As String) As Object
            Get
                Return DataRow(name)
            End Get
            Set(ByVal value As Object)
                DataRow(name) = value
            End Set
        End Property

        Public Function IsNull(ByVal name As String) As Boolean
            Return DataRow.IsNull(name)
        End Function

        Public Sub Save()
            DataRow.Save()
        End Sub

        Public Sub Reject()
            DataRow.RejectChanges()
        End Sub

        Public Sub Delete()
            DataRow.Delete()
        End Sub

        ''' <summary>Adds a copy of the row to the table and makes it current.</summary>
        Public Sub Clone()
            Dim source As System.Data.DataRow = DataRow.Base
            Dim copy As System.Data.DataRow = source.Table.NewRow()
            For Each c As System.Data.DataColumn In source.Table.Columns
                If c.Expression = "" Then copy(c) = source(c)
            Next
            source.Table.Rows.Add(copy)
            _table.Show(copy)
        End Sub
    End Class

    ''' <summary>A table as the host shows it: a filtered view with a current row.</summary>
    Public Class Table
        Implements IEnumerable(Of Row)

        Private ReadOnly _parent As Table
        Private ReadOnly _relation As System.Data.DataRelation
        Private ReadOnly _added As New HashSet(Of System.Data.DataRow)
        Private _filter As String = ""
        Private _current As System.Data.DataRow

        Public ReadOnly Property Name As String
        Public ReadOnly Property DataTable As DataTable
        Public ReadOnly Property Cols As New ColCollection()
        Public Property Visible As Boolean = True
        ''' <summary>Host UI: the record grid's mode and the column sizing asked for (-1 before any).</summary>
        Public Property RecordGrid As Integer = -1
        Public Property AutoSizeMode As Integer = -1

        Friend Sub New(ByVal name As String, ByVal data As DataTable, ByVal parent As Table, ByVal relation As System.Data.DataRelation)
            Me.Name = name
            DataTable = data
            _parent = parent
            _relation = relation
            For Each c As System.Data.DataColumn In data.Base.Columns
                Cols.Add(New Col(c.ColumnName))
            Next
        End Sub

        Public Property AllowEdit As Boolean
            Get
                Return DataTable.AllowEdit
            End Get
            Set(ByVal value As Boolean)
                DataTable.AllowEdit = value
            End Set
        End Property

        ''' <summary>A row filter in DataView syntax; rows added through the view stay shown until it changes.</summary>
        Public Property Filter As String
            Get
                Return _filter
            End Get
            Set(ByVal value As String)
                _filter = If(value, "")
                _added.Clear()
            End Set
        End Property

        Private Function ViewRows() As List(Of System.Data.DataRow)
            Dim taken As New HashSet(Of System.Data.DataRow)(DataTable.Base.Select(_filter))
            Dim related As HashSet(Of System.Data.DataRow) = Nothing
            If _relation IsNot Nothing Then
                Dim parentRow As Row = _parent.Current
                related = New HashSet(Of System.Data.DataRow)
                If parentRow IsNot Nothing Then related.UnionWith(parentRow.DataRow.Base.GetChildRows(_relation))
            End If
            Dim result As New List(Of System.Data.DataRow)
            For Each r As System.Data.DataRow In DataTable.Base.Rows
                If r.RowState <> System.Data.DataRowState.Deleted AndAlso (taken.Contains(r) OrElse _added.Contains(r)) _
                    AndAlso (related Is Nothing OrElse related.Contains(r)) Then result.Add(r)
            Next
            Return result
        End Function

        Public ReadOnly Property Rows As List(Of Row)
            Get
                Dim result As New List(Of Row)
                For Each r As System.Data.DataRow In ViewRows()
                    result.Add(New Row(Me, r))
                Next
                Return result
            End Get
        End Property

        ''' <summary>The row's position in the view; -1 when it isn't shown.</summary>
        Public Function FindRow(ByVal row As DataRow) As Integer
            Return ViewRows().IndexOf(row.Base)
        End Function

        Public Function Count(Optional ByVal all As Boolean = False) As Integer
            Return ViewRows().Count
        End Function

        ''' <summary>0-based; a value outside the rows is ignored. A current row that left the view gives way to the first.</summary>
        Public Property Position As Integer
            Get
                Dim list As List(Of System.Data.DataRow) = ViewRows()
                If _current Is Nothing OrElse Not list.Contains(_current) Then _current = If(list.Count > 0, list(0), Nothing)
                Return If(_current Is Nothing, -1, list.IndexOf(_current))
            End Get
            Set(ByVal value As Integer)
                Dim list As List(Of System.Data.DataRow) = ViewRows()
                If value >= 0 AndAlso value < list.Count Then _current = list(value)
            End Set
        End Property

        Public ReadOnly Property Current As Row
            Get
                If Position < 0 Then Return Nothing
                Return New Row(Me, _current)
            End Get
        End Property

        Friend Sub Show(ByVal row As System.Data.DataRow)
            _added.Add(row)
            _current = row
        End Sub

        ''' <summary>Adds a row and moves to it.</summary>
        Public Sub AddNew()
            Show(DataTable.AddNew().Base)
        End Sub

        ''' <summary>Computes the aggregate over the rows the view's filter takes.</summary>
        Public Function Compute(ByVal expression As String) As Object
            Return DataTable.Compute(expression, _filter)
        End Function

        Public Sub OpenRecordGrid(Optional ByVal mode As Integer = 0)
            RecordGrid = mode
        End Sub

        Public Sub AutoSizeCols(Optional ByVal mode As Integer = 0)
            AutoSizeMode = mode
        End Sub

        ''' <summary>Host UI: nothing is drawn.</summary>
        Public Sub StopRedraw()
        End Sub

        Public Sub ResumeRedraw()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return Rows.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

End Namespace
