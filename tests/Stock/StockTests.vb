Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

Public Class StockTests
    Inherits HostTest

    ''' <summary>
    ''' The message each navigation button gives while the current item has unsaved edits.
    ''' </summary>
    Const Busy = "该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! "

    ''' <summary>
    ''' Seeds three items, one with an apostrophe in its code, with A'1 at stock 10 and C3 at stock
    ''' 5, plus one slip that has one line.
    ''' </summary>
    Sub New()
        AddRow("库存", "货品编码", "A'1", "货品名称", "螺钉", "规格型号", "M3", "货品类型", "五金", "存放仓库", "一号库", "单位", "个", "单价", 2.5, "当前库存", 10)
        AddRow("库存", "货品编码", "B2", "货品名称", "螺母", "货品类型", "五金", "存放仓库", "二号库", "单位", "只", "单价", 1)
        AddRow("库存", "货品编码", "C3", "货品名称", "胶水", "货品类型", "辅料", "当前库存", 5)
        AddRow("出入库汇总", "出入库单", "RK1")
        AddRow("出入库明细", "出入库单", "RK1")
    End Sub

    ''' <summary>
    ''' Makes the current item dirty; its unit starts as 个, so undo checks compare against that
    ''' value.
    ''' </summary>
    Sub Edit()
        Tables("库存").Current("单位") = "只"
    End Sub

    <Fact>
    Sub DuplicateCodeRefused()
        Dim c = DataTables("库存").DataCols("货品编码"), e = New DataColEventArgs With {.DataCol = c, .NewValue = "A'1"}
        ' A code already in the table is refused with the value in the message, the change is
        ' cancelled, and focus moves to TextBox1 on 库存编辑.
        Assert.Equal({"输入的货品编码有重复值!A'1"}, Answering(Sub() DataColChanging(e)))
        Assert.True(e.Cancel)
        Assert.Equal("TextBox1", Forms("库存编辑").ActiveControl.Name)
        e = New DataColEventArgs With {.DataCol = c, .NewValue = "D'4"}
        Assert.Empty(Answering(Sub() DataColChanging(e)))
        Assert.False(e.Cancel)
    End Sub

    <Fact>
    Sub MovementsFollowTheItem()
        Dim t = Tables("库存.出入库明细")
        PositionChanged(Nothing)
        ' Both position changes and current-row changes set the movements child table to
        ' AutoSizeMode 2.
        Assert.Equal(2, t.AutoSizeMode)
        ' Autosizing between the two events checks that CurrentChanged still leaves the mode at 2
        ' afterwards.
        t.AutoSizeCols(0)
        CurrentChanged(Nothing)
        Assert.Equal(2, t.AutoSizeMode)
    End Sub

    <Fact>
    Sub GridReadOnlyFormEdits()
        Dim e = New RowColEventArgs, f = Forms("库存编辑")
        ' Grid cells are not editable. Double-click opens the edit form, from the grid or from the
        ' navigation form.
        PrepareEdit(e)
        Assert.True(e.Cancel)
        DoubleClick(e)
        Assert.True(f.Opened)
        f.Close()
        DoubleClick_d6b1ff51(Args("导航"))
        Assert.True(f.Opened)
    End Sub

    <Fact>
    Sub Browse()
        Dim t = Tables("库存"), a = Args("库存编辑"), p = ""
        ' Click_b3a3795c goes to the last row (2), Click_4f225ff3 moves up (1), Click_262fd7d6
        ' goes to the first (0) and Click_fc876333 moves down (1), which gives "2101".
        Click_b3a3795c(a) : p &= t.Position
        Click_4f225ff3(a) : p &= t.Position
        Click_262fd7d6(a) : p &= t.Position
        Click_fc876333(a) : p &= t.Position
        Assert.Equal("2101", p)
    End Sub

    <Fact>
    Sub BrowseEndsAndUnsavedGuard()
        Dim t = Tables("库存"), a = Args("库存编辑")
        Assert.Equal({"已经移动到最顶部! "}, Answering(Sub() Click_4f225ff3(a)))
        t.Position = 2
        Assert.Equal({"已经移动到最底部! "}, Answering(Sub() Click_fc876333(a)))
        t.Position = 1
        Edit()
        ' With an unsaved edit, each of the four buttons gives the Busy message and the position
        ' stays at 1.
        Assert.Equal({Busy, Busy, Busy, Busy}, Answering(Sub()
            Click_262fd7d6(a) : Click_4f225ff3(a) : Click_fc876333(a) : Click_b3a3795c(a)
        End Sub))
        Assert.Equal(1, t.Position)
    End Sub

    <Fact>
    Sub UndoAndDelete()
        Dim a = Args("库存编辑"), t = Tables("库存")
        Assert.Equal({"该记录未曾修改,无法撤销!:) "}, Answering(Sub() Click_b74e63f8(a)))
        Edit()
        ' Undo restores the unit 个; delete removes a row only when the prompt is not declined.
        Assert.Equal({"已经撤销修改!:) "}, Answering(Sub() Click_b74e63f8(a)))
        Assert.Equal("个", t.Current("单位"))
        Answering(Sub() Click_d7586933(a), DialogResult.No)
        Assert.Equal(3, t.Rows.Count)
        Answering(Sub() Click_d7586933(a))
        Assert.Equal(2, t.Rows.Count)
    End Sub

    <Fact>
    Sub CloseAsksForChanges()
        Dim a = Args("库存编辑"), t = Tables("库存")
        a.Form.Open()
        ' An unchanged form closes silently.
        Assert.Empty(Answering(Sub() Click_82c6183d(a)))
        Assert.False(a.Form.Opened)
        a.Form.Open()
        Edit()
        ' With an edit, No keeps the form open and editable. Accepting closes it, locks editing
        ' and reverts the unit.
        Answering(Sub() Click_82c6183d(a), DialogResult.No)
        Assert.True(a.Form.Opened And t.AllowEdit)
        Answering(Sub() Click_82c6183d(a))
        Assert.False(a.Form.Opened Or t.AllowEdit)
        Assert.Equal("个", t.Current("单位"))
    End Sub

    <Fact>
    Sub SearchWithCount()
        Dim a = Args("导航"), got = ""
        ' The search text matches name, spec, type, warehouse or code by substring, with the
        ' apostrophe kept. The counts run 2,1,1,1,1, and empty text gives all 3.
        For Each v In {"螺", "M3", "辅料", "二号", "A'", ""}
            a.Form.Controls("TextBox6").Text = v
            Click_3852fda1(a)
            got &= Tables("库存").Rows.Count
        Next
        Assert.Equal("211113", got)
        Assert.Equal("本次查询表中共有3条记录", a.Form.Controls("TextBox3").Text)
    End Sub

    Function Count(ParamArray path() As String) As Integer
        ' Runs the stock tree handler for the node path and returns the visible item count.
        NodeMouseDoubleClick_e38e2b74(NodeArgs("导航", path))
        Return Tables("库存").Rows.Count
    End Function

    <Fact>
    Sub TreeFilter()
        Dim f As Object = Forms("导航").Controls
        ' RadioButton1 reads the path as type, then name.
        f("RadioButton1").Checked = True
        Assert.Equal(2, Count("五金"))
        Assert.Equal("本次查询表中共有2条记录", f("TextBox3").Text)
        Assert.Same(Tables("库存"), MainTable)
        Assert.Equal(1, Count("五金", "螺母"))
        ' With CheckBox1 checked, the counts fall to 1 and 2, matching the two items seeded with
        ' 当前库存.
        f("CheckBox1").Checked = True
        Assert.Equal(1, Count("五金"))
        Assert.Equal(2, Count("加载全部记录"))
        f("RadioButton1").Checked = False
        ' RadioButton2 reads the path as warehouse, then name.
        f("RadioButton2").Checked = True
        f("CheckBox1").Checked = False
        Assert.Equal(1, Count("二号库", "螺母"))
    End Sub

    <Fact>
    Sub RebuildStockTree()
        Dim v As Object = Forms("导航").Controls("TreeView1")
        ' A stale node is added to show that the rebuild clears the tree.
        v.Nodes.Add("旧")
        Click_de8f9641(Args("导航"))
        Assert.Same(Tables("库存"), MainTable)
        ' The type grouping lists names in sorted order under each type.
        Assert.Equal("加载全部记录;五金(螺母;螺钉);辅料(胶水)", Tree(v.Nodes))
        Click_9521e3d3(Args("导航"))
        ' The warehouse grouping puts C3, which has no warehouse, under an empty-named group that
        ' comes first.
        Assert.Equal("加载全部记录;(胶水);一号库(螺钉);二号库(螺母)", Tree(v.Nodes))
    End Sub

    <Fact>
    Sub StockPicker()
        Dim a = Args("库存选择"), v As Object = a.Form.Controls("TreeView1")
        AfterLoad_b8ad0f87(FormArgs("库存选择"))
        ' The picker tree holds both groupings, with leaves written as name|code|spec; B2's spec
        ' part is empty.
        Assert.Equal("加载全部记录;存放仓库(一号库(螺钉|A'1|M3);二号库(螺母|B2|));货品类型(五金(螺钉|A'1|M3;螺母|B2|);辅料(胶水|C3|))", Tree(v.Nodes))
        a.Form.Controls("TextBox1").Text = "螺'"
        Click_c2e4425c(a)
        ' A search containing an apostrophe must run and find nothing, leaving only the 临时检索 node.
        Assert.Equal("临时检索", Tree(v.Nodes))
        a.Form.Controls("TextBox1").Text = "螺"
        Click_c2e4425c(a)
        Assert.Equal("临时检索;螺母|B2;螺钉|A'1", Tree(v.Nodes))
    End Sub

    <Fact>
    Sub ChooseItemForSlipLine()
        Dim a = Args("出入库", "ComboBox3"), c = a.Sender, r = Tables("出入库汇总.出入库明细").Current
        c.Text = "螺"
        Click_d05092d9(a)
        ' The combo list holds every match as name/code, each one followed by "|".
        Assert.Equal("螺母/B2|螺钉/A'1|", c.ComboList)
        c.Text = "螺母/B2"
        ValueChanged_441ecaea(a)
        ' Choosing 螺母/B2 copies name, code, unit, price and warehouse into the current slip line.
        Assert.Equal("螺母B2只1二号库", r("货品名称") & r("货品编码") & r("单位") & r("单价") & r("仓库"))
    End Sub

    <Fact>
    Sub ChooseNothing()
        Dim a = Args("出入库", "ComboBox3"), r = Tables("出入库汇总.出入库明细").Current
        ' Text without a slash, an unknown code, and a valid item while 出入库汇总 is not editable must
        ' all leave the line's name empty.
        For Each v In {"C3", "x/Z9", "胶水/C3"}
            a.Sender.Text = v
            DataTables("出入库汇总").AllowEdit = v <> "胶水/C3"
            ValueChanged_441ecaea(a)
        Next
        Assert.Equal("", r("货品名称"))
    End Sub
End Class
