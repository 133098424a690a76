' Display helpers for stock slips, plus buttons for the 库存 grid. One bound-value formatter also
' refreshes the slip's timestamp label and builds its title from the company name stored in 系统参数表,
' choosing 入库单 or 出库单 by the slip code's prefix. The buttons jump to the last row, open 关联工单, or
' undo edits to the current row.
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
    Public Sub DataFormat_94bbb1c3(ByVal e As Foxtable.BindingEventArgs)
        Dim TimeLabel As Label = e.Form.Controls("Label14")
        e.Value = CUMoney(e.Value)
        ' This runs on each formatting pass, so the label shows the time of the latest refresh.
        TimeLabel.Text = System.DateTime.Now
        Dim ParamRow As DataRow
        Dim CodeLabel As Label
        Dim TitleLabel As Label = e.Form.Controls("Label4")
        ParamRow = DataTables("系统参数表").Find("类别 = '本企业名称'")
        CodeLabel = e.Form.Controls("Label1")
        Dim CodeText As String = CodeLabel.Text
        ' The code must be at least two characters long, or Substring throws; under Option Compare
        ' Text, "rk" also selects the inbound title.
        If CodeText.Substring(0, 2) = "RK" Then
            TitleLabel.Text = ParamRow("内容") & "入库单"
        Else
            TitleLabel.Text = ParamRow("内容") & "出库单"
        End If
    End Sub

    Public Sub DataFormat_951af85c(ByVal e As Foxtable.BindingEventArgs)
        ' Shows two fixed decimals, so 3.456 displays as 3.46.
        e.Value = Format(e.Value, "0.00")
    End Sub

    Public Sub Click_b3a3795c(ByVal e As Foxtable.ControlEventArgs)
        With Tables("库存")
            If .Current.DataRow.RowState = DataRowState.Unchanged Then
                ' Count - 1 is the last row's position.
                .Position = .Rows.Count - 1
            Else
                MessageBox.Show("该记录已经被修改,若想保存结果请先<保存修改>,否则请<撤销修改>! ")
            End If
        End With
    End Sub

    Public Sub ModalButtonClick_b3d2e3dd(ByVal e As Foxtable.ControlEventArgs)
        Forms("关联工单").Open()
    End Sub

    Public Sub Click_b74e63f8(ByVal e As Foxtable.ControlEventArgs)
        With Tables("库存")
            If .Current.DataRow.RowState = DataRowState.Unchanged Then
                MessageBox.Show("该记录未曾修改,无法撤销!:) ")
            Else
                ' Reject restores the row's values from before the unsaved edits.
                Tables("库存").Current.Reject()
                MessageBox.Show("已经撤销修改!:) ")
            End If
        End With
    End Sub
End Module
