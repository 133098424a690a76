Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

Public Class TemplateTests
    Inherits HostTest

    <Fact>
    Public Sub DuplicateItemRefused()
        Dim a = AddRow("模板明细", "货品编码", "A'1")
        Dim r = AddRow("模板明细", "货品编码", "B")
        ' host stands in for the table's changing event: it builds the event args for 货品编码, runs
        ' DataColChanging while recording shown messages, writes NewValue only if the handler did
        ' not cancel, and returns the messages.
        Dim host = Function(row As DataRow, v As String)
                       Dim e As New DataColEventArgs With {.DataCol = DataTables("模板明细").DataCols("货品编码"), .DataRow = row, .NewValue = v}
                       Dim shown = Answering(Sub() DataColChanging(e))
                       If Not e.Cancel Then row("货品编码") = e.NewValue
                       Return shown
                   End Function
        ' Row a already holds A'1, a value containing a single quote, so assigning it to r shows
        ' one duplicate message and r keeps its empty value; C is then accepted with no message.
        Assert.Equal({"货品编码有重复值!A'1"}, host(r, "A'1"))
        Assert.Equal("", r("货品编码"))
        Assert.Empty(host(r, "C"))
        ' The messages for a are not checked; the next assertion only confirms that setting a to C
        ' leaves r's C in place.
        host(a, "C")
        Assert.Equal("C", r("货品编码"))
    End Sub

    <Fact>
    Public Sub TemplatePriceFollowsLines()
        AddRow("模板汇总", "模板编号", "MB1")
        AddRow("模板汇总", "模板编号", "MB9")
        ' MB1's lines total 2*5 + 1*2.5 = 12.5; the MB2 line has no summary row, and the MB9
        ' summary row has no lines.
        AddRow("模板明细", "模板编号", "MB1", "数量", 2, "单价", 5)
        AddRow("模板明细", "模板编号", "MB1", "数量", 1, "单价", 2.5)
        AddRow("模板明细", "模板编号", "MB2", "数量", 1, "单价", 100)
        DataColChanged(New DataColEventArgs With {.DataCol = DataTables("模板明细").DataCols("数量")})
        Assert.Equal(12.5, Tables("模板汇总").Current("单价"))
        ' Position 1 is MB9, and with no lines its price comes out as 0.0.
        Tables("模板汇总").Position = 1
        DataColChanged(New DataColEventArgs With {.DataCol = DataTables("模板明细").DataCols("单价")})
        Assert.Equal(0.0, Tables("模板汇总").Current("单价"))
    End Sub

    <Fact>
    Public Sub NewTemplate()
        User.Name = "张三"
        ' After two clicks the current code is MB2 and the 流水 counter in 系统参数表 reads 2, so each
        ' click advances the counter by one.
        Click_95203a43(Args("模板操作"))
        Click_95203a43(Args("模板操作"))
        Dim c = Tables("模板汇总").Current
        Assert.Equal({"MB2", "张三", Today}, {c("模板编号"), c("创建人"), CDate(c("创建日期")).Date})
        Assert.Equal(2, DataTables("系统参数表").Find("类别='模板编号'")("流水"))
    End Sub

    <Fact>
    Public Sub AddLine()
        AddRow("模板汇总", "模板编号", "MB1")
        AddRow("模板汇总", "模板编号", "MB2")
        AddRow("模板明细", "模板编号", "MB2", "数量", 2, "单价", 3)
        ' With MB2 current, the add-line button adds a second MB2 line whose 货品编码 is empty, and
        ' the total stays 2*3 = 6.0.
        Tables("模板汇总").Position = 1
        Click_59bc7ff4(Args("模板操作"))
        Assert.Equal(6.0, Tables("模板汇总").Current("单价"))
        Assert.Equal(2, DataTables("模板明细").Select("模板编号='MB2'").Count)
        Assert.Equal("", Tables("模板明细").Current("货品编码"))
    End Sub

    <Fact>
    Public Sub DeleteOnlyOnYes()
        AddRow("模板汇总", "模板编号", "MB1")
        AddRow("模板明细", "模板编号", "MB1")
        Dim lines = Tables("模板汇总.模板明细")
        ' Answering No declines the confirmation, so nothing is deleted; the default answer
        ' accepts it and yields both the question and the completion message.
        Answering(Sub() Click_424d1151(Args("模板操作")), DialogResult.No)
        Assert.Equal(1, lines.Rows.Count)
        Assert.Equal({"确认是否真的要删除?", "该记录删除完毕?"}, Answering(Sub() Click_424d1151(Args("模板操作"))))
        Assert.Equal(0, lines.Rows.Count)
        Answering(Sub() Click_4fa8c4dd(Args("模板操作")), DialogResult.No)
        Assert.Equal(1, Tables("模板汇总").Rows.Count)
        Answering(Sub() Click_4fa8c4dd(Args("模板操作")))
        Assert.Equal(0, Tables("模板汇总").Rows.Count)
    End Sub

    <Fact>
    Public Sub UndoBrowseClose()
        AddRow("模板汇总", "模板编号", "MB1", "单价", 1)
        AddRow("模板汇总", "模板编号", "MB2")
        Dim t = Tables("模板汇总")
        Dim a = Args("模板操作")
        ' Undo with no pending change only reports that; after 单价 is edited to 9, undo restores
        ' 1.0.
        Assert.Equal({"该记录未曾修改,无法撤销!:) "}, Answering(Sub() Click_aa1b361d(a)))
        t.Current("单价") = 9
        Assert.Equal({"已经撤销修改!:) "}, Answering(Sub() Click_aa1b361d(a)))
        Assert.Equal(1.0, t.Current("单价"))
        ' With two rows, the later asserts fix the effects: position 1 after 92c06cc2 then
        ' bbb182d8, and 0 after a85e951f.
        Assert.Equal({"已经移动到最顶部! "}, Answering(Sub() Click_92c06cc2(a)))
        Click_cedc30f1(a)
        Assert.Equal({"已经移动到最底部! "}, Answering(Sub() Click_bbb182d8(a)))
        Click_92c06cc2(a)
        Click_bbb182d8(a)
        Assert.Equal(1, t.Position)
        Click_a85e951f(a)
        Assert.Equal(0, t.Position)
        a.Form.Open()
        Click_c27001b9(a)
        Assert.False(a.Form.Opened)
        a.Form.Open()
        ' With an unsaved edit and the detail table hidden, No keeps the form open; accepting
        ' reverts 单价 to 1.0, disables AllowEdit, shows the detail table again and closes the form.
        t.Current("单价") = 9
        Tables("模板汇总.模板明细").Visible = False
        Answering(Sub() Click_c27001b9(a), DialogResult.No)
        Assert.True(a.Form.Opened)
        Answering(Sub() Click_c27001b9(a))
        Assert.Equal({1.0, False, True, False}, {t.Current("单价"), t.AllowEdit, Tables("模板汇总.模板明细").Visible, a.Form.Opened})
    End Sub

    <Fact>
    Public Sub RepriceFromRecentPrices()
        AddRow("模板汇总", "模板编号", "MB1")
        ' Only X has an 出库 price, so X gets 7 and the note 引用新单价, while Y keeps 4 and its note
        ' goes from 旧 to empty; the total is 2*7 + 3*4 = 26.
        Dim x = AddRow("模板明细", "模板编号", "MB1", "货品编码", "X", "数量", 2, "单价", 1)
        Dim y = AddRow("模板明细", "模板编号", "MB1", "货品编码", "Y", "数量", 3, "单价", 4, "说明", "旧")
        AddRow("近期出货价格", "方向", "出库", "货品编码", "X", "企业编码", "O'K", "新单价", 7)
        AddRow("近期出货价格", "方向", "入库", "货品编码", "Y", "企业编码", "O'K", "新单价", 9)
        Dim a = Args("模板操作")
        a.Form.Controls("TextBox8").Value = "O'K"
        ValueChanged_0dacdc73(a)
        Assert.Equal({7.0, 4.0}, {x("单价"), y("单价")})
        Assert.Equal({"引用新单价", ""}, {x("说明"), y("说明")})
        Assert.Equal(26.0, Tables("模板汇总").Current("单价"))
    End Sub

    <Fact>
    Public Sub PartnerForTemplate()
        Dim a = Args("模板操作")
        ' The part after the slash, C01, goes into TextBox8; 乙厂 has no slash and leaves TextBox8
        ' unchanged.
        a.Form.Controls("DropBox1").Text = "甲厂/C01"
        ValueChanged_dd866961(a)
        a.Form.Controls("DropBox1").Text = "乙厂"
        ValueChanged_dd866961(a)
        Assert.Equal("C01", a.Form.Controls("TextBox8").Text)
        ModalButtonClick_dd866961(a)
        ' The modal button cancels the event and opens 企业检索.
        Assert.True(a.Cancel And Forms("企业检索").Opened)
    End Sub

    <Fact>
    Public Sub TemplateList()
        AddRow("模板汇总", "模板编号", "MB1")
        AddRow("模板汇总", "模板编号", "MB2")
        ' The filter shows only MB1, yet the count text afterwards reports 2 records.
        Tables("模板汇总").Filter = "模板编号='MB1'"
        NodeMouseDoubleClick_6877815d(NodeArgs("导航", "模板"))
        Assert.Same(Tables("模板汇总"), MainTable)
        Assert.Equal("本次查询表中共有2条记录", Forms("导航").Controls("TextBox3").Text)
        DoubleClick_6877815d(Args("导航"))
        Assert.True(Forms("模板操作").Opened)
    End Sub
End Class
