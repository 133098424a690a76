Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

''' <summary>
''' Tests for the rate table 工价标准, its form F and the picker P that writes a rate into 员工薪资数据.
''' </summary>
Public Class RatesTests
    Inherits HostTest

    Const F = "工件标准维护", P = "工价选择"

    ''' <summary>
    ''' Adds three saved rates (工件/工序/工价): 轴/车 1.5, 套/铣 2 and 盘/车 3.
    ''' </summary>
    Private Sub Three()
        AddRow("工价标准", "工件", "轴", "工序", "车", "工价", 1.5)
        AddRow("工价标准", "工件", "套", "工序", "铣", "工价", 2)
        AddRow("工价标准", "工件", "盘", "工序", "车", "工价", 3)
    End Sub

    ''' <summary>
    ''' Runs DataColChanging with every message box answered and returns whether the change was
    ''' cancelled.
    ''' </summary>
    Private Function Change(col As String, v As Object) As Boolean
        Dim e As New DataColEventArgs With {.DataCol = DataTables("工价标准").DataCols(col), .NewValue = v}
        Answering(Sub() DataColChanging(e))
        Return e.Cancel
    End Function

    <Fact>
    Public Sub DuplicatePairRefused()
        Three()
        ' Adds 轴/铣, so both cases clash. As the messages show, 轴/车 is the current row. Changing 工件
        ' to 盘 would give the existing pair 车-盘, and changing 工序 to 铣 would give 铣-轴.
        AddRow("工价标准", "工件", "轴", "工序", "铣")
        For Each c In {"工件=盘=车-盘", "工序=铣=铣-轴"}
            Dim p = c.Split("="c)
            Dim e As New DataColEventArgs With {.DataCol = DataTables("工价标准").DataCols(p(0)), .NewValue = p(1)}
            Assert.Equal({"输入的工序工件重复!|" & p(2)}, Answering(Sub() DataColChanging(e)))
            Assert.True(e.Cancel)
        Next
    End Sub

    <Fact>
    Public Sub PairCheckSkipsBlanksAndQuotes()
        Three()
        ' Blank values and quotes skip the pair check. A quoted value is accepted, and so is a
        ' blank one. After 工序 is blanked, 套 is accepted even though the pair 套 with a blank 工序
        ' already exists.
        AddRow("工价标准", "工件", "", "工序", "车")
        AddRow("工价标准", "工件", "套", "工序", "")
        Assert.False(Change("工件", "o'k"))
        Assert.False(Change("工序", "o'k"))
        Assert.False(Change("工件", ""))
        Tables("工价标准").Current("工序") = ""
        Assert.False(Change("工件", "套"))
    End Sub

    <Fact>
    Public Sub GridReadOnlyDoubleClickOpensForm()
        Dim e As New RowColEventArgs
        ' The grid is expected to refuse direct edits, and a double-click opens F instead.
        PrepareEdit(e)
        Assert.True(e.Cancel)
        DoubleClick(e)
        Assert.True(Forms(F).Opened)
    End Sub

    <Fact>
    Public Sub NewRateAndSave()
        ' Saving a new record rejects 工件 first, then 工序, then a 工价 of 0. Button4 stays disabled
        ' until a save succeeds, after which the row is Unchanged and a second save reports
        ' nothing to save.
        Click_8cc321e2(Args(F))
        Dim r = Tables("工价标准").Current, b = Forms(F).Controls("Button4")
        Assert.False(b.Enabled)
        Assert.Equal({"工件不能为空值!"}, Answering(Sub() Click_4719c584(Args(F))))
        r("工件") = "轴"
        Assert.Equal({"工序不能为空值!"}, Answering(Sub() Click_4719c584(Args(F))))
        r("工序") = "车"
        Assert.Equal({"工价不能为0!"}, Answering(Sub() Click_4719c584(Args(F))))
        Assert.False(b.Enabled)
        r("工价") = 1.5
        Assert.Equal({"新增记录保存完毕!"}, Answering(Sub() Click_4719c584(Args(F))))
        Assert.True(b.Enabled)
        Assert.Equal(DataRowState.Unchanged, r.DataRow.RowState)
        Assert.Equal({"该记录未曾修改,不用再保存!:) "}, Answering(Sub() Click_4719c584(Args(F))))
    End Sub

    <Fact>
    Public Sub UndoRestoresSavedValues()
        Three()
        Dim r = Tables("工价标准").Current
        ' Undo on an unchanged row reports nothing to undo. After 工价 is set to 9, undo restores
        ' the saved 1.5.
        Assert.Equal({"该记录未曾修改,无法撤销!:) "}, Answering(Sub() Click_474b8a78(Args(F))))
        r("工价") = 9
        Answering(Sub() Click_474b8a78(Args(F)))
        Assert.Equal(1.5, r("工价"))
    End Sub

    <Fact>
    Public Sub DeleteOnlyOnYes()
        Three()
        Answering(Sub() Click_ec4d670b(Args(F)), DialogResult.No)
        Assert.Equal(3, Tables("工价标准").Rows.Count)
        Answering(Sub() Click_ec4d670b(Args(F)))
        Assert.Equal(2, Tables("工价标准").Rows.Count)
    End Sub

    <Fact>
    Public Sub BrowseStopsAtEnds()
        Three()
        Dim t = Tables("工价标准")
        ' Click_da5084e2 goes to the last row (2), and next past it shows a message.
        ' Click_3124c6af steps back to 1, Click_2bd40fae goes to the top, previous past it shows a
        ' message, and next returns to 1.
        Click_da5084e2(Args(F))
        Assert.Equal(2, t.Position)
        Assert.Equal({"已经移动到最底部! "}, Answering(Sub() Click_de446c82(Args(F))))
        Click_3124c6af(Args(F))
        Assert.Equal(1, t.Position)
        Click_2bd40fae(Args(F))
        Assert.Equal({"已经移动到最顶部! "}, Answering(Sub() Click_3124c6af(Args(F))))
        Click_de446c82(Args(F))
        Assert.Equal(1, t.Position)
    End Sub

    <Fact>
    Public Sub CloseAsksOnlyWhenChanged()
        Three()
        Dim m = Forms(F), r = Tables("工价标准").Current
        m.Open()
        ' This call is not wrapped in Answering, so any box would hang the test. Closing an
        ' unchanged row must happen silently.
        Click_ee83070f(Args(F))
        Assert.False(m.Opened)
        m.Open()
        r("工价") = 9
        Answering(Sub() Click_ee83070f(Args(F)), DialogResult.No)
        Assert.True(m.Opened)
        Answering(Sub() Click_ee83070f(Args(F)))
        Assert.False(m.Opened)
        Assert.Equal(1.5, r("工价"))
    End Sub

    <Fact>
    Public Sub SearchFiltersPieceOrStep()
        Three()
        Dim t = Tables("工价标准"), box = Forms(F).Controls("TextBox2")
        ' The search matches either 工序 or 工件: "车" keeps two rows, "套" keeps one and empty text
        ' keeps all three.
        box.Value = "车"
        Click_4a3ca4df(Args(F))
        Assert.Equal(2, t.Rows.Count)
        box.Value = "套"
        Click_4a3ca4df(Args(F))
        Assert.Equal(1, t.Rows.Count)
        box.Value = ""
        Click_4a3ca4df(Args(F))
        Assert.Equal(3, t.Rows.Count)
    End Sub

    <Fact>
    Public Sub TreeFiltersByStepThenPiece()
        Three()
        Dim t = Tables("工价标准")
        ' The top level of the tree is 工序, and each 工序 nests its 工件.
        NodeMouseDoubleClick_c6da914f(NodeArgs(F, "车"))
        Assert.Equal(2, t.Rows.Count)
        NodeMouseDoubleClick_c6da914f(NodeArgs(F, "车", "轴"))
        Assert.Equal(1, t.Rows.Count)
        NodeMouseDoubleClick_c6da914f(NodeArgs(F, "加载全部记录"))
        Assert.Equal(3, t.Rows.Count)
    End Sub

    <Fact>
    Public Sub ChoiceListsAreDistinct()
        Three()
        ' Both lists are distinct and sorted rather than kept in the insertion order 轴, 套, 盘.
        AfterLoad_340e8102(FormArgs(F))
        Dim c1 As WinForm.ComboBox = Forms(F).Controls("ComboBox1"), c2 As WinForm.ComboBox = Forms(F).Controls("ComboBox2")
        Assert.Equal("套|盘|轴", c1.ComboList)
        Assert.Equal("车|铣", c2.ComboList)
    End Sub

    <Fact>
    Public Sub PickerTreeSearchAndReload()
        Three()
        Dim tv As WinForm.TreeView = Forms(P).Controls("TreeView1")
        AfterLoad_eb9592f1(FormArgs(P))
        Dim built = Tree(tv.Nodes)
        ' Leaves read "工序|工件|工价", and the tree has 工件 and 工序 branches. Only a fragment of it is
        ' checked.
        Assert.Contains("轴(车|轴|1.5));工序(车(", built)
        Forms(P).Controls("TextBox1").Text = "轴"
        ' A search replaces the tree with a 临时检索 node holding the match, and 加载全部记录 restores the
        ' full tree.
        Click_8cee34d6(Args(P))
        Assert.Equal("加载全部记录;临时检索;车|轴|1.5", Tree(tv.Nodes))
        NodeMouseDoubleClick_2a5e3663(NodeArgs(P, "加载全部记录"))
        Assert.Equal(built, Tree(tv.Nodes))
    End Sub

    <Fact>
    Public Sub PickWritesOnlyWhileWorkloadOpen()
        Dim r = AddRow("员工薪资数据", "姓名", "张")
        AfterLoad_eb9592f1(FormArgs(P))
        Forms(P).Open()
        ' With 员工工作量 closed, picking a leaf writes nothing and leaves the picker open. Once it is
        ' open, the same pick fills 工序, 工件 and 工价 and closes the picker.
        NodeMouseDoubleClick_2a5e3663(NodeArgs(P, "工件", "轴", "车|轴|1.5"))
        Assert.Equal("", r("工件"))
        Assert.True(Forms(P).Opened)
        Forms("员工工作量").Open()
        NodeMouseDoubleClick_2a5e3663(NodeArgs(P, "工件", "轴", "车|轴|1.5"))
        Assert.Equal({"车", "轴", 1.5}, {r("工序"), r("工件"), r("工价")})
        Assert.False(Forms(P).Opened)
    End Sub
End Class
