Imports Foxtable
Imports Xunit
Imports DR = System.Windows.Forms.DialogResult

''' <summary>
''' Tests for the ledger table L and its editing form F. Each test starts from the fresh project
''' copy that HostTest makes, so rows added in one test never reach another.
''' </summary>
Public Class LedgerTests
    Inherits HostTest

    Private Const L As String = "往来帐", F As String = "往来帐处理"

    ''' <summary>
    ''' Adds a saved ledger row for partner P1 (甲厂) with status 正常, then writes the extra
    ''' column/value pairs in more and saves again, so a caller can override any default. For
    ''' example, Fee("6", "应收款", 70, "商家编码", "P2") gives a row for P2. more must hold an even number
    ''' of items, because more(i + 1) is read for each name.
    ''' </summary>
    Private Function Fee(ByVal no As String, ByVal kind As String, ByVal amount As Double, ByVal ParamArray more() As Object) As Foxtable.DataRow
        Dim r = AddRow(L, "费用流水", no, "商家编码", "P1", "商家名称", "甲厂", "金额类别", kind, "金额", amount, "状态", "正常")
        For i = 0 To more.Length - 1 Step 2
            r(CStr(more(i))) = more(i + 1)
        Next
        r.Save()
        Return r
    End Function

    ''' <summary>
    ''' Joins the Text of the named controls with "|" in the order given. For six empty controls the
    ''' result is five bars, "|||||".
    ''' </summary>
    Private Function Texts(ByVal form As String, ByVal ParamArray names() As String) As String
        Return String.Join("|", names.Select(Function(n) Forms(form).Controls(n).Text))
    End Function

    <Fact>
    Public Sub LedgerFormOpens()
        Click_00be9d81(Args("导航"))
        Assert.True(Forms(F).Opened)
        Forms(F).Close()
        DoubleClick_6fdb79f0(Args("导航"))
        Assert.True(Forms(F).Opened)
    End Sub

    <Fact>
    Public Sub TreeFiltersAndCounts()
        Fee("1", "应收款", 10)
        Fee("2", "应收款", 20, "商家名称", "乙厂")
        Fee("3", "付款", 5)
        ' Double-clicking the top node 应收款 is expected to make L the main table and keep only that
        ' amount kind, so two of the three rows are counted.
        NodeMouseDoubleClick_6fdb79f0(NodeArgs("导航", "应收款"))
        Assert.Same(Tables(L), MainTable)
        Assert.Equal("本次查询表中共有2条记录", Texts("导航", "TextBox3"))
        ' A child node narrows the rows further by partner name. Only row "2" has 乙厂, so it
        ' becomes current and the count drops to 1.
        NodeMouseDoubleClick_6fdb79f0(NodeArgs("导航", "应收款", "乙厂"))
        Assert.Equal("2", Tables(L).Current("费用流水"))
        Assert.Equal("本次查询表中共有1条记录", Texts("导航", "TextBox3"))
        NodeMouseDoubleClick_6fdb79f0(NodeArgs("导航", "加载全部记录"))
        Assert.Equal("本次查询表中共有3条记录", Texts("导航", "TextBox3"))
    End Sub

    <Fact>
    Public Sub PickedPartnerGetsTitleAndBalance()
        ' Worked example for P1: 应收款 1000, 收款 400, 应付款 300, 付款 100, and a balance of (1000 - 400)
        ' - (300 - 100) = 400. Row 5 is 作废 and must not be counted, and row 6 belongs to P2, which
        ' gets 70 with a balance of 70.
        Fee("1", "应收款", 1000) : Fee("2", "收款", 400) : Fee("3", "应付款", 300) : Fee("4", "付款", 100)
        Fee("5", "应收款", 50, "状态", "作废") : Fee("6", "应收款", 70, "商家编码", "P2")
        AddRow("往来企业", "商家编码", "P1", "商家名称", "甲厂", "地区分类", "华东")
        AddRow("往来企业", "商家编码", "P2", "商家名称", "乙厂", "地区分类", "华东")
        Dim shown = {"TextBox001", "TextBox002", "TextBox003", "TextBox04", "TextBox05", "GroupBox2"}
        Tables(L).AddNew() : Forms(F).Open()
        ValueChanged_40340f03(Args(F, "TextBox1"))
        ' Before any partner is picked, all six display controls are expected to be empty.
        Assert.Equal("|||||", Texts(F, shown))
        ' Each case is split on "=". The left part is the partner name picked in 企业检索, and the
        ' right part is the expected texts of shown, ending with the GroupBox2 caption "name-总帐".
        For Each c In {"甲厂|P1=1000.00|400.00|300.00|100.00|400.00|甲厂-总帐", "乙厂|P2=70.00|0.00|0.00|0.00|70.00|乙厂-总帐"}
            ModalButtonClick_71506d68(Args(F, "DropBox1"))
            Assert.True(Forms("企业检索").Opened)
            AfterLoad_55631aa8(FormArgs("企业检索"))
            NodeMouseDoubleClick_6c9b899c(NodeArgs("企业检索", "地区分类", "华东", c.Split("="c)(0)))
            ' The two handlers are called by hand in the order the form would raise them: the drop
            ' box's change first, then the text box's.
            ValueChanged_71506d68(Args(F, "DropBox1")) : ValueChanged_40340f03(Args(F, "TextBox1"))
            Assert.Equal(c.Split("="c)(1), Texts(F, shown))
        Next
    End Sub

    <Fact>
    Public Sub ChequeFieldsBecomeEditable()
        Dim t = Tables(L), c = Forms(F).Controls
        ' Both cheque columns and their controls start locked, so the assertion proves that
        ' ValueChanged_4106ec48 unlocks all four.
        t.Cols("支票开户行").AllowEdit = False : t.Cols("支票号").AllowEdit = False
        c("ComboBox4").Enabled = False : c("TextBox2").Enabled = False
        ValueChanged_4106ec48(Args(F))
        Assert.True(t.Cols("支票开户行").AllowEdit And t.Cols("支票号").AllowEdit And c("ComboBox4").Enabled And c("TextBox2").Enabled)
    End Sub

    <Fact>
    Public Sub DeleteOnYesButNotAnAutomaticEntry()
        ' Row "2" carries 备注 自动加入, which marks an entry the delete button is expected to refuse.
        Fee("1", "收款", 5) : Fee("2", "收款", 6, "备注", "自动加入")
        Dim t = Tables(L), a = Args(F)
        ' Answering No to the confirmation must keep both rows.
        Answering(Sub() Click_11ce1771(a), DR.No)
        Assert.Equal(2, t.Rows.Count)
        ' A Yes deletes row "1" and leaves row "2" current, with the table and both drop boxes
        ' locked.
        Answering(Sub() Click_11ce1771(a))
        Assert.Equal("2", t.Current("费用流水"))
        Assert.False(t.AllowEdit Or Forms(F).Controls("DropBox1").Enabled Or Forms(F).Controls("DropBox2").Enabled)
        ' Deleting the automatic entry shows the confirmation and then the refusal, and the row
        ' count stays at 1.
        Dim shown = Answering(Sub() Click_11ce1771(a))
        Assert.Equal({"确认是否真的要删除?", "自动加入所产生的费用无法在这里进行删除,你只能通过删除相关工单删除费用!"}, shown)
        Assert.Equal(1, t.Rows.Count)
    End Sub

    <Fact>
    Public Sub CloseAsksOnlyWhenChanged()
        Fee("1", "收款", 5)
        Dim t = Tables(L), a = Args(F)
        Forms(F).Open()
        ' With nothing changed, closing must show no box at all and close the form.
        Assert.Empty(Answering(Sub() Click_c97dd2a7(a)))
        Assert.False(Forms(F).Opened)
        Forms(F).Open()
        t.Current("金额") = 9
        ' With an edit pending, No keeps the form open and keeps the edit. Yes then closes the
        ' form, rolls 金额 back to 5 and leaves the table read-only.
        Answering(Sub() Click_c97dd2a7(a), DR.No)
        Assert.True(Forms(F).Opened)
        Assert.Equal(9.0, t.Current("金额"))
        Answering(Sub() Click_c97dd2a7(a))
        Assert.False(Forms(F).Opened Or t.AllowEdit)
        Assert.Equal(5.0, t.Current("金额"))
    End Sub

    <Fact>
    Public Sub SearchCountsTheMatches()
        ' The cases are "search text|expected count". "o'b" must find "O'Brien" in 摘要 even though
        ' it has a single quote and differs in case. "CK" matches 关联工单, "款" matches every amount
        ' kind, and empty text shows all three rows.
        Fee("1", "收款", 5, "摘要", "O'Brien 定金") : Fee("2", "付款", 6, "关联工单", "CK7") : Fee("3", "应收款", 7)
        For Each c In {"o'b|1", "CK|1", "款|3", "|3"}
            Forms(F).Controls("TextBox11").Text = c.Split("|"c)(0)
            Click_ce668c01(Args(F))
            Assert.Equal("本次查询表中共有" & c.Split("|"c)(1) & "条记录", Texts(F, "TextBox3"))
        Next
    End Sub

    <Fact>
    Public Sub VoucherTakesOutTheSlipEntriesAndSumsTheRest()
        Fee("FY1", "应收款", 100, "关联工单", "FY202600001")
        Fee("FY2", "应收款", 1134.5, "关联工单", "CK9", "商家名称", "乙厂")
        ' After loading, the CK9 entry supplies the partner and slip number and leaves the table.
        ' The 100 of the remaining FY1 entry is shown both in figures and in Chinese capital
        ' numerals.
        AfterLoad_d8f3f291(FormArgs("凭证"))
        Assert.Equal("收款凭证|乙厂|CK9|100.00  元|壹佰元整", Texts("凭证", "Label1", "Label3", "Label9", "Label19", "Label17"))
        Assert.True(IsDate(Texts("凭证", "Label7")))
        Assert.Equal(1, DataTables(L).DataRows.Count)
        ' An 应付款 entry switches the voucher title to 付款凭证, and the amount is still the 100 of FY1.
        Fee("FY3", "应付款", 7, "关联工单", "RK1")
        AfterLoad_d8f3f291(FormArgs("凭证"))
        Assert.Equal("付款凭证|RK1|100.00  元", Texts("凭证", "Label1", "Label9", "Label19"))
        ' The timer tick is expected to write the current time into TextBox2.
        TimerTick_dae8a36c(FormArgs("凭证"))
        Assert.InRange(CDate(Forms("凭证").Controls("TextBox2").Value), Now.AddMinutes(-1), Now)
    End Sub

    <Fact>
    Public Sub FeeNumberMovesOnAndRestartsInANewYear()
        ' 流水 holds a four-digit year followed by a five-digit counter, so y * 100000 + 41 yields
        ' the next number "FY" & y & "00042".
        Dim y = Now.Year, r = DataTables("系统参数表").Find("类别='费用编号'")
        Tables("系统参数表").Position = 1
        r("流水") = y * 100000 + 41 : r.Save()
        Assert.Equal("FY" & y & "00042", Functions.Execute("GET_FY_NUB"))
        ' A counter stored under 2019 is expected to restart at 00001 for the current year.
        r("流水") = 201900041 : r.Save()
        Assert.Equal("FY" & y & "00001", Functions.Execute("GET_FY_NUB"))
        ' Reopening reloads the project from the folder, which proves that GET_FY_NUB saved the
        ' restarted counter y * 100000 + 1.
        OpenProject(Folder)
        Assert.Equal(y * 100000 + 1, DataTables("系统参数表").Find("类别='费用编号'")("流水"))
    End Sub
End Class
