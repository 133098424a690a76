Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

Public Class WorkloadTests
	Inherits HostTest
	''' <summary>
	''' F names the workload form; T is its data table and G is the form itself.
	''' </summary>
	Const F = "员工工作量"
	ReadOnly T As Table = Tables("员工薪资数据"), G As WinForm.Form = Forms(F)

	''' <summary>
	''' Looks up a control by name on G.
	''' </summary>
	Function C(n) As Object
		Return G.Controls(n)
	End Function

	''' <summary>
	''' Reads one field of T's current row.
	''' </summary>
	Function R(n) As Object
		Return T.Current(n)
	End Function

	''' <summary>
	''' Adds a workload row with defaults of period 202401, part 轴, process 车, rate 2 and quantity
	''' 5.
	''' </summary>
	Sub W(c, n, Optional p = "202401", Optional g = "轴", Optional x = "车", Optional j = 2, Optional q = 5)
		AddRow("员工薪资数据", "员工编码", c, "姓名", n, "帐期", p, "工件", g, "工序", x, "工价", j, "数量", q)
	End Sub

	''' <summary>
	''' Calls the handler with fresh arguments for F, answers its prompts with the given results and
	''' returns the captured messages.
	''' </summary>
	Function Ask(h As Action(Of Foxtable.ControlEventArgs), ParamArray a() As DialogResult) As List(Of String)
		Return Answering(Sub() h(Args(F)), a)
	End Function

	''' <summary>
	''' Appends a period to ListBox1 and selects index 0, which is that period only when the list
	''' started empty.
	''' </summary>
	Sub Pick(p)
		C("ListBox1").Items.Add(p) : C("ListBox1").SelectedIndex = 0
	End Sub

	<Fact> Sub FormOpensAndCloses()
		Dim m = Today.ToString("yyyyMM")
		W("E1", "张", m) : W("E1", "张", "201901")
		AddRow("工价标准", "工件", "轴", "工序", "车") : AddRow("工价标准", "工件", "盘", "工序", "车")
		AfterLoad_1d029fb3(FormArgs(F))
		Dim l = C("ListBox1")
		' The period list starts with the stored periods, 201901 first, followed by the generated
		' months, six in all, with the current month selected. The date picker shows today, and
		' both combo lists are distinct and sorted.
		Assert.Equal({m, "201901", Today.AddMonths(-2).ToString("yyyyMM"), 6, Today, "盘|轴", "车"}, {l.SelectedValue, l.Items(0), l.Items(2), l.Items.Count, C("DateTimePicker2").Value.Date, C("ComboBox2").ComboList, C("ComboBox1").ComboList})
		T.Cols("姓名").Visible = False
		' Closing the form must make the hidden 姓名 column visible again.
		AfterClose_1d029fb3(FormArgs(F))
		Assert.True(T.Cols("姓名").Visible)
	End Sub

	<Fact> Sub PickNeedsPeriod()
		' The employee picker opens only once a period is selected.
		Assert.Equal({"请选择帐期!"}, Ask(AddressOf ModalButtonClick_1f59d5ea))
		Assert.False(Forms("员工检索").Opened)
		Pick("202401")
		Assert.Empty(Ask(AddressOf ModalButtonClick_1f59d5ea))
		Assert.True(Forms("员工检索").Opened)
	End Sub

	<Fact> Sub NewLineInEmptyTable()
		Pick("202401") : C("DropBox1").Enabled = False
		Click_df41b1c0(Args(F))
		' A new line starts with quantity 0, the selected period and today's date, and it unlocks
		' DropBox1.
		Assert.Equal({0.0, "202401", Today, True}, {R("数量"), R("帐期"), R("日期"), C("DropBox1").Enabled})
	End Sub

	<Fact> Sub NewLineClones()
		W("E1", "") : W("E2", "张")
		' The first row has an empty name, so cloning from it is refused before the period is
		' checked.
		Assert.Equal({"请选择姓名!"}, Ask(AddressOf Click_df41b1c0))
		T.Position = 1
		Assert.Equal({"请选择帐期!"}, Ask(AddressOf Click_df41b1c0))
		Pick("202401") : C("TextBox2").Value = "计件"
		' For 计件 the clone keeps the source employee but clears 工件, 工价 and 数量.
		Assert.Empty(Ask(AddressOf Click_df41b1c0))
		Assert.Equal({"", 0.0, 0.0}, {R("工件"), R("工价"), R("数量")})
		' The fresh line counts as modified, so a second clone from it is refused.
		Assert.Equal({"当前行已经被修改!请先撤销修改后再加入新记录!"}, Ask(AddressOf Click_df41b1c0))
		T.Position = 1 : C("TextBox2").Value = "计时"
		' Cloning row 1 for 计时 writes 计时 into 工件 and 工序 and keeps its 工价 of 2, which gives four
		' rows.
		Ask(AddressOf Click_df41b1c0)
		Assert.Equal({"计时", "计时", 2.0, 4}, {R("工件"), R("工序"), R("工价"), T.Rows.Count})
	End Sub

	<Fact> Sub PickedLineSaves()
		AddRow("员工资料", "员工编号", "E1", "姓名", "张", "计薪方式", "计件")
		G.Open() : Pick("202401")
		' With no current row, the save handler says nothing.
		Assert.Empty(Ask(AddressOf Click_ccd29ab3))
		Forms("员工检索").Open() : AfterLoad_9adae8fa(FormArgs("员工检索"))
		NodeMouseDoubleClick_aecea840(NodeArgs("员工检索", "张|E1"))
		Dim v = {"帐期", "202401", "工件", "轴", "工序", "车", "数量", 2, "工价", 1.5}
		' Each save reports the first missing field. The loop then fills that field from v and
		' drops the pair, so the checks run in the order 帐期, 工件, 工序, 数量, 工价.
		For Each s In {"请选择帐期!", "请选择工件!", "请选择工序!", "数量不可以为 0!", "工价不可以为 0!"}
			Assert.Equal({s}, Ask(AddressOf Click_ccd29ab3))
			T.Current(v(0)) = v(1) : v = v.Skip(2).ToArray()
		Next
		Assert.Equal({"记录保存完毕!"}, Ask(AddressOf Click_ccd29ab3))
		' After saving, ListBox2 lists the line as part|process|rate|quantity, the row is
		' unchanged and DropBox1 is locked again.
		Assert.Equal({"轴|车|1.5|2"}, C("ListBox2").Items)
		Assert.Equal({DataRowState.Unchanged, False}, {T.Current.DataRow.RowState, C("DropBox1").Enabled})
	End Sub

	<Fact> Sub UndoChanges()
		W("E1", "张")
		' Undo is refused when nothing changed; after an edit it restores the old name and locks
		' DropBox1.
		Assert.Equal({"该记录未曾修改,无法撤销!:) "}, Ask(AddressOf Click_03fefaee))
		T.Current("姓名") = "李"
		Assert.Equal({"已经撤销修改!:) "}, Ask(AddressOf Click_03fefaee))
		Assert.Equal({"张", False}, {R("姓名"), C("DropBox1").Enabled})
	End Sub

	<Fact> Sub DeleteOnYes()
		W("E1", "张")
		Ask(AddressOf Click_39721f37, DialogResult.No)
		Assert.Equal(1, T.Rows.Count)
		Ask(AddressOf Click_39721f37)
		Assert.Equal({0, False}, {T.Rows.Count, C("DropBox1").Enabled})
	End Sub

	<Fact> Sub CloseAsksIfChanged()
		G.Open()
		' With no rows, and again with an unchanged row, closing asks nothing.
		Assert.Empty(Ask(AddressOf Click_2a3dd3fb))
		Assert.False(G.Opened)
		W("E1", "张") : G.Open()
		Assert.Empty(Ask(AddressOf Click_2a3dd3fb))
		Assert.False(G.Opened)
		T.Current("姓名") = "李" : G.Open()
		' A pending change raises one prompt. No keeps the form open; accepting closes it and
		' reverts the name.
		Assert.Single(Ask(AddressOf Click_2a3dd3fb, DialogResult.No))
		Assert.True(G.Opened)
		Ask(AddressOf Click_2a3dd3fb)
		Assert.Equal({False, "张"}, {G.Opened, R("姓名")})
	End Sub

	<Fact> Sub Browse()
		For i = 1 To 3 : W("E" & i, "张") : Next
		' Click_7f6dc931 goes to the last row, Click_209113e9 moves down, Click_2d7e24ef moves up
		' and Click_8ab24848 goes to the first. At either end the handler reports a message
		' instead of moving.
		Click_7f6dc931(Args(F))
		Assert.Equal({"已经移动到最底部! "}, Ask(AddressOf Click_209113e9))
		Ask(AddressOf Click_2d7e24ef)
		Assert.Equal(1, T.Position)
		Click_8ab24848(Args(F))
		Assert.Equal({"已经移动到最顶部! "}, Ask(AddressOf Click_2d7e24ef))
		Ask(AddressOf Click_209113e9)
		Assert.Equal("E2", R("员工编码"))
	End Sub

	<Fact> Sub SearchContains()
		W("E1", "O'Neil") : W("E2", "张", "202402", "盘", "铣")
		For n = 0 To 3
			' The search text matches name, part or period by substring, so "02402" finds 202402;
			' empty text restores both rows.
			C("TextBox3").Value = {"Nei", "盘", "02402", ""}(n) : Click_51edf7fc(Args(F))
			Assert.Equal({"1E1", "1E2", "1E2", "2E2"}(n), T.Rows.Count & R("员工编码"))
		Next
	End Sub

	<Fact> Sub TreeFiltersByName()
		W("E1", "张") : W("E2", "李")
		NodeMouseDoubleClick_77a752e6(NodeArgs(F, "李"))
		Assert.Equal("E2", T.Rows.Single()("员工编码"))
		Assert.Same(T, MainTable)
		NodeMouseDoubleClick_77a752e6(NodeArgs(F, "加载全部记录"))
		Assert.Equal(2, T.Rows.Count)
	End Sub

	<Fact> Sub PayMethod()
		AddRow("员工资料", "员工编号", "E1", "薪资", 30)
		W("E1", "张")
		C("TextBox2").Value = "计时"
		ValueChanged_bbc50000(Args(F))
		' Switching to 计时 relabels the fields, writes 计时 into 工件 and 工序, takes 工价 30 from the
		' employee's 薪资 and disables both combo boxes.
		Assert.Equal({"", "", "小时工资:", "工时:", "计时", "计时", 30.0}, {C("Label4").Text, C("Label5").Text, C("Label6").Text, C("Label9").Text, R("工件"), R("工序"), R("工价")})
		Assert.False(C("ComboBox1").Enabled Or C("ComboBox2").Enabled)
		C("TextBox2").Value = "计件"
		ValueChanged_bbc50000(Args(F))
		Assert.Equal({"工件:", "工序:", "工价:", "数量:"}, {C("Label4").Text, C("Label5").Text, C("Label6").Text, C("Label9").Text})
		Assert.True(C("ComboBox1").Enabled And C("ComboBox2").Enabled)
	End Sub

	<Fact> Sub RateLookup()
		AddRow("工价标准", "工件", "轴", "工序", "车", "工价", 2.5)
		W("E1", "张", , "", "")
		C("ComboBox2").Value = "轴"
		' With only the part chosen, nothing is written. Once the process is set as well, the rate
		' 2.5 is looked up from 工价标准.
		ValueChanged_bcb5a01f(Args(F))
		Assert.Equal("", R("工件"))
		C("ComboBox1").Value = "车"
		ValueChanged_bcb5a01f(Args(F))
		Assert.Equal({"车", "轴", 2.5}, {R("工序"), R("工件"), R("工价")})
		C("ComboBox2").Value = "盘"
		' A part and process pair with no standard sets 工价 to 0.
		ValueChanged_bcb5a01f(Args(F))
		Assert.Equal(0.0, R("工价"))
	End Sub

	<Fact> Sub Summary()
		' 取工作量 returns 0 before the form is filled and 1 afterwards.
		Assert.Equal(0, Functions.Execute("取工作量", 1))
		AddRow("员工资料", "员工编号", "E1", "计薪方式", "计件")
		W("E1", "张", , , , 2.5, 40) : W("E1", "张", , "盘", "铣", 1.2, 100)
		W("E1", "张", "202402") : W("E2", "李")
		Pick("202401")
		SelectedIndexChanged_beca9aa7(Args(F))
		' While the form is not open, changing the period fills nothing.
		Assert.Empty(C("ListBox2").Items)
		G.Open()
		ValueChanged_568c8d42(Args(F))
		' Only E1's 202401 lines are listed: 2.5*40 + 1.2*100 = 220, shown in figures and in
		' capitals. The 202402 line and E2's line are left out.
		Assert.Equal({"轴|车|2.5|40", "盘|铣|1.2|100"}, C("ListBox2").Items)
		Assert.Equal({"小写:220.00元", "大写:贰佰贰拾元整", "张|202401", "计件"}, {C("Label10").Text, C("Label11").Text, C("GroupBox3").Text, C("TextBox2").Text})
		Assert.Equal(1, Functions.Execute("取工作量", 1))
	End Sub
End Class
