' The host's side for the tests: a fresh copy of the project (data and form designs) for each test,
' rows put into its tables, the event arguments the host hands over, and answers to every MessageBox,
' so that no test can hang.
Imports System.IO
Imports System.Reflection
Imports Win = System.Windows.Forms
Imports Foxtable
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class HostTest
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "project-" & Guid.NewGuid().ToString("N"))

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        For Each f In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "project"))
            File.Copy(f, Path.Combine(Folder, Path.GetFileName(f)))
        Next
        OpenProject(Folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>Adds a saved row: column names and values in turn.</summary>
    Protected Function AddRow(ByVal table As String, ByVal ParamArray cells() As Object) As Foxtable.DataRow
        Dim row As Foxtable.DataRow = DataTables(table).AddNew()
        For i As Integer = 0 To cells.Length - 1 Step 2
            row(CStr(cells(i))) = cells(i + 1)
        Next
        row.Save()
        Return row
    End Function

    Protected Function Args(ByVal form As String, Optional ByVal sender As String = Nothing) As ControlEventArgs
        Return New ControlEventArgs With {.Form = Forms(form), .Sender = If(sender Is Nothing, Nothing, Forms(form).Controls(sender))}
    End Function

    Protected Function FormArgs(ByVal form As String) As FormEventArgs
        Return New FormEventArgs With {.Form = Forms(form)}
    End Function

    ''' <summary>A double-click on the node at the end of the path (node texts from the top), named as its text.</summary>
    Protected Function NodeArgs(ByVal form As String, ByVal ParamArray path() As String) As TreeViewEventArgs
        Dim nodes As WinForm.TreeNodeCollection = New WinForm.TreeView().Nodes
        Dim node As WinForm.TreeNode = Nothing
        For Each text As String In path
            node = nodes.Add(text)
            nodes = node.Nodes
        Next
        Return New TreeViewEventArgs With {.Form = Forms(form), .Node = node}
    End Function

    ''' <summary>A tree as text: each node's text, its children in brackets, siblings joined with ";".</summary>
    Protected Shared Function Tree(ByVal nodes As WinForm.TreeNodeCollection) As String
        Return String.Join(";", Enumerable.Range(0, nodes.Count).Select(Function(i) nodes(i).Text & If(nodes(i).Nodes.Count > 0, "(" & Tree(nodes(i).Nodes) & ")", "")))
    End Function

    ''' <summary>Runs the handler, answering its message boxes with the answers in turn (then Yes); gives their texts.</summary>
    Protected Function Answering(ByVal handler As Action, ByVal ParamArray answers() As Win.DialogResult) As List(Of String)
        Dim shown As New List(Of String)
        Dim queue As New Queue(Of Win.DialogResult)(answers)
        Using timer As New Win.Timer With {.Interval = 20}
            AddHandler timer.Tick,
                Sub()
                    If Win.Application.OpenForms.Count = 0 Then Exit Sub
                    Dim box As Win.Form = Win.Application.OpenForms(Win.Application.OpenForms.Count - 1)
                    Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    shown.Add(If(text Is Nothing, box.Text, CStr(text.GetValue(box))))
                    box.DialogResult = If(queue.Count > 0, queue.Dequeue(), Win.DialogResult.Yes)
                End Sub
            timer.Start()
            handler()
        End Using
        Return shown
    End Function
End Class
