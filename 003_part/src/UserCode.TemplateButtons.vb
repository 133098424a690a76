' Buttons for the 模板汇总 grid that add a template with a generated code, jump to the first row, and
' undo edits to the current row.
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
    Public Sub Click_95203a43(ByVal e As Foxtable.ControlEventArgs)
        Dim ParamRow As DataRow
        Dim TemplateCode As String
        With Tables("模板汇总")
            .AddNew()
            .Current("创建日期") = System.DateTime.Now
            .Current("创建人") = User.Name
            ParamRow = DataTables("系统参数表").Find("类别= '模板编号'")
            ' The counter in the 模板编号 parameter row is incremented before use, so each new
            ' template gets the next number: with prefix "MB" and counter 7, the code becomes
            ' "MB8".
            ParamRow("流水") = ParamRow("流水") + 1
            TemplateCode = ParamRow("内容") & ParamRow("流水")
            .Current("模板编号") = TemplateCode
        End With
    End Sub

    Public Sub Click_a85e951f(ByVal e As Foxtable.ControlEventArgs)
        With Tables("模板汇总")
            ' Unlike the other navigation buttons, this one moves without checking for unsaved
            ' edits.
            .Position = 0
        End With
    End Sub

    Public Sub Click_aa1b361d(ByVal e As Foxtable.ControlEventArgs)
        With Tables("模板汇总")
            If .Current.DataRow.RowState = DataRowState.Unchanged Then
                MessageBox.Show("该记录未曾修改,无法撤销!:) ")
            Else
                Tables("模板汇总").Current.Reject()
                MessageBox.Show("已经撤销修改!:) ")
            End If
        End With
    End Sub
End Module
