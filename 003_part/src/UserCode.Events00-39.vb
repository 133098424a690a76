' Event handlers for Foxtable forms that open forms, move through rows, filter, undo and delete
' records in tables reached through GlobalProperties.Tables and GlobalProperties.DataTables. Each
' handler reads the current row, Position or Filter of a table and changes it directly. Undo and
' delete handlers then disable drop-down boxes on the calling form. Filters are built as
' expression strings from tree-node paths or search text. Option Compare Text makes VB string
' comparisons such as `<>` against "自动加入" or the user name ignore case.
Option Compare Text
Imports Foxtable

Partial Public Module UserCode

    ''' <summary>
    ''' Opens the 往来帐处理 form and uses nothing from e.
    ''' </summary>
    Public Sub Click_00be9d81(ByVal e As Foxtable.ControlEventArgs)

        GlobalProperties.Forms("往来帐处理").Open()

    End Sub

    ''' <summary>
    ''' Undoes edits to the current 员工薪资数据 row. An unmodified row only produces a message and
    ''' returns early, so DropBox1 stays enabled in that case.
    ''' </summary>
    Public Sub Click_03fefaee(ByVal e As Foxtable.ControlEventArgs)
        Dim wtz As WinForm.DropDownBox = e.Form.Controls("DropBox1")
        Dim yuangongxinzishuju2 As Table = GlobalProperties.Tables("员工薪资数据")

        If yuangongxinzishuju2.Current.DataRow.RowState = DataRowState.Unchanged Then
            MessageBox.Show("该记录未曾修改,无法撤销!:) ")
            Exit Sub
        End If

        GlobalProperties.Tables("员工薪资数据").Current.Reject()
        MessageBox.Show("已经撤销修改!:) ")
        wtz.Enabled = False
        yuangongxinzishuju2 = Nothing

    End Sub

    ''' <summary>
    ''' Filters 出入库汇总 from a double-clicked tree node and makes it the MainTable. FullPath is split
    ''' on backslashes, so nameValues(0) is the root text and nameValues(1) is the second level.
    ''' Radio/level pairs without a case below leave condition empty, which shows all rows.
    ''' </summary>
    Public Sub NodeMouseDoubleClick_05dad636(ByVal e As Foxtable.TreeViewEventArgs)


        Dim tb3 As WinForm.TextBox = GlobalProperties.Forms("导航").Controls("TextBox3")

        Dim rb6 As WinForm.RadioButton = e.Form.Controls("RadioButton6")
        Dim rb7 As WinForm.RadioButton = e.Form.Controls("RadioButton7")

        Dim condition As String = ""
        GlobalProperties.MainTable = GlobalProperties.Tables("出入库汇总")
        Dim tbl As Table = GlobalProperties.Tables("出入库汇总")
        Dim nameValues() As String = e.Node.FullPath.Split(New Char() {"\"c})

        ' With RadioButton6 checked, a level-1 node whose path is "A\B" gives "[商家名称]  = 'B'".
        ' Root and deeper nodes add no condition.
        If rb6.Checked = True Then
            Select Case e.Node.Level
                Case 0
                Case 1
                    condition = "[商家名称]  = '" & nameValues(1) & "'"
                Case Else
            End Select
        End If

        ' With RadioButton7 checked, a root node filters by operator and keeps only order numbers
        ' beginning with CK. This runs after the RadioButton6 block, so it decides the root case
        ' even if both buttons are checked.
        If rb7.Checked = True Then
            Select Case e.Node.Level
                Case 0
                    condition = "[操作员] = '" & nameValues(0) & "' AND [出入库单] Like 'CK*'"
            End Select
        End If

        ' The node named 加载全部记录 overrides any radio-based condition and clears the filter.
        If e.Node.Name = "加载全部记录" Then
            condition = ""
        End If

        tbl.Filter = condition
        ' The count is read after the filter is applied, so it reports visible rows only. It goes
        ' to TextBox3 on the 导航 form, not the sender's form.
        tb3.Value = ("本次查询表中共有" & tbl.Rows.Count & "条记录")
        tbl = Nothing


    End Sub


    Public Sub DoubleClick_05dad636(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    ''' <summary>
    ''' Reprices every 模板明细 line of the current 模板汇总 template, using the latest outbound price for
    ''' the enterprise in TextBox8. It then writes the sum of 数量 × 单价 into the template's own 单价.
    ''' For example, lines of 2 × 5 and 3 × 4 give 22.
    ''' </summary>
    Public Sub ValueChanged_0dacdc73(ByVal e As Foxtable.ControlEventArgs)
        Dim bianhao As String = GlobalProperties.Tables("模板汇总").Current("模板编号")
        Dim dwtxt As WinForm.TextBox = e.Form.Controls("TextBox8")

        Dim drs As List(Of DataRow) = GlobalProperties.DataTables("模板明细").Select("[模板编号] = '" & bianhao & "'")
        Dim ZJE As Double = 0

        For Each yuanposdrs In drs
            ' Finds the first 近期出货价格 row with direction 出库 for this goods code and enterprise.
            ' Quotes in the TextBox8 value are doubled, and the goods code is inserted as stored.
            Dim drjiage As DataRow = GlobalProperties.DataTables("近期出货价格").Find("[方向]='出库' AND [货品编码] = '" & yuanposdrs("货品编码") & "' AND [企业编码]='" & Replace(CStr(dwtxt.Value), "'", "''") & "'", "", 0)
            If Not drjiage Is Nothing Then
                yuanposdrs("单价") = drjiage("新单价")
                yuanposdrs("说明") = "引用新单价"
            Else
                yuanposdrs("说明") = ""
            End If

            ' Uses the price after any replacement above, so the total reflects the new prices.
            ZJE = ZJE + yuanposdrs("数量") * yuanposdrs("单价")
        Next
        GlobalProperties.Tables("模板汇总").Current("单价") = ZJE
    End Sub

    Public Sub Click_0feb0a53(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()


    End Sub

    ''' <summary>
    ''' Deletes the current 往来帐 row after confirmation, unless its 备注 is 自动加入. AllowEdit is opened
    ''' only around Delete and locked again right after. Both drop-down boxes are then disabled.
    ''' </summary>
    Public Sub Click_11ce1771(ByVal e As Foxtable.ControlEventArgs)
        Dim dg1 As DialogResult
        dg1 = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dg1 = DialogResult.Yes Then
            If GlobalProperties.Tables("往来帐").Current("备注") <> "自动加入" Then
                GlobalProperties.Tables("往来帐").AllowEdit = True
                GlobalProperties.Tables("往来帐").Current.Delete()
                GlobalProperties.Tables("往来帐").AllowEdit = False
                Dim wtz As WinForm.DropDownBox = e.Form.Controls("DropBox1")
                Dim wtzqi As WinForm.DropDownBox = e.Form.Controls("DropBox2")
                wtz.Enabled = False
                wtzqi.Enabled = False
            Else
                MessageBox.Show("自动加入所产生的费用无法在这里进行删除,你只能通过删除相关工单删除费用!")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same undo pattern as for 员工薪资数据, applied to 往来企业, but no controls are touched afterwards.
    ''' </summary>
    Public Sub Click_1a48372a(ByVal e As Foxtable.ControlEventArgs)
        Dim wlqy As Table = GlobalProperties.Tables("往来企业")
        If wlqy.Current.DataRow.RowState = DataRowState.Unchanged Then
            MessageBox.Show("该记录未曾修改,无法撤销!:) ")
            Exit Sub
        End If

        GlobalProperties.Tables("往来企业").Current.Reject()
        MessageBox.Show("已经撤销修改!:) ")
        wlqy = Nothing
    End Sub

    ''' <summary>
    ''' Fills ListBox1 with the distinct non-empty 帐期 values of 员工薪资数据 plus the five yyyyMM periods
    ''' from two months back to two months ahead. Duplicates are skipped, and the current month is
    ''' then selected.
    ''' </summary>
    Public Sub AfterLoad_1d029fb3(ByVal e As Foxtable.FormEventArgs)
        Dim lb1 As WinForm.ListBox = e.Form.Controls("ListBox1")

        Dim ycxz As DataTable = GlobalProperties.DataTables("员工薪资数据")

        Dim allz As List(Of String) = ycxz.GetUniqueValues("", "帐期")


        ' sx is in the same yyyyMM form as the periods added below, so the selection loop can
        ' match it.
        Dim sx As String = DateTime.Today.Year.ToString("0000") & DateTime.Today.Month.ToString("00")

        For Each period As String In allz
            If lb1.Items.Contains(period) = False And period <> "" Then
                lb1.Items.Add(period)
            End If
        Next
        Dim modx As String
        For i As Integer = -2 To 2
            ' Year and month both come from the AddMonths result, so the year rolls over. For a
            ' January today, i = -1 gives December of the previous year.
            modx = DateTime.Today.AddMonths(i).Year.ToString("0000") & DateTime.Today.AddMonths(i).Month.ToString("00")
            If lb1.Items.Contains(modx) = False And modx <> "" Then
                lb1.Items.Add(modx)
            End If
        Next

        ' The i = 0 period equals sx and is always added, and duplicates are never added, so
        ' exactly one item matches and is selected.
        For i As Integer = 0 To lb1.Items.Count - 1
            If lb1.Items(i) = sx Then
                lb1.SelectedIndex = i
            End If
        Next

        Dim dtp1 As WinForm.DateTimePicker = e.Form.Controls("DateTimePicker1")
        Dim dtp2 As WinForm.DateTimePicker = e.Form.Controls("DateTimePicker2")


        dtp1.Value = DateTime.Now
        dtp2.Value = DateTime.Now

        ' ComboBox2 (dw) receives the 工件 list and ComboBox1 (gj) the 工序 list.
        Dim gj As WinForm.ComboBox = e.Form.Controls("ComboBox1")
        Dim dw As WinForm.ComboBox = e.Form.Controls("ComboBox2")

        dw.ComboList = GlobalProperties.DataTables("工价标准").GetComboListString("工件", "", "")
        gj.ComboList = GlobalProperties.DataTables("工价标准").GetComboListString("工序", "", "")


    End Sub

    ''' <summary>
    ''' On close, sets every column of 员工薪资数据 visible, whatever its state was while the form was
    ''' open.
    ''' </summary>
    Public Sub AfterClose_1d029fb3(ByVal e As Foxtable.FormEventArgs)

        For Each column As Col In GlobalProperties.Tables("员工薪资数据").Cols
            column.Visible = True
        Next

    End Sub

    ''' <summary>
    ''' Opens 员工检索 only when ListBox1 has a selected period. Otherwise it asks the user to choose
    ''' one.
    ''' </summary>
    Public Sub ModalButtonClick_1f59d5ea(ByVal e As Foxtable.ControlEventArgs)
        Dim lb1 As WinForm.ListBox = e.Form.Controls("ListBox1")
        If lb1.SelectedValue <> "" Then
            GlobalProperties.Forms("员工检索").Open()
        Else
            MessageBox.Show("请选择帐期!")
        End If

    End Sub

    Public Sub ValueChanged_1f59d5ea(ByVal e As Foxtable.ControlEventArgs)

    End Sub

    ''' <summary>
    ''' Moves one row down in 员工薪资数据. The check against Rows.Count - 1 stops it at the last row with
    ''' a message.
    ''' </summary>
    Public Sub Click_209113e9(ByVal e As Foxtable.ControlEventArgs)
        Dim yuangongxinzishuju1 As Table = GlobalProperties.Tables("员工薪资数据")
        If yuangongxinzishuju1.Position >= yuangongxinzishuju1.Rows.Count - 1 Then
            MessageBox.Show("已经移动到最底部! ")
            Exit Sub
        End If
        yuangongxinzishuju1.Position = yuangongxinzishuju1.Position + 1
        yuangongxinzishuju1 = Nothing

    End Sub

    ''' <summary>
    ''' Index 1 resets DateTimePicker1/2 to now. Index 3 resets DateTimePicker3/4 and rebuilds
    ''' TreeView6 from 往来企业 grouped by 地区分类, then 商家名称. Indexes 0 and 2 do nothing.
    ''' </summary>
    Public Sub SelectedIndexChanged_2292c608(ByVal e As Foxtable.ControlEventArgs)


        Select Case e.Sender.SelectedIndex
            Case 0

            Case 1
                Dim dtp1 As WinForm.DateTimePicker = e.Form.Controls("DateTimePicker1")
                Dim dtp2 As WinForm.DateTimePicker = e.Form.Controls("DateTimePicker2")
                dtp1.Value = DateTime.Now
                dtp2.Value = DateTime.Now
            Case 2
            Case 3
                Dim dtp3 As WinForm.DateTimePicker = e.Form.Controls("DateTimePicker3")
                Dim dtp4 As WinForm.DateTimePicker = e.Form.Controls("DateTimePicker4")
                dtp3.Value = DateTime.Now
                dtp4.Value = DateTime.Now
                Dim treeview6 As WinForm.TreeView = e.Form.Controls("TreeView6")
                ' Nodes are cleared before BuildTree, so each rebuild replaces the tree instead of
                ' appending to it.
                treeview6.Nodes.Clear()
                treeview6.BuildTree("往来企业", "地区分类|商家名称|", "", "")
        End Select

    End Sub

    ''' <summary>
    ''' Unchecks every RadioButton on the form by testing each control's type.
    ''' </summary>
    Public Sub Click_2292c608(ByVal e As Foxtable.ControlEventArgs)

        Dim ctl As WinForm.Control
        For Each ctl In e.Form.Controls
            If TypeOf ctl Is WinForm.RadioButton Then
                Dim rb As WinForm.RadioButton = ctl
                rb.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Undoes an in/out order as a whole. It rejects changes on each 出入库明细 row with the current
    ''' order number (flag2), then on the header row (flag1).
    ''' </summary>
    Public Sub Click_234fdafe(ByVal e As Foxtable.ControlEventArgs)
        Dim flag1 As Boolean = False
        Dim flag2 As Boolean = False
        Dim drs As List(Of DataRow)
        Dim ckdd As String
        Dim ckddrow As DataRow
        If GlobalProperties.Tables("出入库汇总").Current Is Nothing Then
            Exit Sub
        End If

        ckdd = GlobalProperties.Tables("出入库汇总").Current("出入库单")
        drs = GlobalProperties.DataTables("出入库明细").Select("[出入库单] = '" & ckdd & "'")

        ' Only rows that are not Unchanged are rejected, so flag2 is set only when some detail
        ' line really changed.
        For Each ckddrow In drs
            If ckddrow.RowState <> DataRowState.Unchanged Then
                ckddrow.RejectChanges()
                flag2 = True
            End If
        Next


        If GlobalProperties.Tables("出入库汇总").Current.DataRow.RowState <> DataRowState.Unchanged Then
            GlobalProperties.Tables("出入库汇总").Current.Reject()
            MessageBox.Show("<出入库汇总>表中已经修改部份被撤销!:) ")
            flag1 = True
        End If

        ' The detail message is shown whenever either flag is set, including when only the header
        ' was rejected.
        If flag1 = False And flag2 = False Then
            MessageBox.Show("该记录未曾修改,无法撤销!:) ")
        Else
            MessageBox.Show("<出入库明细>表中修改部份己经被撤销!:)  ")
        End If


        ' Both tables are made read-only afterwards, whatever the outcome.
        GlobalProperties.DataTables("出入库汇总").AllowEdit = False
        GlobalProperties.DataTables("出入库明细").AllowEdit = False

    End Sub

    ''' <summary>
    ''' Jumps to the first 库存 row only when the current row has no unsaved edits. Otherwise the user
    ''' is told to save or undo first.
    ''' </summary>
    Public Sub Click_262fd7d6(ByVal e As Foxtable.ControlEventArgs)
        Dim kc1 As Table = GlobalProperties.Tables("库存")
        If kc1.Current.DataRow.RowState = DataRowState.Unchanged Then
            kc1.Position = 0
        Else
            MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
        End If
        kc1 = Nothing
    End Sub

    ''' <summary>
    ''' Filters 员工资料 by department for a root node, or by department and name for a child node. Path
    ''' "A\B" gives [部门]='A' And [姓名]='B' with quotes doubled. Deeper nodes leave the filter empty.
    ''' </summary>
    Public Sub NodeMouseDoubleClick_2844c4c5(ByVal e As Foxtable.TreeViewEventArgs)
        Dim condition As String = ""
        GlobalProperties.MainTable = GlobalProperties.Tables("员工资料")
        Dim tbl As Table = GlobalProperties.Tables("员工资料")
        Dim nameValues() As String = e.Node.FullPath.Split(New Char() {"\"c})
        Select Case e.Node.Level
            Case 0
                condition = "[部门] = '" & Replace(nameValues(0), "'", "''") & "'"
            Case 1
                condition = "[部门]  = '" & Replace(nameValues(0), "'", "''") & "' And [姓名] = '" & Replace(nameValues(1), "'", "''") & "'"
        End Select

        If e.Node.Name = "加载全部记录" Then
            condition = ""
        End If

        tbl.Filter = condition


        tbl = Nothing

    End Sub

    ''' <summary>
    ''' Closes the form directly if 员工薪资数据 is empty or its current row is unchanged. Otherwise it
    ''' asks first, and on Yes rejects the edits before closing.
    ''' </summary>
    Public Sub Click_2a3dd3fb(ByVal e As Foxtable.ControlEventArgs)
        Dim ycxz As Table = GlobalProperties.Tables("员工薪资数据")
        If ycxz.Rows.Count = 0 Then
            e.Form.Close()
        ElseIf ycxz.Current.DataRow.RowState = DataRowState.Unchanged Then
            e.Form.Close()
        Else
            Dim dialog As System.Windows.Forms.DialogResult
            dialog = MessageBox.Show("当前记录没有被保存!确认放弃么?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dialog = DialogResult.Yes Then
                GlobalProperties.Tables("员工薪资数据").Current.Reject()
                e.Form.Close()
            Else
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' The 加载全部记录 node rebuilds TreeView1 with two roots, 工件 and 工序. Each distinct value becomes a
    ''' child, holding one leaf per matching 工价标准 row with text "工序|工件|工价".
    ''' </summary>
    Public Sub NodeMouseDoubleClick_2a5e3663(ByVal e As Foxtable.TreeViewEventArgs)
        If e.Node.Name = "加载全部记录" Then
            Dim tr As WinForm.TreeView = e.Form.Controls("TreeView1")
            tr.Nodes.Clear()
            Dim index1 As Integer = 0
            Dim index2 As Integer = 0
            Dim tn1 As WinForm.TreeNode = tr.Nodes.Add("工件", "工件")
            Dim allgongjian As List(Of String) = GlobalProperties.DataTables("工价标准").GetUniqueValues("", "工件")
            For Each gongjian As String In allgongjian
                tn1.Nodes.Add(gongjian)
                ' index1 counts the children added so far, so Nodes(index1) is the child just
                ' added. The third 工件 value sits at index 2, and its leaves go under it.
                tn1 = tn1.Nodes(index1)
                Dim drsajoin As List(Of DataRow) = GlobalProperties.DataTables("工价标准").Select("工件='" & gongjian & "'", "工件 ASC")
                For Each dr As DataRow In drsajoin
                    tn1.Nodes.Add(dr("工序") & "|" & dr("工件") & "|" & dr("工价"))
                Next
                index1 = index1 + 1
                ' The tree was cleared first, so the 工件 root is tr.Nodes(0), and the 工序 root will be
                ' tr.Nodes(1).
                tn1 = tr.Nodes(0)
            Next

            tn1 = tr.Nodes.Add("工序", "工序")
            Dim allgongxu As List(Of String) = GlobalProperties.DataTables("工价标准").GetUniqueValues("", "工序")
            For Each gongxu As String In allgongxu
                tn1.Nodes.Add(gongxu)
                tn1 = tn1.Nodes(index2)
                Dim drsajoin As List(Of DataRow) = GlobalProperties.DataTables("工价标准").Select("工序='" & gongxu & "'", "工序 ASC")
                For Each dr As DataRow In drsajoin
                    tn1.Nodes.Add(dr("工序") & "|" & dr("工件") & "|" & dr("工价"))
                Next
                index2 = index2 + 1
                tn1 = tr.Nodes(1)
            Next
        ElseIf e.Node.Name.Contains("|") Then
            ' The split gives 工序, 工件 and 工价 in that order, matching how the leaf text is built
            ' above.
            Dim str1() As String = e.Node.Name.Split(New Char() {"|"c})
            ' The values are written into the current 员工薪资数据 row, and the picker is closed, only
            ' while 员工工作量 is open. Otherwise the double-click does nothing.
            If GlobalProperties.Forms("员工工作量").Opened = True Then
                Dim rowyg = GlobalProperties.Tables("员工薪资数据").Current
                rowyg("工件") = str1(1)
                rowyg("工序") = str1(0)
                rowyg("工价") = str1(2)
                e.Form.Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Jumps to the first 工价标准 row.
    ''' </summary>
    Public Sub Click_2bd40fae(ByVal e As Foxtable.ControlEventArgs)
        Dim b1 As Table = GlobalProperties.Tables("工价标准")
        b1.Position = 0
        b1 = Nothing
    End Sub

    ''' <summary>
    ''' Moves one row up in 员工薪资数据, stopping at row 0 with a message.
    ''' </summary>
    Public Sub Click_2d7e24ef(ByVal e As Foxtable.ControlEventArgs)
        Dim yuangongxinzishuju As Table = GlobalProperties.Tables("员工薪资数据")
        If yuangongxinzishuju.Position <= 0 Then
            MessageBox.Show("已经移动到最顶部! ")
            Exit Sub
        End If
        yuangongxinzishuju.Position = yuangongxinzishuju.Position - 1
        yuangongxinzishuju = Nothing

    End Sub

    ''' <summary>
    ''' Jumps to the first 出入库汇总 row when a current row exists.
    ''' </summary>
    Public Sub Click_2fa086bf(ByVal e As Foxtable.ControlEventArgs)
        Dim ck1 As Table = GlobalProperties.Tables("出入库汇总")

        If GlobalProperties.Tables("出入库汇总").Current Is Nothing Then
            Exit Sub
        End If

        ck1.Position = 0
        ck1 = Nothing
    End Sub

    ''' <summary>
    ''' Deletes one 出入库明细 line. Only the user recorded as 操作员 on the current 出入库汇总 row may delete,
    ''' and this comparison ignores case under Option Compare Text.
    ''' </summary>
    Public Sub Click_30c31b73(ByVal e As Foxtable.ControlEventArgs)
        Dim lab1 As WinForm.Label = e.Form.Controls("Label18")
        lab1.Text = ""

        If GlobalProperties.Tables("出入库汇总").Current("操作员") <> GlobalProperties.User.Name Then
            MessageBox.Show("该工单不是您录入的,您无权删除!")
            Exit Sub
        End If

        Dim ckmin As Table = GlobalProperties.Tables("出入库明细")
        If ckmin.Current Is Nothing Then
            Exit Sub
        End If
        ' Each exit after StopRedraw reaches ResumeRedraw. The No branch resumes before Exit Sub,
        ' and the other paths fall through to it.
        ckmin.StopRedraw()
        ' Only lines not yet saved can be deleted here. All others must be removed with the whole
        ' order.
        If ckmin.Current.DataRow.RowState = DataRowState.Added Then
            Dim dg1 As DialogResult

            dg1 = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dg1 = DialogResult.Yes Then
                ckmin.Current.Delete()
            Else
                ckmin.ResumeRedraw()
                Exit Sub
            End If
        Else
            MessageBox.Show("历史工单不可以删除,若想删除请将整张出入库单删除!")

        End If
        ckmin.ResumeRedraw()
        ckmin = Nothing

    End Sub

    ''' <summary>
    ''' Moves one row up in 工价标准, stopping at row 0.
    ''' </summary>
    Public Sub Click_3124c6af(ByVal e As Foxtable.ControlEventArgs)
        Dim b1 As Table = GlobalProperties.Tables("工价标准")
        If b1.Position <= 0 Then
            MessageBox.Show("已经移动到最顶部! ")
            Exit Sub
        End If
        b1.Position = b1.Position - 1
        b1 = Nothing

    End Sub

    ''' <summary>
    ''' Loads ComboBox1 with distinct 工件 values and ComboBox2 with distinct 工序 values from 工价标准.
    ''' </summary>
    Public Sub AfterLoad_340e8102(ByVal e As Foxtable.FormEventArgs)
        Dim cb1 As WinForm.ComboBox = e.Form.Controls("ComboBox1")
        Dim cb2 As WinForm.ComboBox = e.Form.Controls("ComboBox2")


        cb1.ComboList = GlobalProperties.DataTables("工价标准").GetComboListString("工件", "", "")
        cb2.ComboList = GlobalProperties.DataTables("工价标准").GetComboListString("工序", "", "")


    End Sub

    ''' <summary>
    ''' Jumps to the last 员工资料 row.
    ''' </summary>
    Public Sub Click_35e06ddd(ByVal e As Foxtable.ControlEventArgs)
        Dim yg As Table = GlobalProperties.Tables("员工资料")
        yg.Position = yg.Rows.Count - 1
        yg = Nothing
    End Sub

    ''' <summary>
    ''' Searches 员工工资 across five columns with Like. Empty text clears the filter. Input ab'c
    ''' becomes '*ab''c*', so the text can match anywhere and quotes stay literal.
    ''' </summary>
    Public Sub Click_36561144(ByVal e As Foxtable.ControlEventArgs)
        Dim tb5 As WinForm.TextBox = e.Form.Controls("TextBox5")
        Dim sss As String = tb5.Value

        Dim yuangong As Table = GlobalProperties.Tables("员工工资")
        If sss = "" Then
            yuangong.Filter = ""
            Exit Sub
        End If
        sss = "'*" & sss.Replace("'", "''") & "*'"
        yuangong.Filter = "员工编码 Like " & sss & " Or 员工姓名 Like " & sss & " Or 帐期 Like " & sss & " Or 部门 Like " & sss & " Or 项目 Like " & sss & ""

    End Sub

    Public Sub Click_36d6caa4(ByVal e As Foxtable.ControlEventArgs)
        Dim ck As Table = GlobalProperties.Tables("员工资料")
        If ck.Current.DataRow.RowState = DataRowState.Unchanged Then
            e.Form.Close()
        Else
            Dim dialog As System.Windows.Forms.DialogResult
            dialog = MessageBox.Show("当前记录没有被保存!确认放弃么?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dialog = DialogResult.Yes Then
                GlobalProperties.Tables("员工资料").Current.Reject()

                e.Form.Close()
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same search over five 库存 columns. The resulting row count is written to TextBox3 both when
    ''' filtering and when clearing.
    ''' </summary>
    Public Sub Click_3852fda1(ByVal e As Foxtable.ControlEventArgs)
        Dim sss As String = e.Form.Controls("TextBox6").Text

        Dim kc As Table = GlobalProperties.Tables("库存")
        If sss = "" Then
            kc.Filter = ""
        Else
            sss = "'*" & sss.Replace("'", "''") & "*'"
            kc.Filter = "货品编码 Like " & sss & " Or 货品名称 Like " & sss & " Or 规格型号 Like " & sss & " Or 货品类型 Like " & sss & " Or 存放仓库 Like " & sss & ""

        End If
        Dim tb3 As WinForm.TextBox = e.Form.Controls("TextBox3")
        tb3.Value = ("本次查询表中共有" & kc.Rows.Count & "条记录")


    End Sub

    ''' <summary>
    ''' Deletes the current 员工薪资数据 row after confirmation and disables DropBox1. Unlike the 往来帐
    ''' delete, AllowEdit is not toggled here.
    ''' </summary>
    Public Sub Click_39721f37(ByVal e As Foxtable.ControlEventArgs)
        Dim wtz As WinForm.DropDownBox = e.Form.Controls("DropBox1")
        Dim dg1 As DialogResult
        dg1 = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If dg1 = DialogResult.Yes Then
            GlobalProperties.Tables("员工薪资数据").Current.Delete()
            wtz.Enabled = False
        End If

    End Sub


End Module
