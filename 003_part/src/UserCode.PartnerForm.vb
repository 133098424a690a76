' Handlers for the partner-company form. Two buttons move the 往来企业 grid cursor up one row or to
' the top, a double-click opens the 企业检索 search form, and the load handler fills two combo boxes
' and a navigation tree. Both navigation buttons refuse to move while the current row has unsaved
' edits, so the user must save or undo first.
Imports Foxtable
Imports Foxtable.Com
Imports Foxtable.Sheet
Imports Foxtable.Print
Imports Foxtable.Import
Imports Foxtable.Data
Imports Foxtable.WinForm
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Javascript

Partial Public Module UserCode
    Public Sub Click_945f9f2d(ByVal e As Foxtable.ControlEventArgs)
        With Tables("往来企业")
            ' Navigation only proceeds when the current row is Unchanged; an added, modified or
            ' deleted row shows the save-or-undo message instead.
            If .Current.DataRow.RowState = DataRowState.Unchanged Then
                ' Position 0 is the first row, so nothing is above it; the message also shows the
                ' current position.
                If .Position <= 0 Then
                    MessageBox.Show("已经移动到最顶部! " & .Position)
                Else
                    .Position = .Position - 1
                End If
            Else
                MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
            End If
        End With
    End Sub

    Public Sub DoubleClick_9c850dd6(ByVal e As Foxtable.ControlEventArgs)
        Forms("企业检索").Open()
        ' Cancelling stops the control's default double-click behaviour once the search form is
        ' open.
        e.Cancel = True
    End Sub

    Public Sub AfterLoad_b2117a09(ByVal e As Foxtable.FormEventArgs)
        Dim ComboBox1 As ComboBox = e.Form.Controls("ComboBox1")
        Dim CompanyRows As List(Of DataRow)
        Dim TreeIndex As Integer
        Dim Combo As ComboBox = Forms("往来企业").Controls("ComboBox1")
        ' ComboBox1 gets a fixed two-item list, while ComboBox2 is filled from the values already
        ' present in 地区分类.
        Combo.ComboList = "供货商|客户"
        Combo = Forms("往来企业").Controls("ComboBox2")
        Combo.ComboList = DataTables("往来企业").GetComboListString("地区分类")
        Dim ParentNode As TreeNode
        Dim TreeView1 As TreeView = e.Form.Controls("TreeView1")
        ParentNode = TreeView1.Nodes.Add("地区分类", "地区分类")
        ' Children are appended in order, so TreeIndex is always the index of the region node just
        ' added; with regions A and B, A is child 0 and B is child 1.
        TreeIndex = 0
        Dim ValueList As List(Of String) = DataTables("往来企业").GetUniqueValues("", "地区分类")
        For Each Region As String In ValueList
            ParentNode.Nodes.Add(Region)
            ParentNode = ParentNode.Nodes(TreeIndex)
            CompanyRows = DataTables("往来企业").Select("地区分类='" & Region & "'", "地区分类 ASC")
            For Each CompanyRow As DataRow In CompanyRows
                ParentNode.Nodes.Add(CompanyRow("商家名称"))
            Next
            TreeIndex = TreeIndex + 1
            ' Resets to the region root before the next region; this relies on that root being
            ' Nodes(0) until the load-all node is inserted below.
            ParentNode = TreeView1.Nodes(0)
        Next
        TreeIndex = 0
        ParentNode = TreeView1.Nodes.Add("商家分类", "商家分类")
        ValueList = DataTables("往来企业").GetUniqueValues("", "商家类别")
        For Each Category As String In ValueList
            ParentNode.Nodes.Add(Category)
            ParentNode = ParentNode.Nodes(TreeIndex)
            CompanyRows = DataTables("往来企业").Select("商家类别='" & Category & "'", "商家类别 ASC")
            For Each CompanyRow As DataRow In CompanyRows
                ParentNode.Nodes.Add(CompanyRow("商家名称"))
            Next
            TreeIndex = TreeIndex + 1
            ' The category root is Nodes(1) at this point; the insert below shifts both roots to
            ' positions 1 and 2, so it must come last.
            ParentNode = TreeView1.Nodes(1)
        Next
        TreeView1.Nodes.Insert("加载全部记录", "加载全部记录", 0)
        ' Puts keyboard focus on ComboBox1 once the form is built.
        ComboBox1.Select()
    End Sub

    Public Sub Click_b3caac70(ByVal e As Foxtable.ControlEventArgs)
        With Tables("往来企业")
            If .Current.DataRow.RowState = DataRowState.Unchanged Then
                .Position = 0
            Else
                MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
            End If
        End With
    End Sub
End Module
