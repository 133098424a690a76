' Handles project events: after opening, it hides table captions for non-zero user types, opens
' the navigation form and sets the main table; it shows the row position in the status bar and
' sets the connection string for one named outer data source.
Option Compare Text

Imports Foxtable

Public Module UserCode

    Public Sub Initialize()
        '建议不要在这个过程中编写代码。请使用工程的主窗体的FormLoad事件。
    End Sub

    '工程打开之后发生。
    Public Sub AfterOpenProject()
        If GlobalProperties.User.Type<>0 then
            Foxtable.GlobalProperties.TableCaptionVisible=False  '隐藏分表标题
        End If
        GlobalProperties.Forms("导航").Open(Int32.MaxValue,Int32.MaxValue)
        GlobalProperties.MainTable=GlobalProperties.Tables("库存")
    End Sub

    '当前记录发生改变
    Public Sub PositionChanged(ByVal e As TableEventArgs)
        ' Position is zero-based, so adding one makes the first row show as row 1.
        Foxtable.RibbonMenu.StatusBar.Message1 = "第" & e.Table.Position + 1 & "行,共" & e.Table.Rows.Count & "行"
    End Sub

    '正在连接外部数据源时发生
    Public Sub BeforeConnectOuterDataSource(ByVal e As BeforeConnectOuterDataSourceEventArgs)
        If e.Name="将军数据库" Then
            ' The Jet database file is expected in the project folder, because its name is
            ' appended directly to ProjectPath.
            e.ConnectionString="Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & GlobalProperties.ProjectPath & "将军数据.mdb;Persist Security Info=False"
        End If


    End Sub



End Module
