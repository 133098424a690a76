' Two helpers for Foxtable forms and tables. AGET_FY_NUB issues sequential numbers from a counter
' that restarts every year, and saves the counter on each call. A取工作量 fills the 员工工作量 form with
' the work records of the current 员工薪资数据 row for the period selected in ListBox1.
Option Compare Text
Imports System
Imports System.Math
Imports Foxtable
Imports Foxtable.Util
Imports Foxtable.ChineseFunctions
Imports System.Collections.Generic

Public Module UserCode

    '生成年度的单号
    Public Function AGET_FY_NUB(ByVal Args() As Object) As Object
        Dim FAZD_DR As Foxtable.DataRow = GlobalProperties.DataTables("系统参数表").Find("类别= '费用编号'", "", 0)
        Dim NY As String = System.DateTime.Now.Year
        Dim DH As String
        Dim TEMP_NY As String = FAZD_DR("流水")
        ' The counter holds the year followed by five digits. When its first four characters are
        ' not the current year, it restarts at year & "00000", so the first number of a new year
        ' ends in 00001.
        If TEMP_NY.Substring(0, 4) <> NY Then
            FAZD_DR("流水") = NY & "00000"
        End If
        FAZD_DR("流水") += 1
        DH = FAZD_DR("内容") & FAZD_DR("流水")
        ' Saving here lets the next call continue from this value instead of reissuing it.
        FAZD_DR.Save()
        Return DH
    End Function

    Public Function A取工作量(ByVal Args() As Object) As Object
        Dim LB_MIN As Foxtable.WinForm.Label = GlobalProperties.Forms("员工工作量").Controls("Label10")
        Dim LB_MAX As Foxtable.WinForm.Label = GlobalProperties.Forms("员工工作量").Controls("Label11")
        Dim TBJSFS As Foxtable.WinForm.TextBox = GlobalProperties.Forms("员工工作量").Controls("TextBox2")
        Dim LBYG As Foxtable.WinForm.ListBox = GlobalProperties.Forms("员工工作量").Controls("ListBox1")
        Dim LBSJ As Foxtable.WinForm.ListBox = GlobalProperties.Forms("员工工作量").Controls("ListBox2")
        Dim GB As Foxtable.WinForm.GroupBox = GlobalProperties.Forms("员工工作量").Controls("GroupBox3")
        Dim r As Foxtable.Row
        r = GlobalProperties.Tables("员工薪资数据").Current
        Dim I As Integer = 0
        ' Returns 0 when nothing was filled and 1 after the form is updated.
        If r Is Nothing Then
            Return I
        End If
        If GlobalProperties.Forms("员工工作量").Opened = False Then
            Return I
        End If
        ' Clearing first stops records from an earlier selection piling up in the list.
        LBSJ.Items.Clear()
        Dim ZE As Double = 0
        Dim DR As Foxtable.DataRow
        Dim DRS As List(Of Foxtable.DataRow)
        Dim sql As String
        Dim GB_TEXT As String
        sql = "[员工编码] = '" & r("员工编码") & "' And [帐期]='" & LBYG.SelectedValue & "'"
        DRS = GlobalProperties.DataTables("员工薪资数据").Select(sql)
        For Each DR In DRS
            LBSJ.Items.Add(DR("工件") & "|" & DR("工序") & "|" & DR("工价") & "|" & DR("数量"))
            ' Each record adds 工价 × 数量, so 2.5 × 40 adds 100 to the total.
            ZE += (DR("工价") * DR("数量"))

        Next
        '用当前行的姓名和员工编码 找到后面的 其他信息
        GB_TEXT = r("姓名") & "|" & LBYG.SelectedValue
        GB.Text = GB_TEXT
        LB_MIN.Text = "小写:" & Format(ZE, "0.00") & "元"
        LB_MAX.Text = "大写:" & CUMoney(ZE)
        ' Employee codes from the salary rows are matched against 员工编号 in 员工资料.
        Dim dr2 As Foxtable.DataRow = GlobalProperties.DataTables("员工资料").Find("员工编号= '" & r("员工编码") & "'", "", 0)
        TBJSFS.Value = dr2("计薪方式")
        I += 1
        Return I
    End Function


End Module
