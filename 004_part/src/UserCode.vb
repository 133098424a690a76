' Event handlers for the stock table: a new item code that already exists in 库存 is rejected and
' focus returns to the edit form's text box, in-grid editing is blocked, the detail grid's columns
' are resized as the current row moves, and a double-click opens the edit form.
Option Compare Text

Imports Foxtable
Imports System.Windows.Forms


Public Module UserCode

    Public Sub DataColChanging(ByVal e As DataColEventArgs)
        If (e.DataCol.Name = "货品编码") Then
            ' Single quotes are doubled so the value stays valid inside the filter expression; any
            ' matching row cancels the change.
            Dim r1 = GlobalProperties.DataTables("库存").Find("货品编码 = '" & Replace(CStr(e.NewValue), "'", "''") & "'", "", 0)
            If r1 IsNot Nothing Then
                MessageBox.Show("输入的货品编码有重复值!" & e.NewValue)
                e.Cancel = True
                Dim TextBox1 = CType(GlobalProperties.Forms("库存编辑").Controls("TextBox1"), Foxtable.WinForm.TextBox)
                TextBox1.Select()
            End If
        End If
    End Sub

    Public Sub CurrentChanged(ByVal e As Foxtable.TableEventArgs)
        GlobalProperties.Tables("库存.出入库明细").AutoSizeCols(2)
    End Sub

    Public Sub PrepareEdit(ByVal e As Foxtable.RowColEventArgs)
        ' Cancelling unconditionally blocks every in-grid edit.
        e.Cancel = True
    End Sub

    Public Sub PositionChanged(ByVal e As Foxtable.TableEventArgs)
        GlobalProperties.Tables("库存.出入库明细").AutoSizeCols(2)

    End Sub

    Public Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)
        GlobalProperties.Forms("库存编辑").Open(Integer.MaxValue, Integer.MaxValue)  '让计算机自己判断控件坐标
    End Sub

End Module
