' Event handlers for the forms of a Foxtable application. They cover ledger totals per trading
' partner, stock slip entry, piece-rate and employee record maintenance, payroll navigation and a
' partner tree. Each handler finds its controls by name on e.Form, or reaches tables and forms
' through Foxtable.GlobalProperties, so those names must exist. The handlers share no variables.
' They work together through table state (current row, RowState, Position, Filter, MainTable) and
' through the Enabled state of Button1 to Button4. Option Compare Text makes string = comparisons
' in this module ignore case, so "rk" matches "RK".
Option Compare Text

Partial Public Module UserCode

    #Region " 控件事件 "


	''' <summary>
	''' 在窗体的控件的值发生改变后发生
	''' </summary>
	Public Sub ValueChanged_40340f03(ByVal e As Foxtable.ControlEventArgs)
		' An empty selection returns early, so clearing the control leaves the totals from the
		' previous partner on screen.
		If e.Sender.Text = "" Then Exit Sub
		'获得窗体对象
		Dim textbox001 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox001")
		Dim textbox002 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox002")
		Dim textbox003 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox003")
		Dim textbox04 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox04")
		Dim textbox05 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox05")
		Dim DropBox1 As Foxtable.WinForm.DropDownBox = e.Form.Controls("DropBox1")
		Dim groupbox2 As Foxtable.WinForm.GroupBox = e.Form.Controls("GroupBox2")
		
		Dim total As Double
		Dim ba As Double
		Dim dt As Foxtable.DataTable = Foxtable.GlobalProperties.DataTables("往来帐")
		total = 0d
		' Each Compute sums 金额 for the sender's partner code, counting only rows whose 状态 is 正常.
		' The net is receivables minus receipts minus payables plus payments. For example, 1000 -
		' 300 - 500 + 200 = 400 is what appears in TextBox05.
		ba = dt.Compute("Sum(金额)","[金额类别] = '应收款' And [状态]='正常'  And [商家编码]='" & e.Sender.Value & "'")
		textbox001.Value = Format(ba,"0.00")
		total = total + ba
		ba = dt.Compute("Sum(金额)","[金额类别] = '收款' And [状态]='正常' And [商家编码]='" & e.Sender.Value & "'")
		textbox002.Value = Format(ba,"0.00")
		total = total - ba
		ba = dt.Compute("Sum(金额)","[金额类别] = '应付款' And [状态]='正常' And [商家编码]='" & e.Sender.Value & "'")
		textbox003.Value = Format(ba,"0.00")
		total = total - ba
		
		ba = dt.Compute("Sum(金额)","[金额类别] = '付款'And [状态]='正常'  And [商家编码]='" & e.Sender.Value & "'")
		textbox04.Value = Format(ba,"0.00")
		total = total + ba
		
		textbox05.Value = Format(total,"0.00")
		' The title is built from DropBox1.Value, while the sums above filter on e.Sender.Value.
		groupbox2.Text = DropBox1.Value & "-总帐"
	End Sub
	''' <summary>
	''' 在窗体的控件的值发生改变后发生
	''' </summary>
	Public Sub ValueChanged_4106ec48(ByVal e As Foxtable.ControlEventArgs)
		Dim table As Foxtable.Table = Foxtable.GlobalProperties.Tables("往来帐")
		Dim combobox4 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox4")
		Dim textbox2 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox2")
		' Any value change unlocks both cheque columns and their two input controls; nothing in
		' this handler locks them again.
		Table.Cols("支票开户行").AllowEdit = True
		Table.Cols("支票号").AllowEdit = True
		combobox4.Enabled = True
		textbox2.Enabled = True
	End Sub
	''' <summary>
	''' 读取记录后发生
	''' </summary>
	Public Sub DataFormat_422f4e9c(ByVal e As Foxtable.BindingEventArgs)
		Dim label4 As Foxtable.WinForm.Label = Foxtable.GlobalProperties.Forms("打印出入库单").Controls("Label4")
		Dim label1 As Foxtable.WinForm.Label = Foxtable.GlobalProperties.Forms("打印出入库单").Controls("Label1")
		' Substring(0,2) reads the first two characters, the slip type, so the label text must be at
		' least two characters long or this throws. For example, "RK01" gives "RK".
		If label1.Text.Substring(0,2)= "RK" Then 
			label4.Text = "入 库 单"
			MessageBox.Show ("入库单" & label1.Text.Substring(0,2))
		End If
		 
		' The two checks are independent, but a two-character prefix can equal at most one of "RK"
		' and "CK". Any other prefix leaves Label4 unchanged and shows no message.
		If label1.Text.Substring(0,2)= "CK" Then 
			label4.Text = "出 库 单"
			MessageBox.Show ("出库单" & label1.Text.Substring(0,2))
		End If
		
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_424d1151(ByVal e As Foxtable.ControlEventArgs)
		Dim result As DialogResult = MessageBox.Show("确认是否真的要删除?","提示",MessageBoxButtons.YesNo,MessageBoxIcon.Question)
		If result = DialogResult.Yes Then 
		    ' The delete acts on the current row of the 模板明细 child table and runs only when the
		    ' user answers Yes.
		    Foxtable.GlobalProperties.Tables("模板汇总.模板明细").Current.Delete()
		    MessageBox.Show("该记录删除完毕?")
		End If
	End Sub
	''' <summary>
	''' 在窗体的控件的值发生改变后发生
	''' </summary>
	Public Sub ValueChanged_441ecaea(ByVal e As Foxtable.ControlEventArgs)
		'获得当前窗体控件！
		Dim combobox3 As Foxtable.WinForm.ComboBox = e.Form.Controls("ComboBox3")
		
		' The value is expected to look like "name/code", and Split("/") puts the text after the
		' first slash in Item(1). For example, "螺丝/A001" gives Item(1) = "A001"; with more
		' slashes, only the second segment is used.
		If combobox3.Value.Contains("/")=False then exit Sub
		
		Dim Item() As String
		Item = combobox3.Value.Split("/")
		' Nothing is copied while 出入库汇总 is read-only, so a locked slip cannot receive stock data.
		If Foxtable.GlobalProperties.DataTables("出入库汇总").AllowEdit= False then exit sub
		'在库存表中查找用户选择的材料的记录！
		Dim dr As Foxtable.DataRow
		' Find returns one matching 库存 row, or Nothing when the code is unknown, and the handler
		' then stops without touching the detail row.
		dr = Foxtable.GlobalProperties.DataTables("库存").Find("货品编码='" & Item(1) & "'")
		If dr Is Nothing then exit sub
		Dim row As Foxtable.Row =  Foxtable.GlobalProperties.Tables("出入库汇总.出入库明细").Current
		
		row("货品名称") = dr("货品名称")
		row("货品编码") = dr("货品编码")
		row("单位") = dr("单位")
		row("单价") = dr("单价")
		' The target column 仓库 is filled from the source column 存放仓库; the other four columns share
		' names in both tables.
		row("仓库")    = dr("存放仓库")
		
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_4719c584(ByVal e As Foxtable.ControlEventArgs)
		Dim button1 As Foxtable.WinForm.Button = e.Form.Controls("Button1")
		Dim button2 As Foxtable.WinForm.Button = e.Form.Controls("Button2")
		Dim button3 As Foxtable.WinForm.Button = e.Form.Controls("Button3")
		Dim button4 As Foxtable.WinForm.Button = e.Form.Controls("Button4")
		'检测工件，工序和单价是否为空或0，都为“”或0就重新输入
		Dim Row As Foxtable.Row =  Foxtable.GlobalProperties.Tables("工价标准").Current
		' The checks run in a fixed order: 工件, then 工序, then 工价. Only the first failure is
		' reported, and the row is left unsaved.
		If Row("工件") = "" Then
			MessageBox.Show("工件不能为空值!")
			Exit Sub
		End If
		If Row("工序") = "" Then
			MessageBox.Show("工序不能为空值!")
			Exit Sub
		End If
		If Row("工价") = 0 Then
			MessageBox.Show("工价不能为0!")
			Exit Sub
		End If
		
		' The buttons are enabled once validation passes, before the unchanged check, so they come
		' back even when nothing is saved.
		button1.Enabled = True
		button2.Enabled = True
		button3.Enabled = True
		button4.Enabled = True
		'判断是否有该记录存在，错误：该记录未曾修改！
		'检错：未曾修改
		If Foxtable.GlobalProperties.Tables("工价标准").Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
			MessageBox.Show("该记录未曾修改,不用再保存!:) ")
			Exit Sub
		End If
		'保存记录
		Foxtable.GlobalProperties.Tables("工价标准").Current.Save()
		'提示保存
		MessageBox.Show("新增记录保存完毕!")
		
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_474b8a78(ByVal e As Foxtable.ControlEventArgs)
		Dim table As Foxtable.Table = Foxtable.GlobalProperties.Tables("工价标准")
		'判断是否有该记录存在，错误：该记录未曾修改！
		'检错：未曾修改
		If Table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
			MessageBox.Show("该记录未曾修改,无法撤销!:) ")
			Exit Sub
		End If
		Foxtable.GlobalProperties.Tables("工价标准").Current.Reject()
		'提示保存
		MessageBox.Show("已经撤销修改!:) ")
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_4a3ca4df(ByVal e As Foxtable.ControlEventArgs)
		
		Dim textbox2 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox2")
		Dim table As Foxtable.Table= Foxtable.GlobalProperties.Tables("工价标准")
		Dim searchString As String = textbox2.Value
		If searchString = ""  Then 
			table.Filter = ""
			Exit Sub
		End If
		' The text is wrapped in wildcards and quotes for a contains-style match. For example, "轴"
		' gives the filter "工件 Like '*轴*' Or 工序 Like '*轴*'". An empty box clears the filter.
		searchString = "'*" & searchString & "*'"
		Table.Filter = "工件 Like " & searchString & " Or 工序 Like " & searchString
	End Sub
	''' <summary>
	''' 在改变控件选中项后发生
	''' </summary>
	Public Sub SelectedIndexChanged_4ab9e7fe(ByVal e As Foxtable.ControlEventArgs)
		' 获得navbar对象
		Dim navbar1 As Foxtable.WinForm.NavBar = e.Form.Controls("NavBar1")
		'关闭窗体
		For Each _Form As Foxtable.WinForm.Form In Foxtable.GlobalProperties.Forms
			' Every form except 菜单 is closed before the new page is set up, so only the menu stays
			' open.
			If _Form.Name <> "菜单" Then
				If _Form.Opened Then _Form.Close
			End If
		Next
		Select Case  Navbar1.SelectedPage.ButtonText
		Case "员工信息维护"
			Dim Treeview1 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView1")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工资料")
			Foxtable.GlobalProperties.Tables("员工资料").OpenRecordGrid()
			Foxtable.GlobalProperties.Tables("员工资料").AutoSizeCols(2)
			Treeview1.Nodes.Clear()
			' The "|" in the column list sets the tree levels, here 部门 then 姓名. The inserted node
			' goes to index 0, so "加载全部记录" is listed first.
			Treeview1.BuildTree("员工资料","部门|姓名","","")
			Treeview1.Nodes.insert("加载全部记录","加载全部记录",0)
		Case "工价标准维护"
			Dim Treeview2 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView2")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("工价标准")
			Foxtable.GlobalProperties.Tables("工价标准").OpenRecordGrid()
			Treeview2.Nodes.Clear()
			Treeview2.BuildTree("工价标准","工序|工件","","")
			Treeview2.Nodes.insert("加载全部记录","加载全部记录",0)
		Case "员工工作量录入"
			Dim Treeview3 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView3")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工薪资数据")
			Foxtable.GlobalProperties.Tables("员工薪资数据").OpenRecordGrid()
			Treeview3.Nodes.Clear()
			Treeview3.BuildTree("员工薪资数据","姓名","","")
			Treeview3.Nodes.insert("加载全部记录","加载全部记录",0)
		Case "计算员工工资"
			Dim Treeview5 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView5")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工工资")
			Foxtable.GlobalProperties.Tables("员工工资").AutoSizeCols(2)
			Foxtable.GlobalProperties.Tables("员工工资").OpenRecordGrid()
			Treeview5.Nodes.Clear()
			'当前表
			Treeview5.BuildTree("员工工资","部门|员工姓名|帐期","","")
			Treeview5.Nodes.insert("加载全部记录","加载全部记录",0)
			Foxtable.GlobalProperties.Tables("员工工资.员工薪资数据").AutoSizeCols(2)
		Case "员工工资查询及统计"
			Dim Treeview4 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView4")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工工资")
			Foxtable.GlobalProperties.Tables("员工工资").AutoSizeCols(2)
			Foxtable.GlobalProperties.Tables("员工工资").OpenRecordGrid()
			Treeview4.Nodes.Clear()
			'当前表
			Treeview4.BuildTree("员工工资","部门|员工姓名|帐期","","")
			Treeview4.Nodes.insert("加载全部记录","加载全部记录",0)
			Foxtable.GlobalProperties.Tables("员工工资.员工薪资数据").AutoSizeCols(2)
		End Select
	End Sub
	''' <summary>
	''' 在双击控件后发生
	''' </summary>
	Public Sub DoubleClick_4ab9e7fe(ByVal e As Foxtable.ControlEventArgs)
		'关闭所有窗体
		For Each  _Form As Foxtable.WinForm.Form In Foxtable.GlobalProperties.Forms
			If _Form.Name <> "菜单" Then
				If _Form.Opened Then _Form.Close
			End If
		Next
		Dim Navbar1 As Foxtable.WinForm.NavBar = e.Form.Controls("NavBar1")
		' Double-click repeats the page setup and then opens the page's form. The 员工信息维护 and
		' 工价标准维护 cases do not rebuild a tree here.
		select case Navbar1.SelectedPage.ButtonText
		Case "员工信息维护"
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工资料")
			Foxtable.GlobalProperties.Tables("员工资料").OpenRecordGrid()
			Foxtable.GlobalProperties.Tables("员工资料").AutoSizeCols(2)
			Foxtable.GlobalProperties.Forms("员工资料维护").Open(Int32.Maxvalue, Int32.Maxvalue)
		Case "工价标准维护"
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("工价标准")
			Foxtable.GlobalProperties.Tables("工价标准").OpenRecordGrid()
			Foxtable.GlobalProperties.Tables("工价标准").AutoSizeCols(2)
			Foxtable.GlobalProperties.Forms("工件标准维护").Open(Int32.Maxvalue, Int32.Maxvalue)
		Case "员工工作量录入"
			Dim Treeview3 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView3")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工薪资数据")
			Foxtable.GlobalProperties.Tables("员工薪资数据").OpenRecordGrid()
			Treeview3.Nodes.Clear()
			Treeview3.BuildTree("员工薪资数据","姓名","","")
			Treeview3.Nodes.insert("加载全部记录","加载全部记录",0)
			Foxtable.GlobalProperties.Forms("员工工作量").Open(Int32.Maxvalue, Int32.Maxvalue)
		Case "员工工资查询及统计"
			Dim Treeview4 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView4")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工工资")
			Foxtable.GlobalProperties.Tables("员工工资").AutoSizeCols(2)
			Foxtable.GlobalProperties.Tables("员工工资").OpenRecordGrid()
			Treeview4.Nodes.Clear()
			'当前表
			Treeview4.BuildTree("员工工资","部门|员工姓名|帐期","","")
			Treeview4.Nodes.insert("加载全部记录","加载全部记录",0)
			Foxtable.GlobalProperties.Tables("员工工资.员工薪资数据").AutoSizeCols(2)
			Foxtable.GlobalProperties.Forms("工资统计").Open(Int32.Maxvalue, Int32.Maxvalue)
		Case "计算员工工资"
			Dim Treeview5 As Foxtable.WinForm.TreeView  = e.Form.Controls("TreeView5")
			Foxtable.GlobalProperties.MainTable = Foxtable.GlobalProperties.Tables("员工工资")
			Foxtable.GlobalProperties.Tables("员工工资").AutoSizeCols(2)
			Foxtable.GlobalProperties.Tables("员工工资").OpenRecordGrid()
			Treeview5.Nodes.Clear()
			'当前表
			Treeview5.BuildTree("员工工资","部门|员工姓名|帐期","","")
			Treeview5.Nodes.insert("加载全部记录","加载全部记录",0)
			Foxtable.GlobalProperties.Tables("员工工资.员工薪资数据").AutoSizeCols(2)
			Foxtable.GlobalProperties.Forms("计算员工工资").Open(Int32.Maxvalue, Int32.Maxvalue)
		End Select

	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_4b6643e4(ByVal e As Foxtable.ControlEventArgs)
		'判断是否有该记录存在，错误：该记录未曾修改！
		Dim table As Foxtable.Table = Foxtable.GlobalProperties.Tables("员工资料")
		'检错：未曾修改
		If table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
			MessageBox.Show("该记录未曾修改,无法撤销!:) ")
			Exit Sub
		End If
		' The buttons are re-enabled only after a successful Reject; the unchanged exit leaves
		' them as they are, for example still disabled after Click_53a51720.
		Foxtable.GlobalProperties.Tables("员工资料").Current.Reject()
		'提示保存
		MessageBox.Show("已经撤销修改!:) ")
		
		Dim button1 As Foxtable.WinForm.Button = e.Form.Controls("Button1")
		Dim button2 As Foxtable.WinForm.Button = e.Form.Controls("Button2")
		Dim button3 As Foxtable.WinForm.Button = e.Form.Controls("Button3")
		Dim button4 As Foxtable.WinForm.Button = e.Form.Controls("Button4")
		button1.Enabled = True
		button2.Enabled = True
		button3.Enabled = True
		button4.Enabled = True
	End Sub
	''' <summary>
	''' 在窗体加载后发生
	''' </summary>
	Public Sub AfterLoad_4bfca8dd(ByVal e As Foxtable.FormEventArgs)
		Dim listbox1 As Foxtable.WinForm.ListBox = e.Form.Controls("ListBox1")    '获取基本物件
		' The first argument of GetUniqueValues is left empty, so distinct 帐期 values are read from
		' all rows.
		Dim List As List(Of String) = Foxtable.GlobalProperties.DataTables("员工工资").GetUniqueValues(,"帐期")    '筛选出帐期数据 ,第一个逗号前为筛选条件！
		Dim D1 As String
		Dim D As String
		For each D In List    '帐期加入ListboxItem
			If Not listbox1.Items.Contains(D) And D<> "" Then
				listbox1.Items.Add(D)
			End If
		Next
		For i as Integer = -2 To 2
			' Each entry is a four-digit year followed by a two-digit month, so month 3 ends in
			' "03". i runs from -2 to 2, adding five months centred on today. Contains skips any
			' month already listed from the table.
			D1 = Format(System.DateTime.Today.AddMonths(i).Year,"0000") & Format(System.DateTime.Today.AddMonths(i).Month,"00")
			If Not listbox1.Items.Contains(D1) And D1 <>"" Then
				listbox1.Items.Add(D1)
			End If
		Next i
		
	End Sub
	''' <summary>
	''' 在窗体的控件的值发生改变后发生
	''' </summary>
	Public Sub ValueChanged_4d3a638c(ByVal e As Foxtable.ControlEventArgs)
		Dim textbox6 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox6")
		Dim Textbox5 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox5")
		' Without a value in TextBox5, TextBox6 keeps its old text.
		If Textbox5.Value Is Nothing Then exit sub
		textbox6.value= Foxtable.ChineseFunctions.CUMoney(Textbox5.Value)
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_4f225ff3(ByVal e As Foxtable.ControlEventArgs)
		Dim table As Foxtable.Table = Foxtable.GlobalProperties.Tables("库存")
		If table.Current.DataRow.RowState = Foxtable.DataRowState.Unchanged Then
			' Position <= 0 also covers -1, when no row is selected. The move happens only while
			' the current row is unchanged, so edits must be saved or undone first.
			If table.Position <= 0 Then
				MessageBox.Show("已经移动到最顶部! ")
				Exit Sub
			End If
			table.Position = table.Position - 1
		Else 
			MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
		End If
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_4fa8c4dd(ByVal e As Foxtable.ControlEventArgs)
		Dim result As DialogResult = MessageBox.Show("确认是否真的要删除?","提示",MessageBoxButtons.YesNo,MessageBoxIcon.Question)
		If result = DialogResult.Yes Then 
		    Foxtable.GlobalProperties.Tables("模板汇总").Current.Delete()
		End If
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_5093d9e1(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_5189d8cf(ByVal e As Foxtable.ControlEventArgs)
		Dim table As Foxtable.Table = Foxtable.GlobalProperties.Tables("出入库汇总")
		' With no current row the handler does nothing. Otherwise it moves to the last row, for
		' example Position 9 when there are 10 rows.
		If table.Current Is Nothing Then Exit Sub
		table.Position = table.Rows.Count - 1
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_51edf7fc(ByVal e As Foxtable.ControlEventArgs)
		Dim textbox3 As Foxtable.WinForm.TextBox = e.Form.Controls("TextBox3")
		Dim table As Foxtable.Table= Foxtable.GlobalProperties.Tables("员工薪资数据")
		Dim searchString As String = textbox3.Value
		If searchString = ""  Then 
			table.Filter = ""
			Exit Sub
		End If
		searchString = "'*" & searchString & "*'"
		' The same wildcard pattern is applied to five columns joined with Or, so a match in any
		' one of them keeps the row.
		Table.Filter = "员工编码 Like " & searchString & " Or 姓名 Like " & searchString & " Or 帐期 Like " & searchString & " Or 工件 Like " & searchString & " Or 工序 Like " & searchString
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_531ce8a1(ByVal e As Foxtable.ControlEventArgs)
		e.Form.Close
		' The statements after e.Form.Close still run. They show the detail table and close 输入出入库单
		' if it is open.
		Foxtable.GlobalProperties.Tables("出入库汇总.出入库明细").Visible = true
		If Foxtable.GlobalProperties.Forms("输入出入库单").Opened Then 
			Foxtable.GlobalProperties.Forms("输入出入库单").Close
		End If
	End Sub
	''' <summary>
	''' 在单击控件后发生
	''' </summary>
	Public Sub Click_53a51720(ByVal e As Foxtable.ControlEventArgs)
		Dim button1 As Foxtable.WinForm.Button = e.Form.Controls("Button1")
		Dim button2 As Foxtable.WinForm.Button = e.Form.Controls("Button2")
		Dim button3 As Foxtable.WinForm.Button = e.Form.Controls("Button3")
		Dim button4 As Foxtable.WinForm.Button = e.Form.Controls("Button4")
		button1.Enabled = False
		button2.Enabled = False
		button3.Enabled = False
		' The four buttons stay disabled during entry of the new 员工资料 row until another handler,
		' such as Click_4b6643e4 after a Reject, enables them again.
		button4.Enabled = False
		Foxtable.GlobalProperties.Tables("员工资料").AddNew()
	End Sub
	''' <summary>
	''' 在窗体加载后发生
	''' </summary>
	Public Sub AfterLoad_55631aa8(ByVal e As Foxtable.FormEventArgs)
		Dim treeview1 As Foxtable.WinForm.TreeView = e.Form.Controls("TreeView1")
		Dim NodeType As Foxtable.WinForm.TreeNode  = treeview1.Nodes.Add("地区分类", "地区分类")
		Dim i As Integer    '设置树的节点索引
		i = 0
		For Each TypeName As String In Foxtable.GlobalProperties.DataTables("往来企业").GetUniqueValues(, "地区分类")
			NodeType.Nodes.Add(TypeName)
			' Children are added in order and i counts them, so Nodes(i) is the node just added
			' for this region. After its companies are added, NodeType is reset to root 0 for the
			' next region.
			NodeType = NodeType.Nodes(i)    '当前NodeType指向加入的子节点
			Dim Rows As List(Of Foxtable.DataRow) = Foxtable.GlobalProperties.DataTables("往来企业").Select("地区分类='" & TypeName & "'" ,"地区分类 ASC") 
			For Each r As Foxtable.DataRow In Rows
				' Each leaf reads "商家名称|商家编码", joining the name and code with "|".
				NodeType.Nodes.Add(r("商家名称") & "|" & r("商家编码"))
			Next
			i = i + 1    '层叠增加树的节点索引，为子节点递归
			NodeType = treeview1.Nodes(0)    '子节点Nodetype指回父节点NoteType
		Next
		
		i = 0    '设置树的节点索引
		NodeType = treeview1.Nodes.Add("商家分类", "商家分类")
		For Each TypeName As String In Foxtable.GlobalProperties.DataTables("往来企业").GetUniqueValues(, "商家类别")
			NodeType.Nodes.Add(TypeName)    '节点名称限定为商家类别
			NodeType = NodeType.Nodes(i)    '当前NodeType指向加入的子节点
			Dim Rows As List(Of Foxtable.DataRow) = Foxtable.GlobalProperties.DataTables("往来企业").Select("商家类别='" & TypeName & "'" ,"商家类别 ASC") 
			For Each r As Foxtable.DataRow In Rows
				NodeType.Nodes.Add(r("商家名称") & "|" & r("商家编码"))
			Next
			i = i + 1    '层叠增加树的节点索引，为子节点递归
			' The second block hangs its category nodes under root 1, the 商家分类 node added just
			' above.
			NodeType = treeview1.Nodes(1)    '子节点Nodetype指回父节点NoteType
		Next
		
		' The insert comes last because placing a node at index 0 shifts the two category roots to
		' 1 and 2. The loops above rely on Nodes(0) and Nodes(1) being those roots.
		treeview1.Nodes.insert("加载全部记录","加载全部记录",0)
	End Sub
#End Region

End Module
