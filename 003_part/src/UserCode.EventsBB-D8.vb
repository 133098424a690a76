' Event handlers for Foxtable forms share tables, forms and current rows through GlobalProperties.
' They search inventory, movement summaries and ledgers with wildcard filters, and build grouping
' trees. Other handlers step through records, confirm deletes or discarding unsaved rows, and fill
' and validate wage rows before saving. Tree builders insert a "加载全部记录" node at index 0, and the
' double-click handler uses that node's name to clear its filter. Option Compare Text makes every
' string comparison here, such as the empty checks and the Select Case on "计件"/"计时", ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Entity
Imports System.Windows.Forms
Imports System.Collections.Generic
Partial Public Module UserCode
    Public Sub Click_d05092d9(ByVal e As Foxtable.ControlEventArgs) '仓库选择
        Dim combo As WinForm.ComboBox = e.Form.Controls("ComboBox3")
        Dim val As String = combo.Text
        Dim rangeStr As String
        If val = "" Then
            rangeStr = ""
        Else
            ' Wraps the text in * wildcards and doubles single quotes so it stays one literal,
            ' e.g. input O'K becomes '*O''K*', which matches any of the five columns containing
            ' O'K.
            val = "'*" & val.Replace("'", "''") & "*'"
            rangeStr = "货品编码 Like " & val & " Or 货品名称 Like " & val & " Or 规格型号 Like " & val & " Or 存放仓库 Like " & val & " Or 货品类型 Like " & val
        End If
        ' An empty filter makes Select return every inventory row, so a blank box lists all goods
        ' sorted by name.
        Dim ret As List(Of DataRow) = GlobalProperties.DataTables("库存").Select(rangeStr, "货品名称 ASC")
        Dim comboStr As String = ""
        For Each dr As DataRow In ret
            ' Each item is "name/code" followed by a pipe, because ComboList separates its choices
            ' with |.
            comboStr &= dr("货品名称") & "/" & dr("货品编码") & "|"
        Next
        combo.ComboList = comboStr
    End Sub
    Public Sub Click_be061493(ByVal e As Foxtable.ControlEventArgs) '上一个记录按钮单击事件
        Dim t As Foxtable.Table = GlobalProperties.Tables("出入库汇总")
        t.Position -= 1
        t = Nothing
    End Sub

    Public Sub Click_d0d4f83a(ByVal e As Foxtable.ControlEventArgs) '根据记录进行检索
        Dim searchStr As String = e.Form.Controls("TextBox7").Text
        Dim t As Table = GlobalProperties.Tables("出入库汇总")
        If searchStr = "" Then
            t.Filter = ""
        Else
            ' Uses the same quoting as the inventory search, so a quote in the search text cannot
            ' end the Like literal early.
            searchStr = "'*" & searchStr.Replace("'", "''") & "*'"
            t.Filter = "商家编码 Like " & searchStr & " Or 商家名称 Like " & searchStr & " Or 操作员 Like " & searchStr & " Or 出入库单 Like " & searchStr
        End If
        Dim tb As WinForm.TextBox = e.Form.Controls("TextBox3")
        ' The count is taken after the filter is set, so it reports the rows that match this
        ' search.
        tb.Value = "本次查询表中共有" & t.Rows.Count & "条记录"
    End Sub

    Public Sub Click_d80cd1c7(ByVal e As Foxtable.ControlEventArgs) '刷新按钮
        Dim tree As WinForm.TreeView = GlobalProperties.Forms("导航").Controls("TreeView3")
        ' Makes the summary table the main table and opens its record grid before the navigation
        ' tree is rebuilt from it.
        GlobalProperties.MainTable = GlobalProperties.Tables("出入库汇总")
        GlobalProperties.Tables("出入库汇总").OpenRecordGrid(0)
        tree.Nodes.Clear()
        ' Groups the summary rows by 操作员 into a fresh tree. The "load all" node is inserted
        ' afterwards at index 0 so it appears first.
        tree.BuildTree("出入库汇总", "操作员", "", "")
        tree.Nodes.Insert("加载全部记录", "加载全部记录", 0)
    End Sub
    Public Sub Click_d7586933(ByVal e As Foxtable.ControlEventArgs) '删除按钮单击事件
        Dim m As DialogResult
        m = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If m = DialogResult.Yes Then
            ' Deletes the current inventory row only after an explicit Yes; closing the dialog or
            ' choosing No leaves it.
            GlobalProperties.Tables("库存").Current.Delete()
        End If
    End Sub
    Public Sub Click_c8e9ecff(ByVal e As Foxtable.ControlEventArgs) '取消按钮
        e.Form.Close()
    End Sub

    Public Sub Click_cc960a69(ByVal e As Foxtable.ControlEventArgs) '打印按钮
        Dim doc As Foxtable.PrintDoc = e.Form.GernatePrintDoc()
        doc.Preview()

    End Sub

    Public Sub Click_c112b9dc(ByVal e As Foxtable.ControlEventArgs) '取消
        ' Deletes the current detail row only when the count is above 1, so with a count of 1 the
        ' cancel just closes the form.
        If GlobalProperties.Tables("出入库汇总.出入库明细").Count(False) > 1 Then
            GlobalProperties.Tables("出入库明细").Current.Delete()
        End If
        e.Form.Close()
    End Sub

    Public Sub AfterLoad_b8ad0f87(ByVal e As Foxtable.FormEventArgs) '窗体加载事件
        Dim tree As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' Builds two top-level groups, warehouses then goods types. Each gets one child per
        ' distinct non-blank value and one grandchild per inventory row formatted as
        ' name|code|spec.
        Dim node As WinForm.TreeNode = tree.Nodes.Add("存放仓库", "存放仓库")
        Dim nodeIndex As Integer = 0
        Dim dataArray As List(Of String) = GlobalProperties.DataTables("库存").GetUniqueValues("", "存放仓库")
        For Each val As String In dataArray
            If val.Length > 0 Then
                node.Nodes.Add(val)
                ' nodeIndex counts only the values actually added, so it points at the child just
                ' created; with values "A", "", "B", A is child 0 and B child 1 because the blank
                ' is skipped without incrementing.
                node = node.Nodes(nodeIndex)
                '加载子节点
                Dim datas As List(Of DataRow) = GlobalProperties.DataTables("库存").Select("存放仓库='" & val & "'", "存放仓库 ASC")
                For Each dr As DataRow In datas
                    node.Nodes.Add(dr("货品名称") & "|" & dr("货品编码") & "|" & dr("规格型号"))
                Next
                nodeIndex += 1
                ' Returns to the warehouse group, which is still Nodes(0) because the "load all"
                ' node is inserted only at the end.
                node = tree.Nodes(0)
            End If
        Next
        nodeIndex = 0
        node = tree.Nodes.Add("货品类型", "货品类型")
        dataArray = GlobalProperties.DataTables("库存").GetUniqueValues("", "货品类型")
        For Each val As String In dataArray
            If val.Length > 0 Then
                node.Nodes.Add(val)
                node = node.Nodes(nodeIndex)
                Dim datas As List(Of DataRow) = GlobalProperties.DataTables("库存").Select("货品类型='" & val & "'", "货品类型 ASC")
                For Each dr As DataRow In datas
                    node.Nodes.Add(dr("货品名称") & "|" & dr("货品编码") & "|" & dr("规格型号"))
                Next
                nodeIndex += 1
                ' Returns to the goods-type group, which is Nodes(1) while building.
                node = tree.Nodes(1)
            End If
        Next
        ' Inserted last because inserting at index 0 earlier would shift the groups and break the
        ' Nodes(0)/Nodes(1) lookups above.
        tree.Nodes.Insert("加载全部记录", "加载全部记录", 0)
    End Sub

    Public Sub Click_cdb3f99b(ByVal e As Foxtable.ControlEventArgs) '下一记录按钮
        Dim t As Foxtable.Table = GlobalProperties.Tables("出入库汇总")
        ' With no current row there is nothing to step from, so the handler stops.
        If t.Current Is Nothing Then Exit Sub
        ' Position is zero-based, so with 5 rows the last index is 4; at 4 the user gets a message
        ' instead of a move.
        If t.Position >= t.Rows.Count - 1 Then
            MessageBox.Show("已经移动到最底部! ")

        Else
            t.Position += 1

        End If
        t = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the tree from the partner table: one group by 地区分类, one labelled 商家分类 but grouped
    ''' on the 商家类别 column. Leaves are "name|code".
    ''' </summary>
    Public Sub Click_c7493692(ByVal e As Foxtable.ControlEventArgs) '加载全部事件
        Dim tree As WinForm.TreeView = e.Form.Controls("TreeView1")
        tree.Nodes.Clear()
        Dim node As WinForm.TreeNode = tree.Nodes.Add("地区分类", "地区分类")
        Dim nodeIndex As Integer = 0
        Dim dataArray As List(Of String) = GlobalProperties.DataTables("往来企业").GetUniqueValues("", "地区分类")
        For Each val As String In dataArray
            ' Unlike the inventory tree, blank values are not skipped here, so each distinct
            ' value, blank included, gets a child.
            node.Nodes.Add(val)
            node = node.Nodes(nodeIndex)
            '加载子节点

            Dim datas As List(Of DataRow) = GlobalProperties.DataTables("往来企业").Select("地区分类='" & val & "'", "地区分类 ASC")
            For Each dr As DataRow In datas
                node.Nodes.Add(dr("商家名称") & "|" & dr("商家编码"))
            Next
            nodeIndex += 1
            node = tree.Nodes(0)
        Next
        nodeIndex = 0
        node = tree.Nodes.Add("商家分类", "商家分类")
        dataArray = GlobalProperties.DataTables("往来企业").GetUniqueValues("", "商家类别")
        For Each val As String In dataArray
            node.Nodes.Add(val)
            node = node.Nodes(nodeIndex)
            Dim datas As List(Of DataRow) = GlobalProperties.DataTables("往来企业").Select("商家类别='" & val & "'", "商家类别 ASC")
            For Each dr As DataRow In datas
                node.Nodes.Add(dr("商家名称") & "|" & dr("商家编码"))
            Next
            nodeIndex += 1
            node = tree.Nodes(1)
        Next
        tree.Nodes.Insert("加载全部记录", "加载全部记录", 0)
    End Sub

    Public Sub Click_c2e4425c(ByVal e As Foxtable.ControlEventArgs) '根据记录进行检索
        Dim searchStr As String = e.Form.Controls("TextBox1").Text
        Dim tree As WinForm.TreeView = e.Form.Controls("TreeView1")
        ' Search results replace the whole tree. "临时检索" and each match become top-level siblings
        ' whose name and text are both "name|code".
        tree.Nodes.Clear()
        Dim rangeStr As String
        If searchStr = "" Then
            rangeStr = ""
        Else
            searchStr = "'*" & searchStr.Replace("'", "''") & "*'"
            rangeStr = "货品编码 Like " & searchStr & " Or 货品名称 Like " & searchStr & " Or 货品类型 Like " & searchStr & " Or 存放仓库 Like " & searchStr & " Or 规格型号 Like " & searchStr
        End If
        Dim ret As List(Of DataRow) = GlobalProperties.DataTables("库存").Select(rangeStr, "货品名称 ASC")
        tree.Nodes.Add("临时检索", "临时检索")
        For Each dr As DataRow In ret
            tree.Nodes.Add(dr("货品名称") & "|" & dr("货品编码"), dr("货品名称") & "|" & dr("货品编码"))
        Next
    End Sub

    '计件，计时发生更变时
    Public Sub ValueChanged_bbc50000(ByVal e As Foxtable.ControlEventArgs)
        Dim text2 As WinForm.TextBox = e.Form.Controls("TextBox2")
        Dim Label4 As WinForm.Label = e.Form.Controls("Label4")
        Dim Label5 As WinForm.Label = e.Form.Controls("Label5")
        Dim Label6 As WinForm.Label = e.Form.Controls("Label6")
        Dim text1 As WinForm.TextBox = e.Form.Controls("TextBox1")
        Dim Label9 As WinForm.Label = e.Form.Controls("Label9")
        Dim combo1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")
        Dim combo2 As WinForm.ComboBox = e.Form.Controls("ComboBox2")
        ' Both combos are re-enabled on every change, so switching back from 计时 to 计件 undoes the
        ' lock; any other text only re-enables them and leaves the labels unchanged.
        combo1.Enabled = True
        combo2.Enabled = True
        Select Case text2.Value
            Case "计件"
                Label4.Text = "工件:"
                Label5.Text = "工序:"
                Label6.Text = "工价:"
                Label9.Text = "数量:"
            Case "计时"
                Label4.Text = ""
                Label5.Text = ""
                Label6.Text = "小时工资:"
                ' Hourly mode writes "计时" into both 工件 and 工序 of the current wage row and disables
                ' their combos, since no piece rate applies.
                Dim row As Row = GlobalProperties.Tables("员工薪资数据").Current
                row("工件") = "计时"
                row("工序") = "计时"
                combo1.Enabled = False
                combo2.Enabled = False
                Label9.Text = "工时:"
                ' Looks up the employee whose 员工编号 equals TextBox1. When none is found, 工价 keeps
                ' whatever value it had.
                Dim emp As DataRow = GlobalProperties.DataTables("员工资料").Find("员工编号 = '" & text1.Value & "'", "", 0)
                If Not emp Is Nothing Then
                    row("工价") = emp("薪资")
                End If
        End Select
    End Sub
    '发生选入时更新工价
    Public Sub ValueChanged_bcb5a01f(ByVal e As Foxtable.ControlEventArgs)
        Dim row As Row = GlobalProperties.Tables("员工薪资数据").Current
        Dim combo1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")
        Dim combo2 As WinForm.ComboBox = e.Form.Controls("ComboBox2")
        ' Both combos must have a selection; otherwise the row is left untouched.
        If combo1.SelectedValue = "" Or combo2.SelectedValue = "" Then
            Exit Sub
        End If
        row("工件") = combo2.SelectedValue
        ' The rate is matched on the row's 工序 together with the 工件 just written. No match sets 工价
        ' to 0, which the save handler later rejects.
        Dim priceRow As DataRow = GlobalProperties.DataTables("工价标准").Find("工序 = '" & row("工序") & "'  AND 工件='" & row("工件") & "'", "", 0)
        If priceRow Is Nothing Then
            row("工价") = 0
        Else
            row("工价") = priceRow("工价")
        End If

    End Sub

    Public Sub Click_d42ef9e0(ByVal e As Foxtable.ControlEventArgs) '取消按钮
        e.Form.Close()
    End Sub

    Public Sub Click_cedc30f1(ByVal e As Foxtable.ControlEventArgs) '最后一个记录
        Dim t As Foxtable.Table = GlobalProperties.Tables("模板汇总")
        ' Moves to the last row; with 5 rows this is position 4.
        t.Position = t.Rows.Count - 1
        t = Nothing
    End Sub

    Public Sub DataFormat_c1addbba(ByVal e As Foxtable.BindingEventArgs) '数据格式化事件
        ' Shows amounts with a yuan sign and two decimals, e.g. 12.5 becomes "￥ 12.50".
        e.Value = "￥ " & Format(e.Value, "0.00")
    End Sub

    Public Sub DoubleClick_d6b1ff51(ByVal e As Foxtable.ControlEventArgs) '库存编辑弹出窗体
        GlobalProperties.Forms("库存编辑").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Click_c27001b9(ByVal e As Foxtable.ControlEventArgs) '取消按钮单击事件
        Dim m As DialogResult
        Dim t As Foxtable.Table = GlobalProperties.Tables("模板汇总")
        ' An unchanged row closes straight away; only a row with pending changes triggers the
        ' discard prompt.
        If t.Current.DataRow.RowState = DataRowState.Unchanged Then
            e.Form.Close()
        Else
            m = MessageBox.Show("该费用没有保存,是否放弃?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If m = DialogResult.No Then
                Exit Sub
            Else
                ' On Yes the pending edits are rejected and editing is switched off before
                ' closing. The detail table is then made visible again.
                t.Current.Reject()
                t.AllowEdit = False
                e.Form.Close()
                GlobalProperties.Tables("模板汇总.模板明细").Visible = True
                t = Nothing
            End If
        End If
    End Sub

    Public Sub NodeMouseDoubleClick_c6da914f(ByVal e As Foxtable.TreeViewEventArgs) '双击事件检索
        Dim textbox2 As WinForm.TextBox = e.Form.Controls("TextBox2")
        Dim filterStr As String = ""
        GlobalProperties.MainTable = GlobalProperties.Tables("工价标准")
        Dim t As Table = GlobalProperties.Tables("工价标准")
        ' FullPath joins the node texts with backslashes, so paths(0) is the top-level 工序 text and
        ' paths(1) the 工件 text beneath it.
        Dim paths() As String = e.Node.FullPath.Split("\")
        ' Level 0 filters by process, level 1 by process and piece. Deeper nodes keep the empty
        ' filter and so show every rate.
        Select Case e.Node.Level
            Case 0
                filterStr = "[工序] = '" & paths(0) & "'"
            Case 1
                filterStr = "[工序]  = '" & paths(0) & "' And [工件] = '" & paths(1) & "'"
        End Select
        ' The "load all" node is top-level and would otherwise filter on 工序 = '加载全部记录'; its name
        ' check overrides that and clears the filter.
        If e.Node.Name = "加载全部记录" Then
            filterStr = ""
        End If
        t.Filter = filterStr
        t = Nothing
    End Sub

    Public Sub Click_ce668c01(ByVal e As Foxtable.ControlEventArgs) '根据记录进行检索
        Dim searchStr As String = e.Form.Controls("TextBox11").Text
        Dim t As Foxtable.Table = GlobalProperties.Tables("往来帐")
        If searchStr = "" Then
            t.Filter = ""
        Else
            searchStr = "'*" & searchStr.Replace("'", "''") & "*'"
            ' Searches seven ledger columns with the same quoted wildcard, and a blank box clears
            ' the filter instead.
            t.Filter = "商家编码 Like " & searchStr & " Or 商家名称 Like " & searchStr & " Or 操作员 Like " & searchStr & " Or 摘要 Like " & searchStr & " Or 金额类别 Like " & searchStr & " Or 关联工单 Like " & searchStr & " Or 备注 Like " & searchStr
        End If
        Dim tb As WinForm.TextBox = e.Form.Controls("TextBox3")
        tb.Value = "本次查询表中共有" & t.Rows.Count & "条记录"
    End Sub

    Public Sub Click_c97dd2a7(ByVal e As Foxtable.ControlEventArgs) '取消单击事件
        Dim m As DialogResult
        Dim t As Foxtable.Table = GlobalProperties.Tables("往来帐")
        ' Same discard flow as the template cancel, applied to the ledger's current row, without
        ' re-showing a detail table.
        If t.Current.DataRow.RowState = DataRowState.Unchanged Then
            e.Form.Close()
        Else
            m = MessageBox.Show("该费用没有保存,是否放弃?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If m = DialogResult.No Then
                Exit Sub
            Else
                t.Current.Reject()
                t.AllowEdit = False
                e.Form.Close()
                t = Nothing
            End If
        End If
    End Sub

    Public Sub SelectedIndexChanged_beca9aa7(ByVal e As Foxtable.ControlEventArgs) '索引改变
        GlobalProperties.Functions.Execute("取工作量", 1)
    End Sub
    Public Sub Click_ceed804e(ByVal e As Foxtable.ControlEventArgs) '出入库主页新建单据
        GlobalProperties.Forms("打印出入库单").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Public Sub Click_bbb182d8(ByVal e As Foxtable.ControlEventArgs) '下一个记录
        Dim t As Foxtable.Table = GlobalProperties.Tables("模板汇总")
        ' Stops at the last zero-based position with a message rather than moving past the end.
        If t.Position >= t.Rows.Count - 1 Then
            MessageBox.Show("已经移动到最底部! ")

        Else
            t.Position += 1

        End If
        t = Nothing
    End Sub
    Public Sub Click_b9f8ea86(ByVal e As Foxtable.ControlEventArgs) '员工资料的删除按钮
        Dim m As DialogResult
        m = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If m = DialogResult.Yes Then
            GlobalProperties.Tables("员工资料").Current.Delete()
        End If
    End Sub

    Public Sub Click_be5e3098(ByVal e As Foxtable.ControlEventArgs) '员工资料第一条记录
        Dim t As Foxtable.Table = GlobalProperties.Tables("员工资料")
        ' Position 0 is the first record.
        t.Position = 0
        t = Nothing
    End Sub

    Public Sub Click_ccd29ab3(ByVal e As Foxtable.ControlEventArgs) '保存单击事件
        '获取全部的绑定控件
        Dim drop As WinForm.DropDownBox = e.Form.Controls("DropBox1")
        Dim list2 As WinForm.ListBox = e.Form.Controls("ListBox2")
        ' Nothing happens while the drop box is empty. Otherwise the list is cleared and 取工作量 runs
        ' before validation.
        If drop.Value = "" Then Exit Sub
        list2.Items.Clear()
        Dim t As Foxtable.Table = GlobalProperties.Tables("员工薪资数据")
        GlobalProperties.Functions.Execute("取工作量", 1)

        ' Checks run in a fixed order, 姓名, 帐期, 工件, 工序, 数量, 工价, and stop at the first failure so
        ' the user sees one message at a time.
        If t.Current("姓名") = "" Then
            MessageBox.Show("请选择姓名!")
            Exit Sub
        End If
        If t.Current("帐期") = "" Then
            MessageBox.Show("请选择帐期!")
            Exit Sub
        End If
        If t.Current("工件") = "" Then
            MessageBox.Show("请选择工件!")
            Exit Sub
        End If
        If t.Current("工序") = "" Then
            MessageBox.Show("请选择工序!")
            Exit Sub
        End If
        If t.Current("数量") = 0 Then
            MessageBox.Show("数量不可以为 0!")
            Exit Sub
        End If
        If t.Current("工价") = 0 Then
            MessageBox.Show("工价不可以为 0!")
            Exit Sub
        End If
        ' Saves the whole wage DataTable only after every check passes, then disables the drop
        ' box.
        GlobalProperties.DataTables("员工薪资数据").Save()
        MessageBox.Show("记录保存完毕!")
        drop.Enabled = False
        t = Nothing
    End Sub

End Module
