' The start: does the host's part for the project in the folder on the command line (project by
' default): opens it, signs the user in, raises the project events and the stock ribbon tab, and
' prints what came of it.
Imports Foxtable

Module Program
    Sub Main(ByVal args() As String)
        OpenProject(If(args.Length > 0, args(0), "project"))
        User.Name = Environment.UserName
        User.Type = 0
        Initialize()
        Dim source As New BeforeConnectOuterDataSourceEventArgs With {.Name = "将军数据库"}
        BeforeConnectOuterDataSource(source)
        AfterOpenProject()
        SelectTab_5eb27673(New RibbonTabEventArgs())

        Console.WriteLine("将军数据库: " & source.ConnectionString)
        Console.WriteLine("MainTable: " & MainTable.Name)
        For Each form As WinForm.Form In Forms
            If form.Opened Then Console.WriteLine("open form: " & form.Name)
        Next
        Dim tree As WinForm.TreeView = Forms("导航").Controls("TreeView1")
        Print(tree.Nodes)
    End Sub

    Private Sub Print(ByVal nodes As WinForm.TreeNodeCollection)
        For i As Integer = 0 To nodes.Count - 1
            Console.WriteLine(New String(" "c, 2 * nodes(i).Level) & nodes(i).Text)
            Print(nodes(i).Nodes)
        Next
    End Sub
End Module
