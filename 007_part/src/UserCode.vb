' Table event handlers: a change to 金额 refreshes TextBox6 on the open 输入出入库单 form, rows whose 状态
' is 删除 get the 删除标记 style, every edit is cancelled, and a double-click either links a row or
' opens 打印出入库单.
Option Compare Text
Imports System
Imports Foxtable
Imports Foxtable.Utilities
Imports System.Data.SqlClient
Imports Foxtable.Lib
Imports Foxtable.WinForm
Imports System.Web

Public Module UserCode
    Public Sub DataColChanging(ByVal e As DataColEventArgs)
    End Sub
    Public Sub DataColChanged(ByVal e As DataColEventArgs)
        If e.DataCol.Name = "金额" Then
            If GlobalProperties.Forms("输入出入库单").Opened Then
                Dim TextBox6 As TextBox = GlobalProperties.Forms("输入出入库单").Controls("TextBox6")
                ' Reads the current 出入库汇总 row rather than e.Row, so the text follows that table's
                ' selection.
                TextBox6.Value = ChineseFunctions.CUMoney(GlobalProperties.Tables("出入库汇总").Current("金额"))
            End If
        End If

    End Sub
    Public Sub DrawCell(ByVal e As DrawCellEventArgs)
        If e.Row("状态") = "删除" Then
            e.Style = "删除标记"
        End If
    End Sub
    Public Sub PrepareEdit(ByVal e As RowColEventArgs)
        ' Cancelling unconditionally makes every cell read-only.
        e.Cancel = True
    End Sub
    Public Sub PositionChanged(ByVal e As TableEventArgs)
    End Sub
    Public Sub DoubleClick(ByVal e As RowColEventArgs)
        If GlobalProperties.Forms("关联工单").Opened Then
            Dim r = e.Row
            Dim r2 = GlobalProperties.Tables("往来帐").Current
            ' Copies this row's 出入库单 into the current 往来帐 row, then closes the picking form.
            r2("关联工单") = r("出入库单")
            GlobalProperties.Forms("关联工单").Close()
        Else
            GlobalProperties.Forms("打印出入库单").Open()
        End If
    End Sub

End Module
