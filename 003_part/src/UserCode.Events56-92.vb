' Event handlers for the forms that handle stock in/out slips, partner companies, templates,
' accounts, payroll and piece rates. Most handlers work by setting GlobalProperties.MainTable and
' then filtering or moving the shown table. Tree handlers read the double-clicked node's FullPath
' or Name and turn it into a filter string. Several handlers share the navigation form's
' TreeView2/TreeView3 and TextBox3, and the AllowEdit flags on 出入库汇总 and 出入库明细, which gate when
' slip lines can be edited. Option Compare Text makes every string comparison here ignore case.
Option Compare Text

Imports Foxtable
Imports Foxtable.GlobalProperties

Partial Public Module UserCode
	
	Public Sub ValueChanged_568c8d42(ByVal e As Foxtable.ControlEventArgs)
		Functions.Execute("取工作量",1)
	End Sub
	
	Public Sub Click_59bc7ff4(ByVal e As Foxtable.ControlEventArgs)
		Dim Box1 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox1")
		' Sums 小计 over the detail rows of the template in TextBox1, writes the total to the
		' current summary row's 单价, then appends a blank detail row for the same template. The sum
		' runs before AddNew, so the new row is not counted: lines of 10 and 5.5 give 单价 15.5.
		Dim Rows = DataTables("模板明细").Select("[模板编号] = '" & Box1.Value & "'")
		Dim ss As Double = 0
		For Each Row As Foxtable.DataRow In Rows
			ss = ss + Row("小计")
		Next
		Tables("模板汇总").Current("单价") = ss
		Tables("模板明细").AddNew()
		Tables("模板明细").Current("模板编号") = Box1.Value
	End Sub
	
	Public Sub Click_5d9032ef(ByVal e As Foxtable.ControlEventArgs)
		Dim TreeView2 As Foxtable.WinForm.TreeView = Forms("导航").Controls("TreeView2")

		' MainTable is set before the record grid opens. TreeView2 is rebuilt grouped by 操作员, and
		' a "加载全部记录" node goes at index 0, which the node handlers match by name to clear the
		' filter.
		GlobalProperties.MainTable = Tables("出入库汇总")
		Tables("出入库汇总").OpenRecordGrid(0)
		TreeView2.Nodes.Clear()
		TreeView2.BuildTree("出入库汇总", "操作员", "", "")
		TreeView2.Nodes.Insert("加载全部记录", "加载全部记录", 0)
	End Sub
	
	
	Public Sub DataFormat_5daec27f(ByVal e As Foxtable.BindingEventArgs)
		' Two fixed decimals: 3.456 is shown as "3.46".
		e.Value = Format(e.Value, "0.00")
	End Sub
	
	Public Sub Click_5e592588(ByVal e As Foxtable.ControlEventArgs)
		Dim Label18 As Foxtable.WinForm.Label = e.Form.Controls("Label18")
		Label18.Text = ""
		' Only the operator who entered the current slip may add lines. Under Option Compare Text
		' this name match ignores case.
		If Tables("出入库汇总").Current("操作员") <> Foxtable.GlobalProperties.User.Name Then
			MessageBox.Show("该工单不是您录入的工单,您无权增加新记录!")
			Exit Sub
		End If
		Dim dbtable = Tables("出入库明细")
		' Only a slip not yet saved may take new lines. Every saved slip counts as historical, and
		' lines can only be added by deleting and re-entering the whole slip.
		If Tables("出入库汇总").Current.DataRow.RowState = DataRowState.Added Then
			dbtable.AddNew()
			' The new line is tied to the slip through 出入库单 and stamped with the current time and
			' status 正常.
			dbtable.Current("出入库单") = Tables("出入库汇总").Current("出入库单")
			dbtable.Current("变更日期") = DateTime.Now
			dbtable.Current("状态") = "正常"
		Else
			MessageBox.Show("历史工单不可以随意改加,,若想增加请将整张出入库单删除后重录!")
		End If
		dbtable = Nothing
	End Sub
	
	Public Sub Click_5f5cc981(ByVal e As Foxtable.ControlEventArgs)
		Dim TreeView2 As Foxtable.WinForm.TreeView = Forms("导航").Controls("TreeView2")
		' Same steps as the 操作员 view, but the tree lists 往来企业 by 地区分类 then 商家名称, while the main
		' table stays 出入库汇总.
		GlobalProperties.MainTable = Tables("出入库汇总")
		Tables("出入库汇总").OpenRecordGrid(0)
		TreeView2.Nodes.Clear()
		TreeView2.BuildTree("往来企业", "地区分类|商家名称", "", "")
		TreeView2.Nodes.Insert("加载全部记录", "加载全部记录", 0)
	End Sub
	
	Public Sub Click_67f1ebb9(ByVal e As Foxtable.ControlEventArgs)
		Dim result = MessageBox.Show("确认是否真的要删除?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
		' The current 往来企业 row is deleted only on Yes.
		If result = DialogResult.Yes Then
			Tables("往来企业").Current.Delete()
		End If
	End Sub
	
	Public Sub Click_6823bc11(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close()
	End Sub
	
	Public Sub NodeMouseDoubleClick_6877815d(ByVal e As Foxtable.TreeViewEventArgs)
		Dim box3 As Foxtable.WinForm.TextBox = Forms("导航").Controls("TextBox3")

		' Any node double-click clears the 模板汇总 filter and reports the row count in TextBox3.
		GlobalProperties.MainTable = Tables("模板汇总")
		Dim Filter As String
		Dim table1 = Tables("模板汇总")
		Filter = ""
		table1.Filter = Filter
		box3.Value = "本次查询表中共有" & table1.Rows.Count & "条记录"
	End Sub
	
	Public Sub DoubleClick_6877815d(ByVal e As Foxtable.ControlEventArgs)
		' The Opened check keeps a second double-click from reopening a form that is already open.
		If Forms("模板操作").Opened = False Then
			Forms("模板操作").Open(Int32.MaxValue, Int32.MaxValue)
		End If
	End Sub
	
	Public Sub Click_692d6453(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("出入库汇总")
		' Without a current row there is nothing to move. Position 0 reports the top instead of
		' stepping to -1.
		If dbtable.Current Is Nothing Then Exit Sub
		If dbtable.Position <= 0 Then
			MessageBox.Show("已经移动到最顶部! ")
		Else
			dbtable.Position -= 1
		End If
		dbtable = Nothing
	End Sub
	
	
	Public Sub NodeMouseDoubleClick_6c9b899c(ByVal e As Foxtable.TreeViewEventArgs)
		Dim child As Foxtable.DataRow

		' The company picker handles two tree shapes. One is a flat "临时检索" list whose level-0 node
		' names end in "|商家编码". The other is a category tree whose FullPath reads
		' category\value\name|code. The company found is copied into each of the three target
		' forms that is open.
		Dim TreeView1 As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
		Dim rootnode As Foxtable.WinForm.TreeNode = TreeView1.Nodes(0)
		Dim FullPath As String
		Dim Filter As String = ""

		If e.Node.Level = 0 Then
			'临时检索
			If rootnode.Text = "临时检索" Then

				Dim array() As String

				' The root node carries no code, so double-clicking it does nothing.
				If e.Node.Name = "临时检索" Then Exit Sub
				' array(1) is the code after the "|", so a name of "Name|C01" looks up 商家编码 =
				' 'C01'.
				array = e.Node.Name.Split("|")
				child = GlobalProperties.DataTables("往来企业").Find("商家编码 = '" + array(1) + "'", "", 0)
				If child Is Nothing = False Then
					If GlobalProperties.Forms("输入出入库单").Opened = True Then
						Dim Row = GlobalProperties.Tables("出入库汇总").Current
						Row("商家名称") = child("商家名称")
						Row("商家编码") = child("商家编码")
						' Once a company is set on the slip, its line table is unlocked for
						' editing.
						GlobalProperties.DataTables("出入库明细").AllowEdit = True
					End If

					If GlobalProperties.Forms("往来帐处理").Opened = True Then
						Dim Row = GlobalProperties.Tables("往来帐").Current
						Row("商家名称") = child("商家名称")
						Row("商家编码") = child("商家编码")
					End If

					If GlobalProperties.Forms("模板操作").Opened = True Then
						Dim DropBox1 As Foxtable.WinForm.DropDownBox = GlobalProperties.Forms("模板操作").Controls("DropBox1")
						Dim box8 As Foxtable.WinForm.TextBox = GlobalProperties.Forms("模板操作").Controls("TextBox8")
						DropBox1.Text = child("商家名称")
						box8.Value = child("商家编码")

					End If

				End If
				e.Form.Close()
				Exit Sub
			End If

			' A level-0 node in the category tree closes the picker without choosing a company.
			e.Form.Close()
		Else
			Dim array() As String
			FullPath = e.Node.FullPath
			array = FullPath.Split("\")
			Select Case e.Node.Level
				Case 1
					' Level-1 nodes are group headers: the handler exits and the picker stays
					' open.
					Exit Sub
				Case 2
					Dim array1() As String
					Dim Sta As String

					' FullPath "地区分类\East\Name|C01" splits into array(0)="地区分类", array(1)="East",
					' array1(1)="C01", and gives the filter 地区分类='East' And 商家编码='C01'.
					array1 = array(2).Split("|")
					Select Case array(0)
						Case "加载全部记录"
						Case "地区分类"
							Sta = "地区分类='"
							Filter = Sta & array(1) & "' And 商家编码 = '" & array1(1) & "'"
						Case "商家分类"
							Sta = "商家类别='"
							Filter = Sta & array(1) & "' And 商家编码 = '" & array1(1) & "'"
					End Select
			End Select
			If e.Node.Name = "加载全部记录" Then
				Filter = ""
			End If
			child = GlobalProperties.DataTables("往来企业").Find(Filter, "", 0)
			If child Is Nothing = False Then
				If GlobalProperties.Forms("输入出入库单").Opened = True Then
					Dim Row = GlobalProperties.Tables("出入库汇总").Current
					Row("商家名称") = child("商家名称")
					Row("商家编码") = child("商家编码")
					GlobalProperties.DataTables("出入库明细").AllowEdit = True
				End If

				If GlobalProperties.Forms("往来帐处理").Opened = True Then
					Dim Row = GlobalProperties.Tables("往来帐").Current
					Row("商家名称") = child("商家名称")
					Row("商家编码") = child("商家编码")
				End If

				If GlobalProperties.Forms("模板操作").Opened = True Then
					Dim DropBox1 As Foxtable.WinForm.DropDownBox = GlobalProperties.Forms("模板操作").Controls("DropBox1")
					Dim box8 As Foxtable.WinForm.TextBox = GlobalProperties.Forms("模板操作").Controls("TextBox8")
					DropBox1.Text = child("商家名称")
					box8.Value = child("商家编码")

				End If

			End If

			e.Form.Close()
		End If
	End Sub
	
	Public Sub DataFormat_6f9f5997(ByVal e As Foxtable.BindingEventArgs)
		' A currency prefix is added: 12.5 is shown as "￥ 12.50".
		e.Value = "￥ " & Format(e.Value, "0.00")
	End Sub
	
	Public Sub NodeMouseDoubleClick_6fdb79f0(ByVal e As Foxtable.TreeViewEventArgs)
		Dim box3 As Foxtable.WinForm.TextBox = Forms("导航").Controls("TextBox3")
		Dim FullPath As String
		Dim array() As String
		Dim Filter As String = ""

		GlobalProperties.MainTable = Tables("往来帐")
		Dim table1 = Tables("往来帐")
		FullPath = e.Node.FullPath
		array = FullPath.Split("\")
		' Level 0 filters by 金额类别, and level 1 also filters by 商家名称. Path "收款\Name" gives
		' [金额类别]='收款' And [商家名称]='Name'. Deeper levels leave the filter empty and show every row.
		Select Case e.Node.Level
			Case 0
				Filter = "[金额类别] = '" + array(0) + "'"
			Case 1
				Filter = "[金额类别]  = '" + array(0) + "' And [商家名称] = '" + array(1) + "'"
		End Select
		If e.Node.Name = "加载全部记录" Then
			Filter = ""
		End If
		table1.Filter = Filter
		box3.Value = "本次查询表中共有" & table1.Rows.Count & "条记录"
		table1 = Nothing

	End Sub
	
	Public Sub DoubleClick_6fdb79f0(ByVal e As Foxtable.ControlEventArgs)
		' Opens the account form only if it is not already open.
		If Forms("往来帐处理").Opened = False Then
			Forms("往来帐处理").Open(Int32.MaxValue, Int32.MaxValue)
		End If
	End Sub
	
	'企业检索
	Public Sub ModalButtonClick_71506d68(ByVal e As Foxtable.ControlEventArgs)
		'在属性对话框打开后会首先发生ModalButtonClick事件，可通过Cancel参数来阻止打开窗口。
		Forms("企业检索").Open(Int32.MaxValue, Int32.MaxValue)
	End Sub
	
	'总帐生成：弹出窗口选择单位-帐户选择-设置帐期-显示帐期记录-生成数据
	Public Sub ValueChanged_71506d68(ByVal e As Foxtable.ControlEventArgs)
		Dim DropBox1 As Foxtable.WinForm.DropDownBox = e.Form.Controls("DropBox1")
		Dim GroupBox2 As Foxtable.WinForm.GroupBox = e.Form.Controls("GroupBox2")
		' Captions the group with the chosen value, e.g. "A" becomes "A-总帐".
		GroupBox2.Text = DropBox1.Value & "-总帐"
	End Sub
	
	Public Sub Click_755db840(ByVal e As Foxtable.ControlEventArgs)
		' The local named TreeView2 holds the navigation form's TreeView3, so this rebuild leaves
		' TreeView2 unchanged.
		Dim TreeView2 As Foxtable.WinForm.TreeView = Forms("导航").Controls("TreeView3")
		GlobalProperties.MainTable = Tables("出入库汇总")
		Tables("出入库汇总").OpenRecordGrid(0)
		TreeView2.Nodes.Clear()
		TreeView2.BuildTree("往来企业", "地区分类|商家名称", "", "")
		TreeView2.Nodes.Insert("加载全部记录", "加载全部记录", 0)
	End Sub
	
	Public Sub AfterLoad_77906b12(ByVal e As Foxtable.FormEventArgs)
		Dim ListBox1 As Foxtable.WinForm.ListBox = e.Form.Controls("ListBox1")
		
		
		Dim List As List(Of String)
		' First lists each distinct non-empty 帐期 already stored in 员工工资.
		List = GlobalProperties.DataTables("员工工资").GetUniqueValues("", "帐期")
		Dim a, t1 As String
		For Each a In List
			If (ListBox1.Items.Contains(a) = False) And (a <> "") Then
				ListBox1.Items.Add(a)
			End If
		Next
		
		Dim b As DateTime
		' Then adds five yyyyMM periods, from two months before today to two after, skipping any
		' already listed. Month 11 of year N gives N09, N10, N11, N12 and (N+1)01.
		For i As Integer = -2 To 2
			b = DateTime.Today.AddMonths(i)
			t1 = Format(b.Year,"0000") & Format(b.Month,"00")
			If (ListBox1.Items.Contains(t1) = False) And (t1 <> "") Then
				ListBox1.Items.Add(t1)
			End If
		Next
		
		
	End Sub
	
	
	'根据当前选定帐户加载汇总数据
	Public Sub NodeMouseDoubleClick_77a752e6(ByVal e As Foxtable.TreeViewEventArgs)
		Dim array() As String
		Dim Filter As String = ""
		
		GlobalProperties.MainTable = Tables("员工薪资数据")
		
		Dim table1 = Tables("员工薪资数据")
		Dim FullPath As String
		FullPath = e.Node.FullPath
		array = FullPath.Split("\")
		Select Case e.Node.Level
			Case 0
				' Apostrophes in the name are doubled so the quoted filter stays well formed:
				' O'Neil becomes 'O''Neil'. Nodes below level 0 leave the filter empty.
				Filter = "[姓名] = '" & Replace(array(0), "'", "''") & "'"
		End Select
		If e.Node.Name = "加载全部记录" Then
			Filter = ""
		End If
		table1.Filter = Filter
		table1 = Nothing
	End Sub
	
	Public Sub ModalButtonClick_797fa544(ByVal e As Foxtable.ControlEventArgs)
		'出入库单引用汇总表会员编号时，只有操作者录入的出入库单才可以随意修改，此时,出入库明细表将可以编辑
		If Tables("出入库汇总").AllowEdit = False Then
			
		Else
			Forms("企业检索").Open(Int32.MaxValue, Int32.MaxValue)
			e.Cancel = True
		End If

	End Sub
	
	'单单构件的自动合算（出入库单）
	'新建、读取时计算最新总价
	Public Sub TextChanged_7ae7c7f9(ByVal e As Foxtable.ControlEventArgs)
		Dim Box1 As Foxtable.WinForm.TextBox = Forms("输入出入库单").Controls("TextBox1")
		' The slip total is the sum of 小计 over every line whose 出入库单 matches TextBox1, shown in
		' TextBox5.
		Dim dSum As Double = DataTables("出入库明细").Compute( "Sum(小计)","[出入库单] = '" & Box1.Value & "'")
		Dim Box5 As Foxtable.WinForm.TextBox = Forms("输入出入库单").Controls("TextBox5")
		Box5.Value = dSum
	End Sub
	
	Public Sub Click_7f6dc931(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("员工薪资数据")
		' Rows.Count - 1 is the index of the last row.
		dbtable.Position = dbtable.Rows.Count-1
		dbtable = Nothing
	End Sub
	
	
	Public Sub Click_82c6183d(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("库存")
		' An unchanged row closes at once. Otherwise No keeps the form open, and Yes rejects the
		' row's edits, locks 库存 and closes.
		If dbtable.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
			e.Form.Close()
		Else
			Dim result = MessageBox.Show("该费用没有保存,是否放弃?", "提示", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			If result = DialogResult.No Then Exit Sub
			dbtable.Current.Reject()
			dbtable.AllowEdit = False
			e.Form.Close()
			dbtable = Nothing
		End If

	End Sub
	
	'员工信息录入中添加一些检索功能
	Public Sub Click_86af8960(ByVal e As Foxtable.ControlEventArgs)
		Dim Box1 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox1")
		Dim Value As String = Box1.Value
		Dim dbtable = Tables("员工资料")
		
		' An empty box removes the filter and shows every employee.
		If Value = "" Then
			dbtable.Filter = ""
			Exit Sub
		End If
		' The text is wrapped in * wildcards and matched with Like against six columns. "ab" gives
		' 员工编号 Like '*ab*' Or 姓名 Like '*ab*' and so on.
		Value = "'*" & Value & "*'"
		dbtable.Filter = "员工编号 Like " & Value & " Or 姓名 Like " & Value & " Or 性别 Like " & Value & " Or 身份证 Like " & Value & " Or 毕业院校 Like " & Value & " Or 计薪方式 Like " & Value
	End Sub

	Public Sub AfterLoad_8a531317(ByVal e As Foxtable.FormEventArgs)
		Dim ComboBox1 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox1")
		Dim ComboBox2 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox2")
		Dim ComboBox3 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox3")
		Dim ComboBox4 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox4")
		Dim ComboBox5 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox5")
		Dim ComboBox6 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox6")
		Dim ComboBox7 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox7")
		Dim ComboBox8 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox8")
		Dim ComboBox9 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox9")

		' Gender, education and pay method use fixed lists. The other lists come from distinct
		' values already stored in 员工资料, and 工序 comes from 工价标准.
		ComboBox1.ComboList = "男|女"
		ComboBox2.ComboList = "博士|研究生|本科|大专|高中|初中|无"
		ComboBox3.ComboList = GlobalProperties.DataTables("员工资料").GetComboListString("部门", "", "")
		ComboBox4.ComboList = GlobalProperties.DataTables("员工资料").GetComboListString("班组", "", "")
		ComboBox5.ComboList = GlobalProperties.DataTables("员工资料").GetComboListString("职务", "", "")
		ComboBox6.ComboList = GlobalProperties.DataTables("工价标准").GetComboListString("工序", "", "")
		ComboBox7.ComboList = GlobalProperties.DataTables("员工资料").GetComboListString("用工形式", "", "")
		ComboBox8.ComboList = GlobalProperties.DataTables("员工资料").GetComboListString("开户行", "", "")
		ComboBox9.ComboList = "计件|计时|包月"

		GlobalProperties.MainTable = Tables("员工资料")
		Tables("员工资料").OpenRecordGrid(0)
	End Sub

	Public Sub Click_8ab24848(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("员工薪资数据")
		' Jumps to the first row.
		dbtable.Position = 0
		dbtable = Nothing
	End Sub
	
	
	Public Sub Click_8b868bc3(ByVal e As Foxtable.ControlEventArgs)
		Dim doc As Foxtable.PrintDoc = e.Form.GernatePrintDoc()
		doc.Preview()
	End Sub
	
	
	Public Sub Click_8b89d26b(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("出入库汇总")
		' Moves down one row, with no end-of-table message.
		dbtable.Position += 1
		dbtable = Nothing
	End Sub
	
	Public Sub Click_8cc321e2(ByVal e As Foxtable.ControlEventArgs)
		Dim Button1 As Foxtable.WinForm.Button = e.Form.Controls("Button1")
		Dim Button2 As Foxtable.WinForm.Button = e.Form.Controls("Button2")
		Dim Button3 As Foxtable.WinForm.Button = e.Form.Controls("Button3")
		Dim Button4 As Foxtable.WinForm.Button = e.Form.Controls("Button4")
		Dim dbTable = Tables("工价标准")
		
		' All four buttons are disabled before the new 工价标准 row is added.
		Button1.Enabled = False
		Button2.Enabled = False
		Button3.Enabled = False
		Button4.Enabled = False
		
		dbTable.AddNew()
		dbTable = Nothing
	End Sub

	Public Sub Click_8cee34d6(ByVal e As Foxtable.ControlEventArgs)
		Dim Str As String = e.Form.Controls("TextBox1").Text
		Dim filter As String
		Dim RateRows As List(Of Foxtable.DataRow)
		Dim Row As Foxtable.DataRow

		Dim TreeView1 As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
		TreeView1.Nodes.Clear()

		' Empty search text selects every rate row, sorted by 工序.
		If Str = "" Then
			filter = ""
		Else
			Str = "'*" + Str + "*'"
			filter = "工件 Like " + Str + " Or 工序 Like " & Str
		End If

		RateRows = GlobalProperties.DataTables("工价标准").Select(filter, "工序 ASC")

		TreeView1.Nodes.Add("临时检索", "临时检索")

		For Each Row In RateRows
			' Each matching row becomes a level-0 node whose name and text are both "工序|工件|工价".
			TreeView1.Nodes.Add(Row("工序") & "|" & Row("工件") & "|" & Row("工价"), Row("工序") & "|" & Row("工件") & "|" & Row("工价"))
		Next

		' Inserted last, at index 0, so "加载全部记录" comes before "临时检索" and the rate nodes.
		TreeView1.Nodes.Insert("加载全部记录", "加载全部记录", 0)

	End Sub
	
	Public Sub Click_8fd7d717(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("员工资料")
		' Same top check as the other move-up buttons, for 员工资料.
		If dbtable.Position <= 0 Then
			MessageBox.Show("已经移动到最顶部! ")
		Else
			dbtable.Position -=  1
		End If
		dbtable = Nothing
	End Sub
	
	Public Sub AfterClose_92450001(ByVal e As Foxtable.FormEventArgs)
		' After the slip form closes, the related line table under 出入库汇总 is shown again.
		GlobalProperties.Tables("出入库汇总.出入库明细").Visible = True
	End Sub
	
	Public Sub BeforeClose_92450001(ByVal e As Foxtable.FormEventArgs)
		' Closing the slip form locks both the summary and the line tables, so a later open starts
		' read-only.
		GlobalProperties.DataTables("出入库汇总").AllowEdit = False
		GlobalProperties.DataTables("出入库明细").AllowEdit = False
	End Sub
	
	Public Sub TimerTick_92450001(ByVal e As Foxtable.FormEventArgs)
		Dim Label12 As Foxtable.WinForm.Label = e.Form.Controls("Label12")
		' Each timer tick shows the current time in Label12.
		Label12.Text = DateTime.Now()
	End Sub
	
	Public Sub Click_92c06cc2(ByVal e As Foxtable.ControlEventArgs)
		Dim dbtable = Tables("模板汇总")
		' Same top check, for 模板汇总.
		If dbtable.Position <= 0 Then
			MessageBox.Show("已经移动到最顶部! ")
		Else
			dbtable.Position -= 1
		End If
		dbtable = Nothing
	End Sub
End Module
