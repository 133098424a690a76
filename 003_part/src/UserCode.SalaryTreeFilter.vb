' Filters the 员工工资 grid from a double-clicked tree node whose path runs from department to
' employee name to pay period.
Option Compare Text
Imports Foxtable
Imports Foxtable.Com
Imports Foxtable.Sheet
Imports Foxtable.Print
Imports Foxtable.Import
Imports Foxtable.Data
Imports Foxtable.WinForm
Imports System.Drawing.Imaging
Imports System.Javascript

Partial Public Module UserCode
    Public Sub NodeMouseDoubleClick_b3799199(ByVal e As Foxtable.TreeViewEventArgs)
        '"e" 代表触发此事件的对象,有关 "e" 的更多信息请查看帮助文档。

        Dim Filter As String = ""
        MainTable = Tables("员工工资")
        Dim GridTable As Table = Tables("员工工资")
        ' FullPath joins ancestor texts with backslashes, so a level-2 path A\B\C yields s(0)=A,
        ' s(1)=B and s(2)=C, and the filter uses all three.
        Dim s As String() = e.Node.FullPath.Split("\")

        Select Case e.Node.Level
            Case 0
                Filter = "[部门] = '" & Replace(s(0), "'", "''") & "'"
            Case 1
                Filter = "[部门]  = '" & Replace(s(0), "'", "''") & "' And [员工姓名] = '" & Replace(s(1), "'", "''") & "'"
            Case 2
                Filter = "[部门]  = '" & Replace(s(0), "'", "''") & "' And [员工姓名] = '" & Replace(s(1), "'", "''") & "' And [帐期] = '" & s(2) & "'"
            Case Else
        End Select
        ' The load-all node overrides any level filter; deeper levels also leave the filter empty,
        ' which shows every row.
        If e.Node.Name = "加载全部记录" Then
            Filter = ""
        End If
        GridTable.Filter = Filter
        GridTable = Nothing
    End Sub
End Module
