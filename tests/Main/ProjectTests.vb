Imports Foxtable
Imports Xunit

''' <summary>
''' Tests for the project-level events: opening the project, the status bar, outer data sources and
''' the ribbon tabs.
''' </summary>
Public Class ProjectTests
    Inherits HostTest

    <Fact>
    Public Sub OpeningTheProjectOpensTheNavigationOnStock()
        ' User type 1 is expected to open 导航 on 库存 and hide the table captions, while type 0 in
        ' the next test keeps them shown.
        User.Type = 1
        AfterOpenProject()
        Assert.True(Forms("导航").Opened)
        Assert.Same(Tables("库存"), MainTable)
        Assert.False(TableCaptionVisible)
    End Sub

    <Fact>
    Public Sub CaptionsStayShownForTheAdministrator()
        User.Type = 0
        AfterOpenProject()
        Assert.True(TableCaptionVisible)
    End Sub

    <Fact>
    Public Sub StatusBarShowsThePositionFromOne()
        AddRow("库存", "货品编码", "A")
        AddRow("库存", "货品编码", "B")
        ' Position is zero-based and the status bar counts from one, so position 1 of two rows
        ' reads 第2行,共2行.
        Tables("库存").Position = 1
        PositionChanged(New TableEventArgs With {.Table = Tables("库存")})
        Assert.Equal("第2行,共2行", RibbonMenu.StatusBar.Message1)
    End Sub

    <Fact>
    Public Sub OnlyTheGeneralsDatabaseGetsTheJetConnection()
        ' Only the source named 将军数据库 gets a Jet connection to 将军数据.mdb in the project folder. Any
        ' other source keeps the string it came with.
        Dim general As New BeforeConnectOuterDataSourceEventArgs With {.Name = "将军数据库"}
        Dim other As New BeforeConnectOuterDataSourceEventArgs With {.Name = "其他", .ConnectionString = "keep"}
        BeforeConnectOuterDataSource(general)
        BeforeConnectOuterDataSource(other)
        Assert.Equal("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ProjectPath & "将军数据.mdb;Persist Security Info=False", general.ConnectionString)
        Assert.Equal("keep", other.ConnectionString)
    End Sub

    <Fact>
    Public Sub TabsSetTheirTableCloseTheFormsAndOpenTheirOwn()
        Forms("库存编辑").Open()
        ' Each tab sets its main table, closes the form the previous step opened and opens its
        ' own. Load_7f1e34d2 goes back to 库存 and 导航.
        SelectTab_1b9f60df(New RibbonTabEventArgs())
        Assert.Same(Tables("往来企业"), MainTable)
        Assert.False(Forms("库存编辑").Opened)
        Assert.True(Forms("往来企业").Opened)

        SelectTab_5a7dd268(New RibbonTabEventArgs())
        Assert.Same(Tables("员工资料"), MainTable)
        Assert.False(Forms("往来企业").Opened)
        Assert.True(Forms("菜单").Opened)

        SelectTab_fe9aa6c3(New RibbonTabEventArgs())
        Assert.Same(Tables("系统参数表"), MainTable)
        Assert.False(Forms("菜单").Opened)

        Load_7f1e34d2()
        Assert.Same(Tables("库存"), MainTable)
        Assert.True(Forms("导航").Opened)
    End Sub

    <Fact>
    Public Sub StockTabBuildsTheTreeOnceByTypeThenName()
        ' Two rows of type 钢 and one of 铝 give three top nodes: load-all, 钢 with 板 and 管, and 铝
        ' with 板.
        AddRow("库存", "货品编码", "1", "货品类型", "钢", "货品名称", "板")
        AddRow("库存", "货品编码", "2", "货品类型", "钢", "货品名称", "管")
        AddRow("库存", "货品编码", "3", "货品类型", "铝", "货品名称", "板")
        Dim nav As WinForm.NavBar = Forms("导航").Controls("NavBar1")
        ' NavBar1 starts on page 2, so the check for 0 proves the tab resets it. The tab runs
        ' twice, and three top nodes rather than five show the tree is built only once.
        nav.SelectedIndex = 2
        SelectTab_5eb27673(New RibbonTabEventArgs())
        SelectTab_5eb27673(New RibbonTabEventArgs())
        Dim tree As WinForm.TreeView = Forms("导航").Controls("TreeView1")
        Assert.Equal(3, tree.Nodes.Count)
        Assert.Equal("加载全部记录", tree.Nodes(0).Name)
        Assert.Equal("钢\管", tree.Nodes(1).Nodes(1).FullPath)
        Assert.Equal(1, tree.Nodes(2).Nodes.Count)
        Assert.Equal(0, nav.SelectedIndex)
        Assert.True(CType(Forms("导航").Controls("RadioButton1"), WinForm.RadioButton).Checked)
        Assert.Same(Tables("库存"), MainTable)
    End Sub
End Class
