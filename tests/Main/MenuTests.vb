Imports Foxtable
Imports Foxtable.WinForm
Imports Xunit

''' <summary>
''' Tests for the menu form 菜单, the clear and close buttons of 查询, the menu clocks and four amount
''' formats.
''' </summary>
Public Class MenuTests
    Inherits HostTest

    ''' <summary>
    ''' Builds event args whose sender is NavBar1 on 菜单, with the page already switched to index, so
    ''' a handler receiving them sees that page selected.
    ''' </summary>
    Private Function Page(ByVal index As Integer) As ControlEventArgs
        Dim e = Args("菜单", "NavBar1")
        e.Sender.SelectedIndex = index
        Return e
    End Function

    <Fact>
    Public Sub PageSetsMainTableAndRebuildsTree()
        AddRow("工价标准", "工序", "车", "工件", "轴")
        AddRow("员工薪资数据", "姓名", "甲")
        AddRow("员工工资", "部门", "A", "员工姓名", "甲", "帐期", "202601")
        AddRow("员工资料", "部门", "A", "姓名", "甲")
        ' The tab handler opens 菜单 first. 工资统计 is opened so the end of the test can check that
        ' changing pages closes it.
        SelectTab_5a7dd268(New RibbonTabEventArgs())
        Forms("工资统计").Open()
        Dim pay = "加载全部记录;A(甲(202601))"
        ' Each entry reads "table|tree control|expected tree". The 员工工资 tree nests department,
        ' then name, then 帐期, and pages 3 and 4 expect the same tree.
        Dim want = {"员工资料|TreeView1|加载全部记录;A(甲)", "工价标准|TreeView2|加载全部记录;车(轴)", "员工薪资数据|TreeView3|加载全部记录;甲",
                    "员工工资|TreeView5|" & pay, "员工工资|TreeView4|" & pay}
        For i = 0 To 4
            Dim w = want(i).Split("|"c)
            Dim e = Page(i)
            ' RecordGrid is set to -1 first, so the check for 0 proves the handler sets it. The
            ' handler then runs twice, and the tree must come out the same as after one run, with
            ' no doubled nodes.
            Tables(w(0)).RecordGrid = -1
            SelectedIndexChanged_4ab9e7fe(e)
            SelectedIndexChanged_4ab9e7fe(e)
            Assert.Same(Tables(w(0)), MainTable)
            Assert.Equal(0, MainTable.RecordGrid)
            Assert.Equal(w(2), Tree(CType(e.Form.Controls(w(1)), TreeView).Nodes))
        Next
        Assert.True(Forms("菜单").Opened)
        Assert.False(Forms("工资统计").Opened)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensPageFormAlone()
        SelectTab_5a7dd268(New RibbonTabEventArgs())
        Dim before = "往来帐处理"
        Forms(before).Open()
        Dim want = {"员工资料|员工资料维护", "工价标准|工件标准维护", "员工薪资数据|员工工作量", "员工工资|计算员工工资", "员工工资|工资统计"}
        For i = 0 To 4
            Dim w = want(i).Split("|"c)
            ' MainTable is cleared before each double-click, so the assertion proves this call set
            ' it. Each page's form must open while the form of the previous page closes.
            MainTable = Nothing
            DoubleClick_4ab9e7fe(Page(i))
            Assert.Same(Tables(w(0)), MainTable)
            Assert.True(Forms(w(1)).Opened)
            Assert.False(Forms(before).Opened)
            before = w(1)
        Next
        Assert.True(Forms("菜单").Opened)
    End Sub

    <Fact>
    Public Sub ClearUnchecksOnlyRadioButtons()
        Dim f = Forms("查询")
        Dim r1 As RadioButton = f.Controls("RadioButton1"), r2 As RadioButton = f.Controls("RadioButton2")
        Dim c As CheckBox = f.Controls("CheckBox1")
        f.Controls("TextBox1").Text = "x"
        ' Both clear buttons get the same check: every radio button is unchecked, while the check
        ' box and the text box keep their values.
        For Each click In New Action(Of ControlEventArgs)() {AddressOf Click_2292c608, AddressOf Click_ab0a0a5b}
            r1.Checked = True
            r2.Checked = True
            c.Checked = True
            click(Args("查询"))
            Assert.False(r1.Checked Or r2.Checked)
            Assert.True(c.Checked)
            Assert.Equal("x", f.Controls("TextBox1").Text)
        Next
    End Sub

    <Fact>
    Public Sub CloseButtonsCloseTheForm()
        For Each click In New Action(Of ControlEventArgs)() {AddressOf Click_0feb0a53, AddressOf Click_5093d9e1, AddressOf Click_6823bc11, AddressOf Click_c8e9ecff, AddressOf Click_d42ef9e0}
            Forms("查询").Open()
            click(Args("查询"))
            Assert.False(Forms("查询").Opened)
        Next
    End Sub

    <Fact>
    Public Sub ClocksShowTheTime()
        TimerTick_9689201f(FormArgs("菜单"))
        TimerTick_9a26036b(FormArgs("菜单"))
        For Each l In {"Label12", "Label11"}
            ' Each clock label must parse as a date no more than five seconds before now.
            Assert.InRange((Now - CDate(Forms("菜单").Controls(l).Text)).TotalSeconds, 0, 5)
        Next
    End Sub

    ''' <summary>
    ''' Runs a DataFormat handler on value and returns whatever the handler left in e.Value.
    ''' </summary>
    Private Function Shown(ByVal format As Action(Of BindingEventArgs), ByVal value As Object) As Object
        Dim e As New BindingEventArgs With {.Value = value}
        format(e)
        Return e.Value
    End Function

    <Fact>
    Public Sub AmountFormats()
        ' The first two formats give two decimals, and the last two also put "￥ " in front.
        Assert.Equal("3.50", Shown(AddressOf DataFormat_951af85c, 3.5))
        Assert.Equal("1234.00", Shown(AddressOf DataFormat_5daec27f, 1234))
        Assert.Equal("￥ 0.25", Shown(AddressOf DataFormat_6f9f5997, 0.25))
        Assert.Equal("￥ 12.00", Shown(AddressOf DataFormat_c1addbba, 12.0))
    End Sub
End Class
