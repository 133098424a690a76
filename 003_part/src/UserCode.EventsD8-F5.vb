' Event handlers for Foxtable forms: form loads, button clicks, tree double-clicks, a timer tick
' and value changes, each reading controls by name and acting on tables by name. Several handlers
' share a pattern. One handler fills a tree view, and another later turns the double-clicked
' node's FullPath, split on "\", into a filter string for a table. A node named 加载全部记录 always
' clears that filter. Navigation, save and close buttons check the current row's RowState first,
' so unsaved edits are not left behind silently. Option Compare Text makes the "=" string tests
' below case-insensitive.
Option Compare Text
Imports Foxtable.GlobalProperties
Imports Foxtable.ChineseFunctions

Partial Public Module UserCode

    Public Sub AfterLoad_d8f3f291(ByVal e As Foxtable.FormEventArgs)
        Dim myLabel1, myLabel2, myLabel3 As Foxtable.WinForm.Label
        Dim Label9, Label19, Label17 As Foxtable.WinForm.Label
        Dim Total As Double
        myLabel1 = e.Form.Controls("Label1")
        myLabel2 = e.Form.Controls("Label3")
        myLabel3 = e.Form.Controls("Label7")
        Label9 = e.Form.Controls("Label9")
        Label19 = e.Form.Controls("Label19")
        Label17 = e.Form.Controls("Label17")
        Dim FeiYong As String

        ' ToArray takes a snapshot, because RemoveFor inside the loop deletes rows from the same
        ' table and would otherwise change the collection being enumerated.
        For Each row As Foxtable.Row In Tables("往来帐").Rows.ToArray()
            FeiYong = row.Item("关联工单")

            ' String.Contains is an ordinal, case-sensitive test that Option Compare Text does not
            ' affect, so only an upper-case "FY" marks a row to keep.
            If FeiYong.Contains("FY") = False Then

                ' The labels are overwritten on each matching row, so they end up showing the last
                ' non-FY row processed.
                myLabel2.Text = row.Item("商家名称")
                Label9.Text = row.Item("关联工单")
                myLabel3.Text = Now

                ' A 金额类别 value other than 应收款 or 应付款 leaves Label1 as it was.
                If row.Item("金额类别") = "应收款" Then myLabel1.Text = "收款凭证"
                If row.Item("金额类别") = "应付款" Then myLabel1.Text = "付款凭证"
                ' This removes every row with the same 费用流水, including FY rows that share it, so
                ' those rows are skipped later because they are no longer in the snapshot's source
                ' table.
                DataTables("往来帐").RemoveFor("[费用流水] = '" & row.Item("费用流水") & "'")
            End If
        Next

        ' The total is computed only after the removals, so it sums 金额 over the rows that remain.
        Total = Tables("往来帐").Compute("Sum(金额)")

        ' With a total of 1234.5 this gives "1234.50  元".
        Label19.Text = Format(Total, "0.00") & "  元"
        Label17.Text = CUMoney(Total)

    End Sub

    Public Sub Click_d9040004(ByVal e As Foxtable.ControlEventArgs)
        Dim Value As String
        Value = e.Form.Controls("TextBox1").Text
        Dim TreeView As Foxtable.WinForm.TreeView
        TreeView = e.Form.Controls("TreeView1")
        TreeView.Nodes.Clear()

        Dim Filter As String

        ' An empty search box gives an empty filter, which selects every row of 往来企业.
        If Value = "" Then
            Filter = ""
        Else
            ' Single quotes are doubled and the text is wrapped in wildcards, so O'Neil becomes
            ' '*O''Neil*' and matches anywhere in any of the five columns.
            Value = "'*" & Replace(Value, "'", "''") & "*'"
            Filter = "商家编码 Like " & Value & " Or 商家名称 Like " & Value _
                & " Or 地区分类 Like " & Value & " Or 商家类别 Like " & Value _
                     & " Or 地址 Like " & Value
        End If

        Dim Rows As List(Of Foxtable.DataRow)
        Rows = DataTables("往来企业").Select(Filter, "商家名称 ASC")

        ' The tree is flat: a 临时检索 node first, then one top-level node per match, whose name and
        ' text are both 商家名称|商家编码, sorted by 商家名称.
        TreeView.Nodes.Add("临时检索", "临时检索")
        For Each row As Foxtable.DataRow In Rows
            TreeView.Nodes.Add(row.Item("商家名称") & "|" & row.Item("商家编码"), row.Item("商家名称") & "|" & row.Item("商家编码"))
        Next

    End Sub

    Public Sub NodeMouseDoubleClick_d9a76152(ByVal e As Foxtable.TreeViewEventArgs)
        Dim myString As String = ""
        ' MainTable is switched to 员工工资 before filtering, so the filter applies to the table being
        ' shown.
        MainTable = Tables("员工工资")
        Dim Table As Foxtable.Table
        Table = Tables("员工工资")

        Dim t As String = e.Node.FullPath
        Dim parts() As String
        ' The FullPath segments are the ancestors' texts from the root down, so parts(0) is the
        ' department and parts(1) is the employee. For example, path "A\B" at level 1 gives "[部门]
        ' = 'A' And [员工姓名] = 'B'".
        parts = t.Split("\")

        Select Case e.Node.Level

            Case 0
                myString = "[部门] = '" & Replace(parts(0), "'", "''") & "'"
            Case 1
                myString = "[部门]  = '" & Replace(parts(0), "'", "''") & "'" & " And " & "[员工姓名] = '" & Replace(parts(1), "'", "''") & "'"
            Case 2
                myString = "[部门]  = '" & Replace(parts(0), "'", "''") & "'" & " And " & "[员工姓名] = '" & Replace(parts(1), "'", "''") & "'" _
                & " And " & "[帐期] = '" & parts(2) & "'"

        End Select

        ' Checked after the Select Case, so this node clears the filter whatever its level. A node
        ' deeper than level 2 also leaves myString empty and clears it.
        If e.Node.Name = "加载全部记录" Then
            myString = ""
        End If

        Table.Filter = myString
        Table = Nothing

    End Sub

    Public Sub Click_da5084e2(ByVal e As Foxtable.ControlEventArgs)
        Dim Table As Foxtable.Table
        Table = Tables("工价标准")

        ' Moves to the last row. With an empty table this sets Position to -1.
        Table.Position = Table.Rows.Count - 1
        Table = Nothing

    End Sub

    Public Sub TimerTick_dae8a36c(ByVal e As Foxtable.FormEventArgs)
        Dim TextBox As Foxtable.WinForm.TextBox
        TextBox = e.Form.Controls("TextBox2")
        ' Runs on every timer tick, so TextBox2 always shows the current date and time.
        TextBox.Value = Now
    End Sub

    Public Sub ModalButtonClick_dd866961(ByVal e As Foxtable.ControlEventArgs)
        Forms("企业检索").Open(Integer.MaxValue, Integer.MaxValue)
        ' Cancelling the event stops the control's default handling after the 企业检索 form has been
        ' opened in its place.
        e.Cancel = True
    End Sub

    Public Sub ValueChanged_dd866961(ByVal e As Foxtable.ControlEventArgs)
        Dim DropDownBox1 As Foxtable.WinForm.DropDownBox
        Dim TextBox As Foxtable.WinForm.TextBox
        DropDownBox1 = e.Form.Controls("DropBox1")
        TextBox = e.Form.Controls("TextBox8")

        Dim Value As String
        Value = DropDownBox1.Text
        Dim parts As String()

        ' Only text containing "/" is split, and the second segment is copied: "X/Y/Z" puts "Y" in
        ' TextBox8. Text without "/" leaves TextBox8 unchanged.
        If Value.Contains("/") Then
            parts = Value.Split("/")
            TextBox.Value = parts(1)
        End If

    End Sub

    Public Sub Click_de446c82(ByVal e As Foxtable.ControlEventArgs)
        Dim Table As Foxtable.Table
        Table = Tables("工价标准")

        ' On the last row, and also on an empty table where Rows.Count - 1 is -1, this shows a
        ' message instead of moving past the end.
        If Table.Position >= Table.Rows.Count - 1 Then
            MessageBox.Show("已经移动到最底部! ")
            Exit Sub

        End If

        Table.Position = Table.Position + 1
        Table = Nothing

    End Sub

    Public Sub Click_de8f9641(ByVal e As Foxtable.ControlEventArgs)
        Dim TreeView1 As Foxtable.WinForm.TreeView

        ' The tree is taken from the 导航 form, not from e.Form, so this button rebuilds the
        ' navigation tree wherever it is clicked.
        TreeView1 = Forms("导航").Controls("TreeView1")
        MainTable = Tables("库存")
        Tables("库存").OpenRecordGrid(0)

        TreeView1.Nodes.Clear()
        ' BuildTree groups 库存 by 货品类型 and then 货品名称, which gives the level-0 and level-1 nodes
        ' that NodeMouseDoubleClick_e38e2b74 turns into a filter.
        TreeView1.BuildTree("库存", "货品类型|货品名称", "", "")

        ' Inserted at index 0 so it is the first node. Its name is what the double-click handler
        ' checks to clear the filter.
        TreeView1.Nodes.Insert("加载全部记录", "加载全部记录", 0)

    End Sub

    Public Sub Click_df41b1c0(ByVal e As Foxtable.ControlEventArgs)
        Dim TextBox2 As Foxtable.WinForm.TextBox
        Dim DropDownBox As Foxtable.WinForm.DropDownBox
        Dim ListBox As Foxtable.WinForm.ListBox

        TextBox2 = e.Form.Controls("TextBox2")
        DropDownBox = e.Form.Controls("DropBox1")
        ListBox = e.Form.Controls("ListBox1")

        Dim Table As Foxtable.Table
        Table = Tables("员工薪资数据")

        DropDownBox.Enabled = True

        ' When the table is empty there is no row to copy, so a fresh row is created. The name and
        ' period checks below are skipped on this path.
        If Table.Rows.Count = 0 Then
            Table.AddNew()
            Table.Current.Item("数量") = 0
            Table.Current.Item("帐期") = ListBox.SelectedValue
            Table.Current.Item("日期") = Today

        Else
            ' New rows are added only from an unchanged current row, so a pending edit is never
            ' carried into the copy.
            If Table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
                If DropDownBox.Value = "" Then
                    MessageBox.Show("请选择姓名!")
                    Exit Sub
                End If

                If ListBox.SelectedValue = "" Then
                    MessageBox.Show("请选择帐期!")
                    Exit Sub
                End If

                ' After cloning, the assignments below go to Table.Current, resetting 数量 to 0.
                ' Other fields keep the copied values unless TextBox2 holds 计件 or 计时.
                Table.Current.Clone()

                Table.Current.Item("数量") = 0

                ' A TextBox2 value other than 计件 or 计时 changes nothing beyond 数量.
                Select Case TextBox2.Value
                    Case "计件"
                        Table.Current.Item("工价") = 0
                        Table.Current.Item("工件") = ""

                    Case "计时"
                        Table.Current.Item("工序") = "计时"
                        Table.Current.Item("工件") = "计时"

                End Select

            Else
                MessageBox.Show("当前行已经被修改!请先撤销修改后再加入新记录!")
            End If
            Table = Nothing
        End If

    End Sub

    Public Sub Click_e11305e2(ByVal e As Foxtable.ControlEventArgs)
        Dim TextBox4 As Foxtable.WinForm.TextBox
        TextBox4 = e.Form.Controls("TextBox4")
        Dim Value As String
        Value = TextBox4.Value
        Dim Table As Foxtable.Table
        Table = Tables("员工工资")

        If Value = "" Then
            Table.Filter = ""
        Else
            ' Quotes are escaped and wildcards added as in the 往来企业 search, and the result becomes
            ' the 员工工资 filter directly, matching in any of five columns.
            Value = "'*" & Replace(Value, "'", "''") & "*'"
            Table.Filter = "员工编码 Like " & Value & " Or 员工姓名 Like " & Value _
                 & " Or 帐期 Like " & Value & " Or 部门 Like " & Value _
                 & " Or 项目 Like " & Value
        End If
    End Sub

    Public Sub Click_e1667fe9(ByVal e As Foxtable.ControlEventArgs)
        Dim Table As Foxtable.Table
        Table = Tables("员工资料")

        ' Same end-of-table guard as the other next-row buttons, here for 员工资料.
        If Table.Position >= Table.Rows.Count - 1 Then
            MessageBox.Show("已经移动到最底部! ")
            Exit Sub

        End If

        Table.Position = Table.Position + 1
        Table = Nothing

    End Sub

    Public Sub NodeMouseDoubleClick_e38e2b74(ByVal e As Foxtable.TreeViewEventArgs)

        Dim CheckBox1 As Foxtable.WinForm.CheckBox
        Dim TextBox As Foxtable.WinForm.TextBox

        CheckBox1 = e.Form.Controls("CheckBox1")
        TextBox = Forms("导航").Controls("TextBox3")

        Dim RadioButton1, RadioButton2 As Foxtable.WinForm.RadioButton
        RadioButton1 = e.Form.Controls("RadioButton1")
        RadioButton2 = e.Form.Controls("RadioButton2")

        MainTable = Tables("库存")
        Dim Table As Foxtable.Table
        Dim Filter As String
        Table = Tables("库存")
        Filter = ""

        Dim t As String = e.Node.FullPath
        Dim parts() As String
        parts = t.Split("\")

        ' The grouping column depends on the radio buttons. If both were checked, RadioButton2's
        ' filter would replace RadioButton1's because it is assigned later, and with neither
        ' checked the filter stays empty.
        If RadioButton1.Checked = True Then
            Select Case e.Node.Level
                Case 0
                    ' Level 0 filters on the group value only, and level 1 adds 货品名称. Deeper
                    ' levels keep the empty filter.
                    Filter = "[货品类型] = '" & parts(0) & "'"
                Case 1
                    Filter = "[货品类型]  = '" & parts(0) & "'" & " And " & "[货品名称] = '" & parts(1) & "'"
            End Select

        End If

        If RadioButton2.Checked = True Then
            Select Case e.Node.Level
                Case 0
                    Filter = "[存放仓库] = '" & parts(0) & "'"
                Case 1
                    Filter = "[存放仓库]  = '" & parts(0) & "'" & " And " & "[货品名称] = '" & parts(1) & "'"
            End Select

        End If

        If e.Node.Name = "加载全部记录" Then
            Filter = ""
        End If

        ' The stock condition is appended last, so it also applies after 加载全部记录 or an empty
        ' filter. RadioButton1 with path "A\B" and this box checked gives "[货品类型]  = 'A' And
        ' [货品名称] = 'B' AND [当前库存]<>0 ".
        If CheckBox1.Checked = True Then
            If Filter = "" Then
                Filter = "  [当前库存]<>0 "
            Else
                Filter = Filter + " AND [当前库存]<>0 "
            End If

        End If

        Table.Filter = Filter

        ' The count is read after the filter is set, and it is written to TextBox3 on the 导航 form.
        TextBox.Value = "本次查询表中共有" & Table.Rows.Count & "条记录"
        Table = Nothing

    End Sub

    Public Sub NodeMouseDoubleClick_e3b8dc7e(ByVal e As Foxtable.TreeViewEventArgs)
        MainTable = Tables("往来企业")
        Dim Field As String
        Dim parts() As String
        Dim Filter As String
        Dim Table As Foxtable.Table
        Table = Tables("往来企业")

        ' Double-clicking a top-level node other than 加载全部记录 does nothing, and the current filter stays.
        If e.Node.Level <> 0 OrElse e.Node.Name = "加载全部记录" Then
            Filter = ""
            Dim t As String = e.Node.FullPath
            parts = t.Split("\")

            ' parts(0) is the top-level group node's text, which picks the column. 商家分类 maps to
            ' [商家类别]. Any other group text, and any level deeper than 2, leaves the filter empty
            ' and shows all rows. For example, "地区分类\X\Y" gives "[地区分类]='X' And [商家名称] = 'Y'".
            Select Case e.Node.Level
                Case 1
                    Select Case parts(0)
                        Case "加载全部记录"
                        Case "地区分类"
                            Field = "[地区分类]='"
                            Filter = Field & parts(1) & "'"
                        Case "商家分类"
                            Field = "[商家类别]='"
                            Filter = Field & parts(1) & "'"
                    End Select
                Case 2
                    Select Case parts(0)
                        Case "加载全部记录"
                        Case "地区分类"
                            Field = "[地区分类]='"
                            Filter = Field & parts(1) & "' And [商家名称] = '" & parts(2) & "'"
                        Case "商家分类"
                            Field = "[商家类别]='"
                            Filter = Field & parts(1) & "' And [商家名称] = '" & parts(2) & "'"
                    End Select
            End Select

            If e.Node.Name = "加载全部记录" Then
                Filter = ""
            End If

            Table.Filter = Filter
            Table = Nothing
        End If

    End Sub

    Public Sub Click_e67361c0(ByVal e As Foxtable.ControlEventArgs)
        Dim Table As Foxtable.Table
        Table = Tables("往来企业")

        ' Jumping to the last row is allowed only while the current row has no pending changes.
        If Table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
            Table.Position = Table.Rows.Count - 1
        Else
            MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
        End If
        Table = Nothing

    End Sub

    Public Sub Click_e7c64286(ByVal e As Foxtable.ControlEventArgs)
        Dim tt As Foxtable.WinForm.TextBox
        tt = e.Form.Controls("TextBox2")
        Dim TblEmp As Foxtable.Row
        TblEmp = Tables("员工资料").Current

        ' Required fields are checked in this order, and the first missing one stops the save with
        ' its own message.
        If TblEmp.Item("姓名") = "" Then
            MessageBox.Show("姓名必须录入!")
            Exit Sub
        End If

        If TblEmp.Item("性别") = "" Then
            MessageBox.Show("性别必须录入!")
            Exit Sub
        End If

        If TblEmp.Item("部门") = "" Then
            MessageBox.Show("部门必须录入!")
            Exit Sub
        End If

        If TblEmp.Item("身份证") = "" Then
            MessageBox.Show("身份证号码必须录入!")
            Exit Sub
        End If

        If TblEmp.IsNull("参加工作时间") Then
            MessageBox.Show("工作时间必须录入!")
            Exit Sub
        End If

        If TblEmp.Item("计薪方式") = "" Then
            MessageBox.Show("计薪方式必须录入!")
            Exit Sub
        End If

        ' 岗位 is required only when 计薪方式 is 计件. Other pay methods may leave it empty.
        If TblEmp.Item("岗位") = "" And TblEmp.Item("计薪方式") = "计件" Then
            MessageBox.Show("岗位必须录入!")
            Exit Sub
        End If

        Dim Table As Foxtable.Table
        Table = Tables("员工资料")

        ' An unchanged row is not saved again, and only this message is shown.
        If Table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
            MessageBox.Show("当前行未曾修改!")
        Else

            If Tables("员工资料").Current.Item("员工编号") = "" Then

                ' Requires a 系统参数表 row whose 类别 is 员工编码. Its 内容 is the prefix and 流水 is the
                ' running counter.
                Dim Rowd1 As Foxtable.DataRow = DataTables("系统参数表").Find("类别= '员工编码'", "", 0)
                Dim BMD As String
                Dim Row0 As Foxtable.DataRow
                ' The counter is raised until the number is unused. With prefix "E" and 流水 41, the
                ' first try is "E0042". If "E0042" already exists, 流水 becomes 43 and "E0043" is
                ' tried. Format pads to at least four digits, so 10000 gives five.
                Do
                    '计算单号加1
                    Rowd1.Item("流水") = Rowd1.Item("流水") + 1
                    BMD = Rowd1.Item("内容") & Format(Rowd1.Item("流水"), "0000")
                    Row0 = DataTables("员工资料").Find("员工编号 = '" & BMD & "'", "", 0)
                Loop Until Row0 Is Nothing
                Tables("员工资料").Current.Item("员工编号") = BMD
                ' The counter row is saved before the employee table, so a number once issued is
                ' not handed out again.
                Rowd1.Save()

            End If

            ' Saves every pending change in 员工资料, not only the current row.
            DataTables("员工资料").Save()

            MessageBox.Show("记录保存完毕!")

            Dim Button1 As Foxtable.WinForm.Button
            Dim Button2 As Foxtable.WinForm.Button
            Dim Button3 As Foxtable.WinForm.Button
            Dim Button4 As Foxtable.WinForm.Button

            Button1 = e.Form.Controls("Button1")
            Button2 = e.Form.Controls("Button2")
            Button3 = e.Form.Controls("Button3")
            Button4 = e.Form.Controls("Button4")

            ' The four buttons are enabled only after a successful save.
            Button1.Enabled = True
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True

            Table = Nothing
            tt.Select()

        End If

    End Sub

    Public Sub ValueChanged_e9585267(ByVal e As Foxtable.ControlEventArgs)
        Dim ComboBox As Foxtable.WinForm.ComboBox
        ComboBox = e.Form.Controls("ComboBox9")
        Dim Label24 As Foxtable.WinForm.Label

        Label24 = e.Form.Controls("Label24")

        Dim NUM As Foxtable.WinForm.NumericComboBox
        NUM = e.Form.Controls("NumericComboBox1")
        ' Both controls are re-enabled first, so switching away from 计件 restores them. Any value
        ' not listed keeps the old label text.
        NUM.Enabled = True

        Label24.Enabled = True

        Select Case ComboBox.Value
            Case "包月"
                Label24.Text = "包月工资:"
            Case "计时"
                Label24.Text = "小时工资:"
            Case "计件"
                Label24.Text = ""
                Label24.Enabled = False
                NUM.Enabled = False
        End Select

    End Sub

    Public Sub AfterLoad_eb9592f1(ByVal e As Foxtable.FormEventArgs)
        Dim Tree As Foxtable.WinForm.TreeView
        Tree = e.Form.Controls("TreeView1")
        Dim parentN As Integer
        parentN = 0

        Dim parentS As Integer
        parentS = 0

        Dim Node As Foxtable.WinForm.TreeNode
        ' The tree is assumed empty on entry, so 工件 becomes Tree.Nodes(0) and 工序 becomes
        ' Tree.Nodes(1), which are the indexes used to step back to each root below.
        Node = Tree.Nodes.Add("工件", "工件")
        '首先填充所有工件类别
        Dim lstItem As List(Of String)
        lstItem = DataTables("工价标准").GetUniqueValues("", "工件")
        With lstItem
            For Each str As String In lstItem
                Node.Nodes.Add(str)
                ' Each value's child is appended, so the new child is at index parentN. Node is
                ' moved down to it for the leaves and then set back to the root at 523.
                Node = Node.Nodes.Item(parentN)

                Dim rows As List(Of Foxtable.DataRow)
                rows = DataTables("工价标准").Select("工件='" & str & "'", "工件 ASC")

                For Each row As Foxtable.DataRow In rows

                    ' Each leaf reads 工序|工件|工价 for one 工价标准 row in that group.
                    Node.Nodes.Add(row.Item("工序") & "|" & row.Item("工件") & "|" & row.Item("工价"))

                Next

                parentN = parentN + 1
                Node = Tree.Nodes.Item(0)

            Next

        End With
        Node = Tree.Nodes.Add("工序", "工序")
        Dim lstItemS As List(Of String)
        lstItemS = DataTables("工价标准").GetUniqueValues("", "工序")
        With lstItemS
            For Each str As String In lstItemS
                Node.Nodes.Add(str)
                ' Same walk as for 工件, grouped by 工序 and returning to the second root,
                ' Tree.Nodes(1).
                Node = Node.Nodes.Item(parentS)

                Dim rows As List(Of Foxtable.DataRow)
                rows = DataTables("工价标准").Select("工序='" & str & "'", "工序 ASC")

                For Each row As Foxtable.DataRow In rows

                    Node.Nodes.Add(row.Item("工序") & "|" & row.Item("工件") & "|" & row.Item("工价"))

                Next

                parentS = parentS + 1
                Node = Tree.Nodes.Item(1)

            Next

        End With

    End Sub

    Public Sub Click_ec4d670b(ByVal e As Foxtable.ControlEventArgs)
        Dim Result As DialogResult
        Result = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ' The current 工价标准 row is deleted only when Yes is chosen.
        If Result = Windows.Forms.DialogResult.Yes Then
            Tables("工价标准").Current.Delete()
        End If
    End Sub

    Public Sub Click_ec67f289(ByVal e As Foxtable.ControlEventArgs)
        Dim Table As Foxtable.Table
        Table = Tables("往来企业")

        ' Moving to the next 往来企业 row is blocked while the current row has unsaved changes, and
        ' also at the last row.
        If Table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then

            If Table.Position >= Table.Rows.Count - 1 Then
                MessageBox.Show("已经移动到最底部! ")
                Exit Sub
            End If

            Table.Position = Table.Position + 1
        Else
            MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
        End If
        Table = Nothing

    End Sub

    Public Sub Click_ee83070f(ByVal e As Foxtable.ControlEventArgs)
        '此部分处理 当退出前数据未曾保存的处理
        Dim Table As Foxtable.Table
        Table = Tables("工价标准")

        ' An unchanged row closes the form at once. Otherwise, Yes discards the current row's
        ' edits with Reject before closing, and No keeps the form open with the edits intact.
        If Table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
            e.Form.Close()

        Else
            Dim result As DialogResult
            result = MessageBox.Show("当前记录没有被保存!确认放弃么?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.Yes Then
                Tables("工价标准").Current.Reject()
                e.Form.Close()
            Else
                Exit Sub
            End If

        End If

    End Sub

    Public Sub Click_f56ab6d1(ByVal e As Foxtable.ControlEventArgs)
        ' With pending changes on the current 往来企业 row, the event is cancelled and the form stays
        ' open.
        If Tables("往来企业").Current.DataRow.RowState <> Foxtable.DataRowState.Unchanged Then
            e.Cancel = True
            MessageBox.Show("请先保存修改数据后再退出!")
        Else
            e.Form.Close()
        End If

    End Sub

End Module
