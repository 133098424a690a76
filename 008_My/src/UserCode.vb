' Keeps template detail rows consistent: changing a goods code is cancelled when that code already
' exists in the detail table, and changing quantity or unit price re-sums the subtotals of
' matching detail rows into the current summary row's unit price.
Option Compare Text
Imports System
Imports System.Data
Imports System.StringComparer
Imports Foxtable
Imports Foxtable.Script
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Foxtable.Currency
Imports Foxtable.WinForm
Imports Foxtable.Util

Public Module UserCode

    Sub DataColChanging(ByVal e As Foxtable.DataColEventArgs)
        If e.DataCol.Name = "货品编码" Then
            ' Doubling single quotes keeps the new value inside the filter's quoted literal, and
            ' appending "" turns Nothing into empty text.
            Dim dr As Foxtable.DataRow = GlobalProperties.DataTables("模板明细").Find("货品编码 = '" & Replace(e.NewValue & "", "'", "''") & "'", "", 0)
            If dr IsNot Nothing Then
                e.Cancel = True
                MessageBox.Show("货品编码有重复值!" & e.NewValue)
                ' After cancelling, this moves to the edited row and blanks its code, so a new
                ' code must be entered.
                GlobalProperties.Tables("模板明细").Position = GlobalProperties.Tables("模板明细").FindRow(e.DataRow)
                GlobalProperties.Tables("模板明细").Current("货品编码") = ""
            End If
        End If
    End Sub

    Sub DataColChanged(ByVal e As Foxtable.DataColEventArgs)


        If e.DataCol.Name = "数量" Or e.DataCol.Name = "单价" Then

            Dim TextBox1 As Foxtable.WinForm.TextBox = GlobalProperties.Forms("模板操作").Controls("TextBox1")
            Dim drs As List(Of Foxtable.DataRow)
            ' The total covers the template number shown in TextBox1 on the 模板操作 form, not the
            ' changed row's own fields.
            drs = GlobalProperties.DataTables("模板明细").Select("[模板编号] = '" & Replace(TextBox1.Value & "", "'", "''") & "'")
            Dim num As Double = 0
            Dim dr As Foxtable.DataRow
            For Each dr In drs
                num = num + dr("小计")
            Next
            GlobalProperties.Tables("模板汇总").Current("单价") = num
        End If


    End Sub

End Module
