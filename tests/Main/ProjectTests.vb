Imports System.Windows.Forms
Imports Foxtable
Imports Xunit

Public Class ProjectTests
    Inherits HostTest

    <Fact>
    Public Sub SaveRefusesAnEmptyPiece()
        Tables("工价标准").AddNew()
        Dim shown = Answering(Sub() Click_4719c584(Args("工件标准维护")))
        Assert.Equal({"工件不能为空值!"}, shown)
    End Sub

    <Fact>
    Public Sub DeleteOnlyOnYes()
        AddRow("工价标准", "工件", "轴", "工序", "车", "工价", 1.5)
        Answering(Sub() Click_ec4d670b(Args("工件标准维护")), DialogResult.No)
        Assert.Equal(1, Tables("工价标准").Rows.Count)
        Answering(Sub() Click_ec4d670b(Args("工件标准维护")))
        Assert.Equal(0, Tables("工价标准").Rows.Count)
        Assert.Equal("壹仟贰佰叁拾肆元伍角", CUMoney("1234.50  元"))
        Assert.Equal("FY202600001", Functions.Execute("GET_FY_NUB"))
    End Sub
End Class
