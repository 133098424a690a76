' Ribbon tab handlers that each switch the application to one table by first setting
' GlobalProperties.MainTable, then opening that table's record grid. The 往来企业, 员工资料 and 系统参数表
' handlers close every open form before opening any form. The 库存 handler closes no forms. It and
' Load_7f1e34d2 both open the 导航 form and select the first NavBar item, and the tab handler also
' rebuilds that form's tree from 库存.
Option Compare Text

Imports Foxtable
Imports Foxtable.Entities
Imports Foxtable.Utilities
Imports Foxtable.WinForm
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Module UserCode

    Sub SelectTab_1b9f60df(ByVal e As RibbonTabEventArgs)
        GlobalProperties.MainTable = GlobalProperties.Tables("往来企业")

        Dim form As Foxtable.WinForm.Form
        ' Closing each opened form first leaves 往来企业 as the only form opened by this handler.
        For Each form In GlobalProperties.Forms
            If form.Opened = True Then form.Close()
        Next

        GlobalProperties.Forms("往来企业").Open(Int32.MaxValue, Int32.MaxValue)
        GlobalProperties.Tables("往来企业").OpenRecordGrid(0)
    End Sub

    Sub SelectTab_5a7dd268(ByVal e As RibbonTabEventArgs)
        GlobalProperties.MainTable = GlobalProperties.Tables("员工资料")

        GlobalProperties.Tables("员工资料").OpenRecordGrid(0)
        GlobalProperties.Tables("员工资料").AutoSizeCols(2)

        Dim form As Foxtable.WinForm.Form
        For Each form In GlobalProperties.Forms
            If form.Opened = True Then form.Close()
        Next

        GlobalProperties.Forms("菜单").Open(Int32.MaxValue, Int32.MaxValue)
    End Sub

    Sub SelectTab_5eb27673(ByVal e As RibbonTabEventArgs)
        GlobalProperties.MainTable = GlobalProperties.Tables("库存")

        GlobalProperties.Forms("导航").Open(Int32.MaxValue, Int32.MaxValue)
        Dim treeview1 As TreeView = GlobalProperties.Forms("导航").Controls("TreeView1")
        Dim NavBar1 As NavBar
        Dim radiobutton1 As RadioButton

        NavBar1 = GlobalProperties.Forms("导航").Controls("NavBar1")

        GlobalProperties.MainTable = GlobalProperties.Tables("库存")
        NavBar1.SelectedIndex = 0

        GlobalProperties.Tables("库存").OpenRecordGrid(0)
        GlobalProperties.Tables("库存").AutoSizeCols(2)
        GlobalProperties.Tables("库存.出入库明细").AutoSizeCols(2)


        ' Clearing first keeps repeated selections of this tab from adding the nodes again.
        treeview1.Nodes.Clear()
        ' The path 货品类型|货品名称 gives two node levels, types with names beneath.
        treeview1.BuildTree("库存", "货品类型|货品名称", "", "")

        ' Inserted at index 0 after the build, so 加载全部记录 sits above every built node.
        treeview1.Nodes.Insert("加载全部记录", "加载全部记录", 0)
        radiobutton1 = GlobalProperties.Forms("导航").Controls("RadioButton1")
        radiobutton1.Checked = True
    End Sub

    ''' <summary>
    ''' Unlike the 库存 tab handler, this neither builds the tree nor opens a record grid.
    ''' </summary>
    Sub Load_7f1e34d2()
        GlobalProperties.Forms("导航").Open(Int32.MaxValue, Int32.MaxValue)

        GlobalProperties.MainTable = GlobalProperties.Tables("库存")
        Dim NavBar1 As NavBar = GlobalProperties.Forms("导航").Controls("NavBar1")
        NavBar1.SelectedIndex = 0
    End Sub

    Sub SelectTab_fe9aa6c3(ByVal e As RibbonTabEventArgs)
        GlobalProperties.MainTable = GlobalProperties.Tables("系统参数表")

        Dim form As Foxtable.WinForm.Form
        For Each form In GlobalProperties.Forms
            If form.Opened = True Then form.Close()
        Next

        ' No form is reopened after the loop here, unlike the other handlers that close forms.
        GlobalProperties.Tables("系统参数表").OpenRecordGrid(0)
    End Sub

End Module
