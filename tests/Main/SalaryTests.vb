Imports Foxtable
Imports Foxtable.WinForm
Imports Xunit

Public Class SalaryTests
    Inherits HostTest

    ''' <summary>
    ''' Returns the 金额 of the 员工工资 row for one employee code and pay item, so assertions can check
    ''' each computed amount directly.
    ''' </summary>
    Private Function Pay(ByVal id As String, ByVal item As String) As Object
        Return DataTables("员工工资").Find("员工编码='" & id & "' And 项目='" & item & "'")("金额")
    End Function

    ''' <summary>
    ''' Runs the compute handler for one period and returns the messages it raised. ListBox1 gets
    ''' 202601 only when it is empty, so index 0 selects 202601 and -1 leaves nothing selected.
    ''' </summary>
    Private Function Period(ByVal e As ControlEventArgs, ByVal selected As Integer) As List(Of String)
        Dim lb As ListBox = e.Form.Controls("ListBox1")
        If lb.Items.Count = 0 Then lb.Items.Add("202601")
        lb.SelectedIndex = selected
        Return Answering(Sub() Click_b0e9e68e(e))
    End Function

    <Fact>
    Public Sub ComputesPeriodSalaries()
        AddRow("员工资料", "员工编号", "Y1", "姓名", "甲", "部门", "车间", "计薪方式", "计件")
        AddRow("员工资料", "员工编号", "Y2", "姓名", "乙", "计薪方式", "计时")
        AddRow("员工资料", "员工编号", "Y3", "姓名", "丙", "计薪方式", "包月", "薪资", 3000.0)
        AddRow("员工资料", "员工编号", "Y4", "姓名", "丁", "计薪方式", "日薪")
        AddRow("员工薪资数据", "员工编码", "Y1", "帐期", "202601", "数量", 120.0, "工价", 0.5)
        AddRow("员工薪资数据", "员工编码", "Y1", "帐期", "202601", "数量", 8.0, "工价", 2.0)
        AddRow("员工薪资数据", "员工编码", "Y1", "帐期", "202602", "数量", 9.0, "工价", 1.0)
        AddRow("员工薪资数据", "员工编码", "Y2", "帐期", "202601", "数量", 8.0, "工价", 10.0)
        Dim e = Args("计算员工工资")
        Assert.Empty(Period(e, 0))
        ' The progress bar counts employees, so all four advance it, including the rejected one.
        Dim bar As ProgressBar = e.Form.Controls("ProgressBar1")
        Assert.Equal(4, bar.Value)
        Assert.Equal(4, bar.Maximum)
        ' ListBox2 logs the rejected employee first, then one line per pay method with its count
        ' and amount, then the grand total.
        Assert.Equal("Y4丁日薪|计薪方式不正确!/计件工资1件;金额为76.00元/计时工资1件;金额为80.00元/包月工资1件;金额为3000.00元/总计计算工资3件;金额为3156.00元",
                     String.Join("/", CType(e.Form.Controls("ListBox2"), ListBox).Items))
        ' Reopening the project reloads from storage, so these checks see only what the handler
        ' saved.
        OpenProject(Folder)
        Assert.Equal(3, DataTables("员工工资").DataRows.Count)
        Assert.Equal(76.0, Pay("Y1", "计件工资"))
        Assert.Equal(80.0, Pay("Y2", "计时工资"))
        Assert.Equal(3000.0, Pay("Y3", "包月工资"))
        Dim r = DataTables("员工工资").Find("员工编码='Y1'")
        Assert.Equal("甲|车间|202601", r("员工姓名") & "|" & r("部门") & "|" & r("帐期"))
    End Sub

    <Fact>
    Public Sub ComputeRefusesWithoutPeriodAndOverwritesOnRerun()
        AddRow("员工资料", "员工编号", "Y1", "计薪方式", "计件")
        AddRow("员工薪资数据", "员工编码", "Y1", "帐期", "202601", "数量", 2.0, "工价", 3.0)
        Dim e = Args("计算员工工资")
        Dim lb2 As ListBox = e.Form.Controls("ListBox2")
        lb2.Items.Add("old")
        ' With no period selected, the handler must stop before it touches the result table or the
        ' ListBox2 log.
        Assert.Equal({"请选择帐期!"}, Period(e, -1))
        Assert.Empty(DataTables("员工工资").DataRows)
        Assert.Equal({"old"}, lb2.Items)
        Period(e, 0)
        ' The second run sees 2*3 + 1*4 = 10 and must replace the earlier result row, leaving one
        ' row rather than two.
        AddRow("员工薪资数据", "员工编码", "Y1", "帐期", "202601", "数量", 1.0, "工价", 4.0)
        Period(e, 0)
        Assert.Equal(1, DataTables("员工工资").DataRows.Count)
        Assert.Equal(10.0, Pay("Y1", "计件工资"))
    End Sub

    <Fact>
    Public Sub PeriodListsHoldEachPeriodOnce()
        Dim month = Format(Today, "yyyyMM")
        ' Duplicate and blank periods are seeded to check that the lists drop blanks and keep each
        ' period once.
        For Each p In {"201901", "201901", "", month}
            AddRow("员工工资", "帐期", p)
        Next
        ' Stored periods come first in table order, then the months two before and two after
        ' today. The loop skips offset 0 because the current month is already among the seeded
        ' rows.
        Dim want As New List(Of Object) From {"201901", month}
        For i = -2 To 2
            If i <> 0 Then want.Add(Format(Today.AddMonths(i), "yyyyMM"))
        Next
        AfterLoad_4bfca8dd(FormArgs("计算员工工资"))
        AfterLoad_77906b12(FormArgs("工资统计"))
        For Each f In {"计算员工工资", "工资统计"}
            Assert.Equal(want, CType(Forms(f).Controls("ListBox1"), ListBox).Items)
        Next
    End Sub

    ''' <summary>
    ''' Types into the chosen search box, runs that box's handler and returns the count of visible
    ''' salary rows.
    ''' </summary>
    Private Function Search(ByVal box As String, ByVal text As String) As Integer
        Dim e = Args("工资统计")
        e.Form.Controls(box).Text = text
        If box = "TextBox5" Then Click_36561144(e) Else Click_e11305e2(e)
        Return Tables("员工工资").Rows.Count
    End Function

    <Fact>
    Public Sub SearchMatchesAnyColumnAndKeepsApostrophe()
        AddRow("员工工资", "员工编码", "Y1", "员工姓名", "O'Neil", "部门", "车间", "帐期", "202601", "项目", "计件工资")
        AddRow("员工工资", "员工编码", "Y2", "员工姓名", "Li", "部门", "包装", "帐期", "202602", "项目", "包月工资")
        AddRow("员工工资", "员工编码", "Y3", "员工姓名", "Wang", "帐期", "201901", "项目", "计时工资")
        For Each b In {"TextBox5", "TextBox4"}
            ' Each case is "text=expected count". "'N" must find O'Neil with the apostrophe
            ' intact, "2026" matches two periods, and empty text shows all three rows.
            For Each c In {"'N=1", "2026=2", "Y3=1", "车间=1", "时=1", "=3"}
                Dim p = c.Split("="c)
                Assert.Equal(CInt(p(1)), Search(b, p(0)))
            Next
        Next
    End Sub

    <Fact>
    Public Sub TreeNodeFiltersByLevel()
        For Each p In {"A 甲 202601", "A 甲 202602", "A 乙 202601", "B 丙 202601"}
            Dim v = p.Split(" "c)
            AddRow("员工工资", "部门", v(0), "员工姓名", v(1), "帐期", v(2))
        Next
        For Each other In {False, True}
            ' Each case is the expected count followed by the node path: a department alone,
            ' department plus name, the full path down to a period, or the load-all node.
            For Each c In {"3 A", "2 A 甲", "1 A 甲 202601", "4 加载全部记录"}
                Dim p = c.Split(" "c)
                ' MainTable is cleared first, so the Same check proves that the handler itself
                ' makes 員工工资 the main table.
                MainTable = Nothing
                Dim e = NodeArgs("计算员工工资", p.Skip(1).ToArray())
                If other Then NodeMouseDoubleClick_d9a76152(e) Else NodeMouseDoubleClick_b3799199(e)
                Assert.Same(Tables("员工工资"), MainTable)
                Assert.Equal(CInt(p(0)), Tables("员工工资").Rows.Count)
            Next
        Next
    End Sub
End Class
