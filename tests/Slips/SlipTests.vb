Imports Foxtable
Imports Foxtable.WinForm
Imports Xunit
Imports D = System.Windows.Forms.DialogResult

Public Class SlipTests
    Inherits HostTest

    ReadOnly H As Table = Tables("出入库汇总"), L As Table = Tables("出入库明细")
    ReadOnly P As Form = Forms("打印出入库单"), I As Form = Forms("输入出入库单"), N As Form = Forms("导航")
    ReadOnly A As ControlEventArgs = Args("输入出入库单"), B As ControlEventArgs = Args("导航")

    ''' <summary>
    ''' Adds a slip header with slip number, operator and firm, and returns the row so tests can
    ''' edit it.
    ''' </summary>
    Function Slip(s$, Optional op$ = "张", Optional firm$ = "甲") As DataRow
        Return AddRow("出入库汇总", "出入库单", s, "操作员", op, "商家名称", firm)
    End Function

    ''' <summary>
    ''' Runs the handlers in order inside one answering scope and joins every captured message with
    ''' "|".
    ''' </summary>
    Function Ask(ParamArray hs() As Action) As String
        Return String.Join("|", Answering(Sub() Array.ForEach(hs, Sub(x) x())))
    End Function

    <Fact>
    Sub SlipTitle()
        Dim e As New BindingEventArgs With {.Form = P, .Value = 100}, t = P.Controls("Label4")
        Slip("RK202601") : Slip("CK202601")
        ' The format handler turns 100 into capitals and sets the title from the current slip's
        ' prefix: RK gives 入库单 and CK gives 出库单.
        DataFormat_94bbb1c3(e)
        Assert.Equal({"壹佰元整", "示例工厂入库单"}, {e.Value, t.Text})
        ' The second handler reports the slip type with its prefix and writes a spaced-out title.
        Assert.Equal("入库单RK|入 库 单", Ask(Sub() DataFormat_422f4e9c(e)) & "|" & t.Text)
        H.Position = 1
        DataFormat_94bbb1c3(e)
        Assert.Equal("示例工厂出库单", t.Text)
        Assert.Equal("出库单CK|出 库 单", Ask(Sub() DataFormat_422f4e9c(e)) & "|" & t.Text)
    End Sub

    <Fact>
    Sub CapitalsAndLineTotal()
        Slip("RK1")("金额") = 100
        Dim e As New DataColEventArgs With {.DataCol = DataTables("出入库汇总").DataCols("金额")}, c = I.Controls("TextBox6")
        ' The capital amount is written to TextBox6 only while the input form is open.
        DataColChanged(e)
        Assert.Equal("", c.Text)
        I.Open() : DataColChanged(e)
        Assert.Equal("壹佰元整", c.Text)
        AddRow("出入库明细", "出入库单", "RK1", "数量", 2, "单价", 3)
        AddRow("出入库明细", "出入库单", "RK2", "数量", 5, "单价", 5)
        ' The current slip RK1 totals its own lines, 2*3 = 6; the RK2 line is not counted.
        TextChanged_7ae7c7f9(A) : ValueChanged_4d3a638c(A)
        Assert.Equal({6.0, "陆元整"}, {H.Current("金额"), c.Text})
    End Sub

    <Fact>
    Sub GridAndDoubleClick()
        ' The filter leaves CK1, which is marked 删除, as the current header row.
        Slip("RK0") : Slip("CK1")("状态") = "删除" : H.Filter = "状态='删除'"
        AddRow("往来帐", "费用流水", "FY1")
        Dim d As New DrawCellEventArgs With {.Row = H.Current}, e As New RowColEventArgs With {.Row = H.Current}
        ' A deleted slip is drawn with the 删除标记 style, grid editing is cancelled, and double-click
        ' opens the print form.
        DrawCell(d) : PrepareEdit(e) : DoubleClick(e)
        Assert.True(d.Style = "删除标记" And e.Cancel And P.Opened)
        ' While 关联工单 is open, double-click writes the slip number into the current 往来帐 row and
        ' closes that form.
        Forms("关联工单").Open() : DoubleClick(e)
        Assert.Equal("CK1", Tables("往来帐").Current("关联工单"))
        Assert.False(Forms("关联工单").Opened)
    End Sub

    <Fact>
    Sub SlipFormsOpenAndClose()
        Dim v = Tables("出入库汇总.出入库明细"), s = Forms("企业检索"), f = FormArgs("输入出入库单")
        ' On the input form the modal button cancels and opens 企业检索. On the navigation form the
        ' same handler does neither, and the second modal handler opens 关联工单.
        Click_ceed804e(B) : I.Open() : ModalButtonClick_797fa544(A)
        Assert.True(P.Opened And A.Cancel And s.Opened)
        ' Before closing, editing is locked on both tables.
        BeforeClose_92450001(f)
        Assert.False(H.AllowEdit Or L.AllowEdit)
        s.Close() : ModalButtonClick_797fa544(B) : ModalButtonClick_b3d2e3dd(B)
        Assert.True(Forms("关联工单").Opened And Not (B.Cancel Or s.Opened))
        ' After the form closes the line table is shown again, and the timer tick writes Label12.
        v.Visible = False : AfterClose_92450001(f) : TimerTick_92450001(f)
        Assert.True(v.Visible And I.Controls("Label12").Text <> "")
        ' This handler shows the line table again and closes both slip forms.
        v.Visible = False : Click_531ce8a1(Args("打印出入库单"))
        Assert.True(v.Visible And Not (P.Opened Or I.Opened))
        Dim w As New IO.StringWriter, o = Console.Out
        ' Console output is captured and the original writer is restored right away. Each handler
        ' is expected to write its form's name.
        Console.SetOut(w) : Click_8b868bc3(Args("打印出入库单")) : Click_cc960a69(A) : Console.SetOut(o)
        Assert.StartsWith("打印出入库单" & w.NewLine & "输入出入库单", w.ToString())
    End Sub

    <Fact>
    Sub UndoWholeSlip()
        Dim s = Slip("RK1"), r = AddRow("出入库明细", "出入库单", "RK1", "数量", 2)
        s("商家名称") = "乙" : r("数量") = 5 : L.AddNew() : L.Current("出入库单") = "RK1"
        ' Undo reports one message per table, restores the header and line values, drops the
        ' unsaved new line and locks editing.
        Assert.Matches("^<出入库汇总>表中.*被撤销.*\|<出入库明细>表中.*被撤销", Ask(Sub() Click_234fdafe(A)))
        Assert.Equal({"甲", 2.0, 1}, {s("商家名称"), r("数量"), L.Rows.Count})
        Assert.False(H.AllowEdit Or L.AllowEdit)
        Assert.Equal("该记录未曾修改,无法撤销!:) ", Ask(Sub() Click_234fdafe(A)))
    End Sub

    <Fact>
    Sub LinesByOperatorOnNewSlips()
        Slip("RK1") : AddRow("出入库明细", "出入库单", "RK1")
        H.AddNew() : H.Current("出入库单") = "RK2" : H.Current("操作员") = "张"
        Dim add As Action = Sub() Click_5e592588(A), del As Action = Sub() Click_30c31b73(A)
        ' The current user is not the operator of RK2, so adding and deleting lines are both
        ' refused.
        Assert.Matches("^该工单不是您录入的.*\|该工单不是您录入的", Ask(add, del))
        User.Name = "张"
        Ask(add, add)
        ' New lines go to the current slip with status 正常 and a change date.
        Assert.Equal({"RK2", "正常", 3, False}, {L.Current("出入库单"), L.Current("状态"), L.Rows.Count, L.Current.IsNull("变更日期")})
        ' Two calls to this handler leave two lines and close the input form.
        I.Open() : Click_c112b9dc(A) : Click_c112b9dc(A)
        Assert.True(L.Rows.Count = 2 And Not I.Opened)
        ' Declining keeps the line; the next delete, answered by default, removes one.
        L.Position = 1 : Answering(del, D.No)
        Dim n = L.Rows.Count : Ask(del)
        Assert.Equal({2, 1}, {n, L.Rows.Count})
        H.Position = 0
        ' RK1 at position 0 is a historic slip, so both delete and add are refused.
        Assert.Matches("^历史工单不可以删除.*\|历史工单不可以随意改加", Ask(del, add))
    End Sub

    <Fact>
    Sub Browse()
        Dim first As Action = Sub() Click_2fa086bf(B), up As Action = Sub() Click_692d6453(B), down As Action = Sub() Click_cdb3f99b(B)
        ' With no slips, the navigation buttons say nothing.
        Assert.Equal("", Ask(up, down, first, Sub() Click_5189d8cf(B)))
        Slip("A") : Slip("B") : Slip("C")
        ' Click_5189d8cf goes to the last slip, so moving down reports the bottom. Click_be061493
        ' goes to the first, so moving up reports the top.
        Assert.Equal("已经移动到最底部! |已经移动到最顶部! ", Ask(Sub() Click_5189d8cf(B), down, up, Sub() Click_be061493(B), up))
        Click_8b89d26b(B) : down()
        Dim p = H.Position : first()
        Assert.Equal({2, 0}, {p, H.Position})
    End Sub

    Function Shown() As Integer
        ' Checks that TextBox3 states the visible row count, then returns that count.
        Assert.Equal("本次查询表中共有" & H.Rows.Count & "条记录", N.Controls("TextBox3").Text)
        Return H.Rows.Count
    End Function

    ''' <summary>
    ''' Splits a backslash path into tree nodes, runs one of the two node handlers and checks that H
    ''' became the main table before counting.
    ''' </summary>
    Function Count(path$, Optional f6 As Boolean = False) As Integer
        Dim e = NodeArgs("导航", path.Split("\"c))
        If f6 Then NodeMouseDoubleClick_f6b42629(e) Else NodeMouseDoubleClick_05dad636(e)
        Assert.Same(H, MainTable)
        Return Shown()
    End Function

    <Fact>
    Sub FiltersWithCount()
        Slip("RK1") : Slip("CK1") : Slip("ZJ1", "张", "O'Neil") : Slip("CK2", "李", "乙")
        ' Both searches ignore case: "'n" finds O'Neil with the apostrophe kept, and "ck" finds
        ' both CK slips.
        N.Controls("TextBox7").Text = "'n" : Click_d0d4f83a(B) : Dim n1 = Shown()
        N.Controls("TextBox9").Text = "ck" : Click_f733d028(B) : Dim n2 = Shown()
        N.Controls("TextBox9").Text = "" : Click_f733d028(B)
        Assert.Equal({1, 2, 4}, {n1, n2, Shown()})
        Dim r = Function(k$) CType(N.Controls("RadioButton" & k), RadioButton)
        ' The radio buttons decide how a node path is read, so the same path can give different
        ' counts.
        r("6").Checked = True
        Assert.Equal({2, 4}, {Count("华东\甲"), Count("加载全部记录")})
        r("6").Checked = False : r("7").Checked = True
        Assert.Equal(1, Count("张"))
        r("4").Checked = True
        Assert.Equal(1, Count("华东\O'Neil", True))
        r("5").Checked = True
        Assert.Equal({2, 4}, {Count("张", True), Count("加载全部记录", True)})
    End Sub

    <Fact>
    Sub RebuildSlipTrees()
        Slip("RK1", "王") : Slip("CK1", "李")
        AddRow("往来企业", "商家名称", "甲", "地区分类", "华东")
        Dim t2 As TreeView = N.Controls("TreeView2"), t3 As TreeView = N.Controls("TreeView3")
        Dim top = Function() String.Join(",", From t In {t2, t3}, k In Enumerable.Range(0, t.Nodes.Count) Select t.Nodes(k).Text)
        ' This pair fills both trees with load-all followed by the distinct operators in sorted
        ' order, makes H the main table and leaves RecordGrid at 0.
        Click_5d9032ef(B) : Click_d80cd1c7(B)
        Assert.Equal("加载全部记录,李,王,加载全部记录,李,王", top())
        Assert.True(MainTable Is H And H.RecordGrid = 0)
        ' The second pair groups the trees by 地区分类, which comes from 往来企业.
        Click_5f5cc981(B) : Click_755db840(B)
        Assert.Equal("加载全部记录,华东,加载全部记录,华东", top())
    End Sub
End Class
