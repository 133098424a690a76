Imports Foxtable
Imports Foxtable.WinForm
Imports Xunit

''' <summary>
''' Tests for the partner table P, its form, and the picker form S that writes a chosen partner into
''' other forms.
''' </summary>
Public Class PartnerTests
    Inherits HostTest

    Private Const P As String = "往来企业", S As String = "企业检索"
    Private Const Edited As String = "该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! "

    ''' <summary>
    ''' Every test starts with three partners: two in 华东 and one in 华南, two 客户 and one 供货商. The name
    ''' O'Neil carries a single quote, so filters and searches are tested against it.
    ''' </summary>
    Public Sub New()
        For Each r In {"P1 甲厂 华东 客户", "P2 O'Neil 华东 供货商", "P3 丙厂 华南 客户"}
            Dim v = r.Split(" "c)
            AddRow(P, "商家编码", v(0), "商家名称", v(1), "地区分类", v(2), "商家类别", v(3))
        Next
    End Sub

    ''' <summary>
    ''' Returns the names of the rows the table currently shows, in view order, joined with ";".
    ''' </summary>
    Private Function Names() As String
        Return String.Join(";", Tables(P).Rows.Select(Function(r) r("商家名称")))
    End Function

    <Fact>
    Public Sub FormOpensWithListsAndTreeEachTime()
        ' The loop runs twice, the second time after closing the form, to show that reopening
        ' rebuilds the lists and tree instead of adding to them.
        For Each reopen In {False, True}
            If reopen Then Forms(P).Close()
            Forms(P).Open() : AfterLoad_b2117a09(FormArgs(P))
            Dim c = Forms(P).Controls, c1 As ComboBox = c("ComboBox1"), c2 As ComboBox = c("ComboBox2"), tv As TreeView = c("TreeView1")
            Assert.Equal("供货商|客户 华东|华南", c1.ComboList & " " & c2.ComboList)
            ' Each combo list holds every category or region once. The tree nests region or
            ' category, then partner names.
            Assert.Equal("加载全部记录;地区分类(华东(甲厂;O'Neil);华南(丙厂));商家分类(供货商(O'Neil);客户(甲厂;丙厂))", Tree(tv.Nodes))
        Next
    End Sub

    <Fact>
    Public Sub BrowseStopsAtTheEndsAndNotFromAnEditedRow()
        ' at collects the position after each move: next, last, next past the end, previous,
        ' first, and previous past the top, giving "122100". The two moves that fail show
        ' messages, and the top one ends with the position 0.
        Dim t = Tables(P), a = Args(P), at = ""
        Dim shown = Answering(
            Sub()
                Click_ec67f289(a) : at &= t.Position
                Click_e67361c0(a) : at &= t.Position
                Click_ec67f289(a) : at &= t.Position
                Click_945f9f2d(a) : at &= t.Position
                Click_b3caac70(a) : at &= t.Position
                Click_945f9f2d(a) : at &= t.Position
                ' Once the current row has an edit, each of the four moves is expected to show the
                ' Edited message and nothing else.
                t.Current("地址") = "改"
                Click_ec67f289(a) : Click_e67361c0(a) : Click_945f9f2d(a) : Click_b3caac70(a)
            End Sub)
        Assert.Equal("122100", at)
        Assert.Equal({"已经移动到最底部! ", "已经移动到最顶部! 0", Edited, Edited, Edited, Edited}, shown)
    End Sub

    <Fact>
    Public Sub UndoOnlyAnEditedRowAndDeleteOnYes()
        Dim t = Tables(P), a = Args(P)
        t.Current("商家名称") = "改"
        ' The first undo reverts the edit, and the second finds nothing to undo; each shows its
        ' own message.
        Dim shown = Answering(Sub() Click_1a48372a(a))
        shown.AddRange(Answering(Sub() Click_1a48372a(a)))
        Assert.Equal({"已经撤销修改!:) ", "该记录未曾修改,无法撤销!:) "}, shown)
        Assert.Equal("甲厂", t.Current("商家名称"))
        ' No keeps all three rows. Yes deletes the current row, 甲厂.
        Answering(Sub() Click_67f1ebb9(a), Windows.Forms.DialogResult.No)
        Assert.Equal(3, t.Rows.Count)
        Answering(Sub() Click_67f1ebb9(a))
        Assert.Equal("O'Neil;丙厂", Names())
    End Sub

    <Fact>
    Public Sub CloseRefusedWhileEdited()
        Dim f = Forms(P), a = Args(P)
        f.Open()
        Tables(P).Current("地址") = "改"
        ' With an edit pending, closing is refused: the message is shown, Cancel is set and the
        ' form stays open.
        Assert.Equal({"请先保存修改数据后再退出!"}, Answering(Sub() Click_f56ab6d1(a)))
        Assert.True(a.Cancel And f.Opened)
        Tables(P).Current.Reject()
        ' A new args object is needed here, because the first one already has Cancel set.
        Assert.Empty(Answering(Sub() Click_f56ab6d1(Args(P))))
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub TreeFiltersByBranchAndName()
        ' Each case reads "node path=expected names", with the levels of the path separated by
        ' "\". A branch keeps all its rows, a leaf keeps one name, and 加载全部记录 brings back all
        ' three.
        For Each c In {"地区分类\华东=甲厂;O'Neil", "商家分类=甲厂;O'Neil", "商家分类\客户=甲厂;丙厂", "地区分类\华东\甲厂=甲厂", "加载全部记录=甲厂;O'Neil;丙厂"}
            NodeMouseDoubleClick_e3b8dc7e(NodeArgs(P, c.Split("="c)(0).Split("\"c)))
            Assert.Equal(c.Split("="c)(1), Names())
        Next
        Assert.Same(Tables(P), MainTable)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensThePicker()
        Dim a = Args(P)
        ' Double-clicking is expected to open the picker and set Cancel on the event.
        DoubleClick_9c850dd6(a)
        Assert.True(Forms(S).Opened And a.Cancel)
    End Sub

    <Fact>
    Public Sub PickerTreeAndSearches()
        Dim f = Forms(S), tv As TreeView = f.Controls("TreeView1"), tv6 As TreeView = f.Controls("TreeView6")
        ' Leaves in the picker read "name|code".
        Dim want = "加载全部记录;地区分类(华东(甲厂|P1;O'Neil|P2);华南(丙厂|P3));商家分类(供货商(O'Neil|P2);客户(甲厂|P1;丙厂|P3))"
        AfterLoad_55631aa8(FormArgs(S))
        Assert.Equal(want, Tree(tv.Nodes))
        ' Click_c7493692 must rebuild exactly the same tree, with no nodes duplicated.
        Click_c7493692(Args(S))
        Assert.Equal(want, Tree(tv.Nodes))
        ' "南" finds 丙厂 although its name lacks 南, so the search covers a column other than the
        ' name. "o'n" finds O'Neil despite the quote and the change in case.
        f.Controls("TextBox1").Text = "南"
        Click_d9040004(Args(S))
        Assert.Equal("临时检索;丙厂|P3", Tree(tv.Nodes))
        f.Controls("TextBox1").Text = "o'n"
        Click_d9040004(Args(S))
        Assert.Equal("临时检索;O'Neil|P2", Tree(tv.Nodes))
        ' TreeView6 lists its matches under 筛选结果. After the "厂" search, that node's Name is
        ' 加载全部记录.
        f.Controls("TextBox14").Text = "'N"
        Click_b8a0e7ec(Args(S))
        Assert.Equal("筛选结果(O'Neil)", Tree(tv6.Nodes))
        f.Controls("TextBox14").Text = "厂"
        Click_b8a0e7ec(Args(S))
        Assert.Equal("筛选结果(甲厂;丙厂) 加载全部记录", Tree(tv6.Nodes) & " " & tv6.Nodes(0).Name)
    End Sub

    <Fact>
    Public Sub PickWritesThePartnerIntoTheOpenForms()
        ' Both tables need a current row and the three forms must be open, so a pick has somewhere
        ' to write. 出入库明细 is locked so the test can prove the pick unlocks it.
        Tables("出入库汇总").AddNew()
        Tables("往来帐").AddNew()
        For Each n In {"输入出入库单", "往来帐处理", "模板操作", S} : Forms(n).Open() : Next
        Dim f = Forms(S)
        DataTables("出入库明细").AllowEdit = False
        Dim m = Forms("模板操作").Controls, picked = Function() String.Join(";", From r In {Tables("出入库汇总").Current, Tables("往来帐").Current}
            Select r("商家名称") & r("商家编码")) & ";" & m("DropBox1").Text & m("TextBox8").Text
        Click_d9040004(Args(S))
        ' Picking a leaf writes the name and code into both current rows and into DropBox1 and
        ' TextBox8 of 模板操作, then closes the picker.
        NodeMouseDoubleClick_6c9b899c(NodeArgs(S, "O'Neil|P2"))
        Assert.Equal("O'NeilP2;O'NeilP2;O'NeilP2", picked())
        Assert.True(DataTables("出入库明细").AllowEdit)
        Assert.False(f.Opened)
        f.Open() : AfterLoad_55631aa8(FormArgs(S))
        ' A branch node such as 华南 picks nothing and leaves the picker open.
        NodeMouseDoubleClick_6c9b899c(NodeArgs(S, "地区分类", "华南"))
        Assert.True(f.Opened)
        NodeMouseDoubleClick_6c9b899c(NodeArgs(S, "地区分类", "华南", "丙厂|P3"))
        Assert.Equal("丙厂P3;丙厂P3;丙厂P3", picked())
        Assert.False(f.Opened)
    End Sub

    <Fact>
    Public Sub QueryTabsSetDatesAndRebuildTheTree()
        ' Tab 1 is expected to clear DateTimePicker3. Tab 3 sets all four pickers to now and
        ' replaces the old node in TreeView6 with a region tree, where O'Neil is listed before 甲厂.
        Dim a = Args("往来查询", "TabControl1"), f = a.Form, tv As TreeView = f.Controls("TreeView6")
        tv.Nodes.Add("旧")
        a.Sender.SelectedIndex = 1
        SelectedIndexChanged_2292c608(a)
        Assert.Null(f.Controls("DateTimePicker3").Value)
        a.Sender.SelectedIndex = 3
        SelectedIndexChanged_2292c608(a)
        For i = 1 To 4
            Assert.InRange(CDate(f.Controls("DateTimePicker" & i).Value), Now.AddMinutes(-1), Now)
        Next
        Assert.Equal("华东(O'Neil;甲厂);华南(丙厂)", Tree(tv.Nodes))
    End Sub
End Class
