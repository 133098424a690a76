' Unchecks every radio button found in the form's Controls collection.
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
    Public Sub Click_ab0a0a5b(ByVal e As Foxtable.ControlEventArgs)
        Dim Ctrl As WinForm.Control
        Dim Radio As RadioButton
        For Each Ctrl In e.Form.Controls
            ' Other control types in the collection are skipped.
            If TypeOf Ctrl Is RadioButton Then
                Radio = Ctrl
                Radio.Checked = False
            End If
        Next
    End Sub
End Module
