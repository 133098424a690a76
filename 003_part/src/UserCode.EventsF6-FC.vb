' Event handlers for Foxtable forms that filter the 出入库汇总 table from a tree node or a search box,
' rebuild an employee tree from a search, and step the 库存 table to its next row. Both filter
' handlers write the resulting row count into a TextBox3 status line. The node handler treats a
' node named 加载全部记录 as "clear the filter", and the tree rebuild inserts such a node at the top.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util.Win
Imports System.Web
Imports Foxtable.WinForm
Partial Public Module UserCode


    Public Sub NodeMouseDoubleClick_f6b42629(ByVal e As Foxtable.TreeViewEventArgs) '请勿修改或删除本行
        Dim form = e.Form
        Dim form导航 = Global.Foxtable.GlobalProperties.Forms("导航")
        Dim tb条数 As TextBox = form导航.Controls("TextBox3")
        Dim rdbMerchant As RadioButton = form.Controls("RadioButton4")
        Dim rdbOperator As RadioButton = form.Controls("RadioButton5")
        Dim filter_ As String = ""
        GlobalProperties.MainTable = GlobalProperties.Tables("出入库汇总")
        Dim tb出入库汇总 As Table = GlobalProperties.Tables("出入库汇总")
        ' FullPath split on backslashes gives one entry per level, e.g. "A\B" gives nodepath(1) =
        ' "B" for a level-1 node.
        Dim nodepath = e.Node.FullPath.Split("\"c)
        If rdbMerchant.Checked Then
            Select Case e.Node.Level
                Case 0
                Case 1
                    filter_ = "[商家名称]  = '" & nodepath(1).Replace("'", "''") & "'"
            End Select
        End If
        ' Both radio checks run independently; operator mode filters level-0 nodes to documents
        ' starting with RK or ZJ.
        If rdbOperator.Checked Then
            Select Case e.Node.Level
                Case 0
                    filter_ = "[操作员] = '" & nodepath(0).Replace("'", "''") & "' AND ([出入库单] Like 'RK*'  or [出入库单] Like 'ZJ*')  "
            End Select
        End If
        ' Checked last so it overrides any filter built above.
        If e.Node.Name = "加载全部记录" Then
            filter_ = ""
        End If
        tb出入库汇总.Filter = filter_
        tb条数.Value = "本次查询表中共有" & tb出入库汇总.Rows.Count & "条记录"
        tb出入库汇总 = Nothing
    End Sub

    Public Sub Click_f733d028(ByVal e As Foxtable.ControlEventArgs) '请勿修改或删除本行

        Dim tx查询 As String = e.Form.Controls("TextBox9").Text
        Dim tb出入库汇总 As Table = GlobalProperties.Tables("出入库汇总")
        If tx查询 = "" Then
            tb出入库汇总.Filter = ""
        Else
            ' Quotes are doubled for the filter literal and wrapped in * for a substring Like,
            ' e.g. ab'c becomes '*ab''c*'.
            tx查询 = "'*" & tx查询.Replace("'", "''") & "*'"
            tb出入库汇总.Filter = "商家编码 Like " & tx查询 & " Or 商家名称 Like " & tx查询 & " Or 操作员 Like " & tx查询 & " Or 出入库单 Like " & tx查询
        End If
        Dim tb条数 As TextBox = e.Form.Controls("TextBox3")
        tb条数.Value = "本次查询表中共有" & tb出入库汇总.Rows.Count & "条记录"
    End Sub

    Public Sub Click_f812b70f(ByVal e As Foxtable.ControlEventArgs) '请勿修改或删除本行
        Dim tx查询 As String = e.Form.Controls("TextBox1").Text
        Dim tr导航 As TreeView = e.Form.Controls("TreeView1")
        tr导航.Nodes.Clear()
        Dim filter_ As String
        If tx查询 = "" Then
            filter_ = ""
        Else
            tx查询 = "'*" & tx查询.Replace("'", "''") & "*'"
            filter_ = "员工编号 Like " & tx查询 & " Or 姓名 Like " & tx查询 & " Or 身份证 Like " & tx查询 & " Or 班组 Like " & tx查询 & " Or 计薪方式 Like " & tx查询 '员工编号,姓名,身份证, 班组,计薪方式
        End If
        ' An empty filter selects every employee, sorted by name.
        Dim selRows = GlobalProperties.DataTables("员工资料").Select(filter_, "姓名 ASC")
        tr导航.Nodes.Add("临时检索", "临时检索")
        For Each selRow As DataRow In selRows
            tr导航.Nodes.Add(selRow("姓名") & "|" & selRow("员工编号"), selRow("姓名") & "|" & selRow("员工编号"))

        Next
        ' Inserted at index 0 after the loop, so it sits above 临时检索.
        tr导航.Nodes.Insert("加载全部记录", "加载全部记录", 0)
    End Sub


    Public Sub Click_fc876333(ByVal e As Foxtable.ControlEventArgs) '请勿修改或删除本行
        Dim oTable As Table
        oTable = GlobalProperties.Tables("库存")
        ' Moves only when the current row has no pending edits; otherwise it shows a warning.
        If oTable.Current.DataRow.RowState = DataRowState.Unchanged Then
            ' Position is zero-based, so Count - 1 is the last row.
            If oTable.Position >= oTable.Rows.Count - 1 Then
                MessageBox.Show("已经移动到最底部! ")
                Exit Sub
            End If
            oTable.Position += 1
        Else
            MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
        End If
        oTable = Nothing


    End Sub

End Module
