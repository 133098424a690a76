' Rebuilds the 往来企业 search tree from the text typed in TextBox14. One root node holds every
' company whose 商家名称 contains the keyword, and the tree is expanded so all matches show.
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
    Public Sub Click_b8a0e7ec(ByVal e As Foxtable.ControlEventArgs)
        '"e" 代表触发此事件的对象,有关 "e" 的更多信息请查看帮助文档。

        Dim FindDatarows As List(Of Foxtable.DataRow)
        Dim Findtext As TextBox = e.Form.Controls("TextBox14")
        Dim Searchnode As TreeNode
        Dim searchtree As TreeView = e.Form.Controls("TreeView6")

        searchtree.Nodes.Clear()
        searchtree.Nodes.Insert("加载全部记录", "加载全部记录", 0)
        Searchnode = searchtree.Nodes(0)
        ' The root keeps the name 加载全部记录 but displays 筛选结果.
        Searchnode.Text = "筛选结果"
        ' Doubling single quotes keeps the keyword inside the quoted Like pattern, so A'B becomes
        ' A''B. The * wildcards on both sides give a substring match, and an empty box matches
        ' every row.
        Dim Keyword As String = Convert.ToString(Findtext.Value).Replace("'", "''")
        FindDatarows = DataTables("往来企业").Select("[商家名称] Like  '*" & Keyword & "*'")
        For Each FindDatarow As DataRow In FindDatarows
            Searchnode = searchtree.Nodes(0)
            Searchnode.Nodes.Add(FindDatarow("商家名称"))
        Next

        searchtree.ExpandAll()
    End Sub
End Module
