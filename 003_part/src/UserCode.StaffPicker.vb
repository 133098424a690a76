' Staff picker for the 员工工作量 form. Loading builds a tree of departments with one child per
' employee, and each employee node's name is 姓名|员工编号. Double-clicking the load-all node rebuilds
' that tree. Double-clicking an employee node copies that employee's details into the current
' 员工薪资数据 row of the open 员工工作量 form and closes the picker; only piece-rate and hourly employees
' can be picked.
Option Compare Text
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
    Public Sub AfterLoad_9adae8fa(ByVal e As Foxtable.FormEventArgs)
        Dim StaffRows As List(Of DataRow)
        Dim TreeIndex As Integer
        Dim ParentNode As TreeNode
        Dim TreeView1 As TreeView = e.Form.Controls("TreeView1")
        ParentNode = TreeView1.Nodes.Add("部门", "部门")
        TreeIndex = 0
        Dim DepartList As List(Of String) = DataTables("员工资料").GetUniqueValues("", "部门")
        For Each DepartNode As String In DepartList
            ParentNode.Nodes.Add(DepartNode)
            ' Children are appended in order, so TreeIndex is the index of the department node
            ' just added; ParentNode then returns to the 部门 root for the next department.
            ParentNode = ParentNode.Nodes(TreeIndex)
            ' Doubling quotes keeps department names that contain an apostrophe inside the quoted
            ' filter value.
            StaffRows = DataTables("员工资料").Select("部门='" & Replace(DepartNode, "'", "''") & "'", "部门 ASC")
            For Each StaffRow As DataRow In StaffRows
                ' The "|" separator lets the double-click handler tell employee nodes from
                ' department nodes and recover the employee number.
                ParentNode.Nodes.Add(StaffRow("姓名") & "|" & StaffRow("员工编号"))
            Next
            TreeIndex = TreeIndex + 1
            ParentNode = TreeView1.Nodes(0)
        Next
    End Sub

    Public Sub NodeMouseDoubleClick_aecea840(ByVal e As Foxtable.TreeViewEventArgs)
        '"e" 代表触发此事件的对象,有关 "e" 的更多信息请查看帮助文档。

        Dim StaffRows As List(Of DataRow)
        Dim TreeView1 As TreeView = e.Form.Controls("TreeView1")

        ' Rebuilds the same tree as the load handler, then adds the load-all node at the top so it
        ' can be used again.
        If e.Node.Name = "加载全部记录" Then
            TreeView1.Nodes.Clear()
            Dim ParentNode As TreeNode = TreeView1.Nodes.Add("部门", "部门")
            Dim TreeIndex As Integer = 0
            Dim DepartList As List(Of String) = DataTables("员工资料").GetUniqueValues("", "部门")
            For Each DepartNode As String In DepartList
                ParentNode.Nodes.Add(DepartNode)
                ParentNode = ParentNode.Nodes(TreeIndex)
                StaffRows = DataTables("员工资料").Select("部门='" & Replace(DepartNode, "'", "''") & "'", "部门 ASC")
                For Each StaffRow As DataRow In StaffRows
                    ParentNode.Nodes.Add(StaffRow("姓名") & "|" & StaffRow("员工编号"))
                Next
                TreeIndex = TreeIndex + 1
                ParentNode = TreeView1.Nodes(0)
            Next

            TreeView1.Nodes.Insert("加载全部记录", "加载全部记录", 0)
            Exit Sub
        End If
        If e.Node.Name.Contains("|") Then

            Dim Textbox1 As TextBox = Forms("员工工作量").Controls("TextBox1")
            Dim DropBox1 As DropDownBox = Forms("员工工作量").Controls("DropBox1")
            Dim textbox2 As TextBox = Forms("员工工作量").Controls("TextBox2")

            ' For a node named "Name|E001" the split gives "Name" and "E001"; only the second part
            ' is used to look up the employee.
            Dim stringlist As String() = e.Node.Name.Split("|")

            Dim Findstaff As DataRow = DataTables("员工资料").Find("员工编号 = '" & stringlist(1) & "'")
            ' Nothing is written unless the employee exists and 员工工作量 is open; in that case the
            ' picker stays open.
            If Not Findstaff Is Nothing AndAlso Forms("员工工作量").Opened = True Then
                Dim dr As Row = Tables("员工薪资数据").Current
                ' With no current row, the last row of the grid is used instead; an empty grid gets a
                ' new row.
                If dr Is Nothing Then
                    Tables("员工薪资数据").Position = Tables("员工薪资数据").Rows.Count - 1
                    dr = Tables("员工薪资数据").Current
                    If dr Is Nothing Then Tables("员工薪资数据").AddNew() : dr = Tables("员工薪资数据").Current
                End If
                Select Case Findstaff("计薪方式")
                    Case "计件"
                        dr("员工编码") = Findstaff("员工编号")
                        dr("工序") = Findstaff("岗位")
                        ' For piece-rate work, the piece and quantity are cleared for entry, while
                        ' 工价 keeps whatever value the row already held.
                        dr("工件") = ""
                        dr("数量") = 0
                        dr("姓名") = Findstaff("姓名")
                        textbox2.Value = Findstaff("计薪方式")
                    Case "计时"
                        dr("员工编码") = Findstaff("员工编号")
                        ' Hourly rows use the fixed text 计时 for both process and piece, and take
                        ' the rate from the employee's 薪资.
                        dr("工序") = "计时"
                        dr("工件") = "计时"
                        dr("数量") = 0
                        dr("工价") = Findstaff("薪资")
                        dr("姓名") = Findstaff("姓名")
                        textbox2.Value = Findstaff("计薪方式")
                    Case Else
                        ' Monthly and other pay methods are rejected; the picker stays open and
                        ' the row keeps its earlier values.
                        MessageBox.Show("只有计时或计件的计薪方式方可以录入!")
                        Exit Sub
                End Select
                e.Form.Close()

            End If
        End If

    End Sub
End Module
