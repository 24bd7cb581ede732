' Stand-in for vbAccelerator's ShellLink (Windows shortcut files): the declarations GUI calls.
Namespace vbAccelerator.Components.Shell

    Public Class ShellLink
        Implements IDisposable

        Public Target As String = ""
        Public WorkingDirectory As String = ""
        Public IconPath As String = ""
        Public Arguments As String = ""

        Public Sub Save(ByVal linkFile As String)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
