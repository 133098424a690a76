Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

Public Class StaffTests
    Inherits HostTest

    ''' <summary>
    ''' F names the maintenance form and P names the employee picker form used by the picker tests.
    ''' </summary>
    Const F = "员工资料维护", P = "员工检索"
    ''' <summary>
    ''' T, X and C are set once per test instance: the staff table, event arguments for form F, and
    ''' that form's controls.
    ''' </summary>
    ReadOnly T As Table = Tables("员工资料"), X As Foxtable.ControlEventArgs = Args(F)
    ReadOnly C As Object = X.Form.Controls

    ''' <summary>
    ''' Adds an employee whose 岗位 is 车 and whose 薪资 is 20; the picker tests rely on these two
    ''' values.
    ''' </summary>
    Sub Emp(id$, n$, Optional d$ = "车间", Optional p$ = "计件")
        AddRow("员工资料", "员工编号", id, "姓名", n, "部门", d, "计薪方式", p, "岗位", "车", "薪资", 20)
    End Sub

    ''' <summary>
    ''' Runs a handler while answering its prompts with the given results, then joins the captured
    ''' messages with "/".
    ''' </summary>
    Function Say(h As Action, ParamArray a() As DialogResult) As String
        Return String.Join("/", Answering(h, a))
    End Function

    ''' <summary>
    ''' Lists the visible employee numbers in table order, comma separated, so filters can be
    ''' checked as one string.
    ''' </summary>
    Function Ids() As String
        Return String.Join(",", T.Rows.Select(Function(r) r("员工编号")))
    End Function

    <Fact> Public Sub FormLoadsLists()
        Emp("1", "甲") : Emp("2", "乙", "仓库")
        AddRow("工价标准", "工序", "车")
        AfterLoad_8a531317(FormArgs(F))
        ' The department list is distinct and sorted: 仓库 comes before 车间 although 车间 was added
        ' first.
        Assert.Equal("仓库|车间", C("ComboBox3").ComboList)
        Assert.Equal("车", C("ComboBox6").ComboList)
        Assert.Same(T, MainTable)
    End Sub

    <Fact> Public Sub NewAndSaveNumbers()
        Emp("YG0001", "甲")
        ' Starting a new record disables Button4 until the save below turns it back on.
        Click_53a51720(X)
        Assert.False(C("Button4").Enabled)
        Dim r = T.Current
        r("姓名") = "乙" : r("性别") = "男" : r("部门") = "车间" : r("身份证") = "1"
        r("参加工作时间") = Today : r("计薪方式") = "计时"
        Assert.Equal("记录保存完毕!", Say(Sub() Click_e7c64286(X)))
        Assert.True(C("Button4").Enabled)
        OpenProject(Folder)
        ' After reload the numbering counter stands at 2, and the new employee got YG0002, the
        ' number after the existing YG0001.
        Assert.Equal(2, DataTables("系统参数表").Find("类别='员工编码'")("流水"))
        Assert.Equal("YG0002", DataTables("员工资料").Find("姓名='乙'")("员工编号"))
    End Sub

    <Fact> Public Sub SaveRefusals()
        T.AddNew() : Dim r = T.Current
        ' Each save attempt must report the first missing required field. The fields are filled
        ' one at a time in the order the handler checks them.
        Dim s = Sub(m$) Assert.Equal(m, Say(Sub() Click_e7c64286(X)))
        s("姓名必须录入!")
        r("姓名") = "乙" : s("性别必须录入!")
        r("性别") = "男" : s("部门必须录入!")
        r("部门") = "车间" : s("身份证号码必须录入!")
        r("身份证") = "1" : s("工作时间必须录入!")
        r("参加工作时间") = Today : s("计薪方式必须录入!")
        r("计薪方式") = "计件" : s("岗位必须录入!")
        r("岗位") = "车" : r.Save()
        ' Once the row has been saved, the handler refuses because nothing changed.
        s("当前行未曾修改!")
    End Sub

    <Fact> Public Sub UndoRestores()
        Emp("1", "甲")
        Assert.Equal("该记录未曾修改,无法撤销!:) ", Say(Sub() Click_4b6643e4(X)))
        ' Button1 is disabled by hand so the test can see that undo turns it back on.
        T.Current("姓名") = "乙" : C("Button1").Enabled = False
        Say(Sub() Click_4b6643e4(X))
        Assert.Equal("甲", T.Current("姓名"))
        Assert.True(C("Button1").Enabled)
    End Sub

    <Fact> Public Sub DeleteOnlyOnYes()
        Emp("1", "甲")
        ' Answering No must keep the row; with no answer given, the test expects the row to be
        ' deleted.
        Say(Sub() Click_b9f8ea86(X), DialogResult.No) : Assert.Equal("1", Ids())
        Say(Sub() Click_b9f8ea86(X)) : Assert.Equal("", Ids())
    End Sub

    <Fact> Public Sub Browse()
        Emp("1", "甲") : Emp("2", "乙") : Emp("3", "丙")
        ' Click_35e06ddd goes to the last row, Click_e1667fe9 moves down, Click_8fd7d717 moves up
        ' and Click_be5e3098 goes to the first. At either end the handler reports a message
        ' instead of moving.
        Click_35e06ddd(X) : Assert.Equal(2, T.Position)
        Assert.Equal("已经移动到最底部! ", Say(Sub() Click_e1667fe9(X)))
        Say(Sub() Click_8fd7d717(X)) : Assert.Equal(1, T.Position)
        Click_be5e3098(X) : Assert.Equal(0, T.Position)
        Assert.Equal("已经移动到最顶部! ", Say(Sub() Click_8fd7d717(X)))
        Say(Sub() Click_e1667fe9(X)) : Assert.Equal(1, T.Position)
    End Sub

    <Fact> Public Sub CloseAsks()
        Emp("1", "甲")
        ' An unchanged record closes the form without a prompt.
        X.Form.Open() : Assert.Equal("", Say(Sub() Click_36d6caa4(X)))
        Assert.False(X.Form.Opened)
        X.Form.Open() : T.Current("姓名") = "乙"
        ' With a pending change, No keeps the form open; accepting closes it and discards the
        ' change, restoring 甲.
        Say(Sub() Click_36d6caa4(X), DialogResult.No) : Assert.True(X.Form.Opened)
        Say(Sub() Click_36d6caa4(X)) : Assert.False(X.Form.Opened)
        Assert.Equal("甲", T.Current("姓名"))
    End Sub

    <Fact> Public Sub Search()
        Emp("1", "甲", , "计时") : Emp("2", "O'Neil")
        ' The search matches any column: the pay method 计时 finds employee 1, a fragment of O'Neil
        ' finds employee 2, and empty text shows everyone.
        C("TextBox1").Text = "计时" : Click_86af8960(X) : Assert.Equal("1", Ids())
        C("TextBox1").Text = "Nei" : Click_86af8960(X) : Assert.Equal("2", Ids())
        C("TextBox1").Text = "" : Click_86af8960(X) : Assert.Equal("1,2", Ids())
    End Sub

    <Fact> Public Sub TreeFilter()
        Emp("1", "甲") : Emp("2", "乙") : Emp("3", "丙", "仓库")
        ' Node paths filter by department, then by department plus name; the load-all node clears
        ' the filter.
        NodeMouseDoubleClick_2844c4c5(NodeArgs(F, "车间")) : Assert.Equal("1,2", Ids())
        NodeMouseDoubleClick_2844c4c5(NodeArgs(F, "车间", "乙")) : Assert.Equal("2", Ids())
        NodeMouseDoubleClick_2844c4c5(NodeArgs(F, "加载全部记录")) : Assert.Equal("1,2,3", Ids())
    End Sub

    <Fact> Public Sub PayMethodLabels()
        Dim s = Function(v$)
                    C("ComboBox9").Value = v : ValueChanged_e9585267(X)
                    Return C("Label24").Text & C("Label24").Enabled & C("NumericComboBox1").Enabled
                End Function
        ' Each result is the label text followed by the two Enabled flags. For 计件 the label is
        ' empty and both controls are disabled.
        Assert.Equal("FalseFalse", s("计件"))
        Assert.Equal("小时工资:TrueTrue", s("计时"))
        Assert.Equal("包月工资:TrueTrue", s("包月"))
    End Sub

    <Fact> Public Sub PickerTreeAndSearch()
        Emp("1", "甲") : Emp("2", "O'Neil", "仓库")
        AfterLoad_9adae8fa(FormArgs(P))
        ' The picker tree has one 部门 root with the departments sorted and the leaves written as
        ' name|number.
        Dim v As Object = Forms(P).Controls("TreeView1"), d = "部门(仓库(O'Neil|2);车间(甲|1))"
        Assert.Equal(d, Tree(v.Nodes))
        Forms(P).Controls("TextBox1").Text = "O'N"
        Click_f812b70f(Args(P))
        ' A search replaces the tree with load-all, a 临时检索 node and the matching leaves; the
        ' apostrophe in the text must not break the match.
        Assert.Equal("加载全部记录;临时检索;O'Neil|2", Tree(v.Nodes))
        NodeMouseDoubleClick_aecea840(NodeArgs(P, "加载全部记录"))
        Assert.Equal("加载全部记录;" & d, Tree(v.Nodes))
    End Sub

    <Fact> Public Sub PickerFillsRow()
        Emp("1", "甲") : Emp("2", "乙", , "计时") : Emp("3", "丙", , "包月")
        AddRow("员工薪资数据", "工件", "轴", "工价", 3, "数量", 5)
        ' r is the current workload row that the picker fills, and b is TextBox2 on 员工工作量, which
        ' receives the pay method.
        Dim w = Forms(P), r = Tables("员工薪资数据").Current, b = Forms("员工工作量").Controls("TextBox2")
        b.Form.Open()
        ' Each pick reopens and reloads the picker, double-clicks one leaf and returns any
        ' messages.
        Dim pick = Function(n$) Say(Sub()
                                        w.Open() : AfterLoad_9adae8fa(FormArgs(P))
                                        NodeMouseDoubleClick_aecea840(NodeArgs(P, n))
                                    End Sub)
        Dim row = Function() String.Join(",", r("员工编码"), r("姓名"), r("工序"), r("工件"), r("工价"), r("数量"), b.Text)
        pick("甲|1")
        ' A 计件 pick copies the number, the name and 岗位 as 工序, clears 工件 and 数量, keeps 工价 at 3 and
        ' closes the picker.
        Assert.Equal("1,甲,车,,3,0,计件", row())
        Assert.False(w.Opened)
        pick("乙|2")
        ' A 计时 pick sets 工件 and 工序 to 计时 and takes 工价 20 from the employee's 薪资.
        Assert.Equal("2,乙,计时,计时,20,0,计时", row())
        ' A 包月 employee is refused and the picker stays open.
        Assert.Equal("只有计时或计件的计薪方式方可以录入!", pick("丙|3"))
        Assert.True(w.Opened)
    End Sub
End Class
