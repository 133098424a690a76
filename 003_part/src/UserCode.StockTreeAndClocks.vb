' One button switches the main grid to 库存 and rebuilds the 导航 form's tree, grouped by warehouse
' and then goods name, with a load-all node on top. Two timer handlers each write the current time
' into a clock label.
Imports Foxtable
Imports Foxtable.Com
Imports Foxtable.Sheet
Imports Foxtable.Print
Imports Foxtable.Import
Imports Foxtable.Data
Imports Foxtable.WinForm
Imports System.Drawing.Imaging
Imports System.Javascript

Partial Public Module UserCode
    Public Sub Click_9521e3d3(ByVal e As Foxtable.ControlEventArgs)
        Dim NavTree As TreeView = Forms("导航").Controls("TreeView1")
        MainTable = Tables("库存")
        Tables("库存").OpenRecordGrid()
        NavTree.Nodes.Clear()
        ' The "存放仓库|货品名称" path puts warehouse nodes at the first level and goods names beneath
        ' them.
        NavTree.BuildTree("库存", "存放仓库|货品名称")
        NavTree.Nodes.Insert("加载全部记录", "加载全部记录", 0)
    End Sub

    Public Sub TimerTick_9689201f(ByVal e As Foxtable.FormEventArgs)
        Dim TimeLabel As Label = e.Form.Controls("Label12")
        TimeLabel.Text = System.DateTime.Now
    End Sub

    Public Sub TimerTick_9a26036b(ByVal e As Foxtable.FormEventArgs)
        Dim TimeLabel As Label = e.Form.Controls("Label11")
        TimeLabel.Text = System.DateTime.Now
    End Sub
End Module
