' Stands in for the Foxtable host program: the arguments it hands to the project's events.
Namespace Foxtable

    Public Class ControlEventArgs
        Public Property Form As WinForm.Form
        Public Property Sender As Object
        Public Property Cancel As Boolean
    End Class

    Public Class FormEventArgs
        Public Property Form As WinForm.Form
    End Class

    Public Class TreeViewEventArgs
        Public Property Form As WinForm.Form
        Public Property Node As WinForm.TreeNode
    End Class

    Public Class BindingEventArgs
        Public Property Form As WinForm.Form
        Public Property Value As Object
    End Class

    Public Class DataColEventArgs
        Public Property DataCol As DataCol
        Public Property DataRow As DataRow
        Public Property NewValue As Object
        Public Property Cancel As Boolean
    End Class

    Public Class RowColEventArgs
        Public Property Row As Row
        Public Property Cancel As Boolean
    End Class

    Public Class TableEventArgs
        Public Property Table As Table
    End Class

    Public Class DrawCellEventArgs
        Public Property Row As Row
        Public Property Style As String = ""
    End Class

    Public Class RibbonTabEventArgs
    End Class

    Public Class BeforeConnectOuterDataSourceEventArgs
        Public Property Name As String = ""
        Public Property ConnectionString As String = ""
    End Class

End Namespace
