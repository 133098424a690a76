' Computes payroll for the period selected in ListBox1. Each 员工资料 row is dispatched on 计薪方式, and
' an amount is written into one 员工工资 row per employee, period and pay item; ListBox2 receives
' errors plus per-type counts and totals. Piece and hourly pay are summed from 员工薪资数据 work records
' as quantity times rate, while monthly pay copies the fixed 薪资 value. Option Compare Text makes
' the string comparisons here case-insensitive, and pay rows are saved once, after the whole loop.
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
    Public Sub Click_b0e9e68e(ByVal e As Foxtable.ControlEventArgs)
        '"e" 代表触发此事件的对象,有关 "e" 的更多信息请查看帮助文档。

        Dim a(2) As Double
        Dim b(2) As Integer
        Dim i As Integer = 0
        Dim PayItem As String
        Dim ProgBar As ProgressBar = e.Form.Controls("ProgressBar1")
        Dim ListBox2 As ListBox = e.Form.Controls("ListBox2")
        ' An empty filter selects every staff row.
        Dim StaffList As List(Of Foxtable.DataRow) = DataTables("员工资料").Select("")

        Dim ListBox1 As ListBox = e.Form.Controls("ListBox1")
        ' Without a period there is nothing to filter work records or pay rows by, so nothing is
        ' computed.
        If ListBox1.SelectedValue = "" Then
            MessageBox.Show("请选择帐期!")
            Exit Sub
        End If

        ListBox2.Items.Clear()
        ' The bar advances by one per staff row and reaches its maximum on the last row.
        ProgBar.Maximum = DataTables("员工资料").DataRows.Count
        ProgBar.Minimum = 0
        ProgBar.Value = 0
        For Each StaffDatarow As DataRow In StaffList
            i = i + 1
            ProgBar.Value = i
            Select Case StaffDatarow("计薪方式")
                Case "计件", "计时"
                    Dim Salary As Double = 0
                    If StaffDatarow("计薪方式") = "计件" Then
                        PayItem = "计件工资"
                    Else
                        PayItem = "计时工资"
                    End If
                    Dim salaryTable As List(Of DataRow) = DataTables("员工薪资数据").Select("[员工编码]='" & StaffDatarow("员工编号") & "' AND [帐期]='" & ListBox1.SelectedValue & "'")
                    For Each SalaryDatarow As DataRow In salaryTable
                        ' Example: records of 10 × 2.5 and 4 × 3 give 25 + 12 = 37 for the period.
                        Salary = Salary + SalaryDatarow("数量") * SalaryDatarow("工价")
                    Next
                    Dim PayDataRow As DataRow
                    Dim PayFilter As String = "员工编码 = '" & StaffDatarow("员工编号") & "' AND 帐期='" & ListBox1.SelectedValue & "' AND 项目='" & PayItem & "'"
                    PayDataRow = DataTables("员工工资").Find(PayFilter)
                    ' The row is matched on employee, period and item and reused, so rerunning the
                    ' same period overwrites amounts instead of adding duplicate pay rows.
                    If PayDataRow Is Nothing Then
                        PayDataRow = DataTables("员工工资").AddNew
                    End If
                    PayDataRow("员工编码") = StaffDatarow("员工编号")
                    PayDataRow("员工姓名") = StaffDatarow("姓名")
                    PayDataRow("帐期") = ListBox1.SelectedValue
                    PayDataRow("项目") = PayItem
                    PayDataRow("部门") = StaffDatarow("部门")
                    PayDataRow("金额") = Salary
                    ' The timestamp records when the amount was last computed, on every run.
                    PayDataRow("日期") = System.DateTime.Now
                    If StaffDatarow("计薪方式") = "计件" Then
                        a(0) = a(0) + Salary
                        b(0) = b(0) + 1
                    Else
                        a(1) = a(1) + Salary
                        b(1) = b(1) + 1
                    End If
                ' Monthly staff take the fixed 薪资 value, with no work records involved.
                Case "包月"

                    Dim PayFilter As String = "员工编码 = '" & StaffDatarow("员工编号") & "' AND 帐期='" & ListBox1.SelectedValue & "' AND 项目='包月工资'"
                    Dim PayDataRow As DataRow = DataTables("员工工资").Find(PayFilter)
                    If PayDataRow Is Nothing Then
                        PayDataRow = DataTables("员工工资").AddNew
                    End If
                    PayDataRow("员工编码") = StaffDatarow("员工编号")
                    PayDataRow("员工姓名") = StaffDatarow("姓名")
                    PayDataRow("部门") = StaffDatarow("部门")
                    PayDataRow("帐期") = ListBox1.SelectedValue
                    PayDataRow("项目") = "包月工资"
                    PayDataRow("金额") = StaffDatarow("薪资")
                    PayDataRow("日期") = System.DateTime.Now
                    a(2) = a(2) + StaffDatarow("薪资")
                    b(2) = b(2) + 1
                Case Else
                    ' Staff with any other pay method get no pay row and are only reported here.
                    ListBox2.Items.Add(StaffDatarow("员工编号") & StaffDatarow("姓名") & StaffDatarow("计薪方式") & "|计薪方式不正确!")
            End Select

        Next
        ' A single save commits every new and updated pay row together.
        DataTables("员工工资").Save()
        ListBox2.Items.Add("计件工资" & b(0) & "件;金额为" & Format(a(0), "0.00") & "元")
        ListBox2.Items.Add("计时工资" & b(1) & "件;金额为" & Format(a(1), "0.00") & "元")
        ListBox2.Items.Add("包月工资" & b(2) & "件;金额为" & Format(a(2), "0.00") & "元")
        ListBox2.Items.Add("总计计算工资" & (b(2) + b(1) + b(0)) & "件;金额为" & Format(a(0) + a(1) + a(2), "0.00") & "元")

    End Sub
End Module
