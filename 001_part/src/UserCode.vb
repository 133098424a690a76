' Foxtable event handlers for the 工价标准 grid keep each 工件 and 工序 pair unique, block typing in the
' grid, and open the 工件标准维护 form on double-click. Option Compare Text makes the string comparisons
' here ignore case.
Option Compare Text
Imports Foxtable

Public Module UserCode

    ''' <summary>
    ''' 数据列内容即将发生改变时发生
    ''' </summary>
    ''' <param name="e">参数</param>
    Public Sub DataColChanging(ByVal e As DataColEventArgs)
        ' The other half of the pair is read from the grid's current row, which is taken to be the
        ' row being edited.
        Dim Row As Row = Tables("工价标准").Current
        If e.DataCol.Name = "工件" Then
            ' If either value is empty there is no pair yet, so no check is made.
            If Row("工序") = "" Or e.NewValue = "" Then Exit Sub
            ' Single quotes are doubled to keep the value inside the filter literal, so A'B
            ' becomes 工件= 'A''B'.
            Dim duplicate As DataRow = DataTables("工价标准").Find("工件= '" & Replace(e.NewValue & "", "'", "''") & "' And 工序='" & Replace(Row("工序") & "", "'", "''") & "'", "", 0)
            If duplicate IsNot Nothing Then
                MessageBox.Show("输入的工序工件重复!" & "|" & Row("工序") & "-" & e.NewValue)
                ' Cancelling keeps the column's old value.
                e.Cancel = True
                Exit Sub
            End If
        End If

        If e.DataCol.Name = "工序" Then
            If Row("工件") = "" Or e.NewValue = "" Then Exit Sub
            Dim duplicate As DataRow = DataTables("工价标准").Find("工序= '" & Replace(e.NewValue & "", "'", "''") & "' And 工件='" & Replace(Row("工件") & "", "'", "''") & "'", "", 0)
            If duplicate IsNot Nothing Then
                MessageBox.Show("输入的工序工件重复!" & "|" & e.NewValue & "-" & Row("工件"))
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' 在网格行即将全部进入编辑状态(如填入了第一个字符)时发生
    ''' </summary>
    ''' <param name="e">参数</param>
    Public Sub PrepareEdit(ByVal e As RowColEventArgs)
        ' Cancels every in-grid edit.
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' 在网格中双击时发生(请先取消控件的ReadOnly属性)
    ''' </summary>
    ''' <param name="e">参数</param>
    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        Forms("工件标准维护").Open(Integer.MaxValue, Integer.MaxValue)
    End Sub

End Module
