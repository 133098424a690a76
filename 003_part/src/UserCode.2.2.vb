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

End Module
