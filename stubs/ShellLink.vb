' Stand-in for vbAccelerator's ShellLink (Windows shortcut files): the members GUI calls. It is no
' .lnk writer: Save writes the shortcut at the given path as a plain text file of its own, in
' UTF-8, one line each in this order:
'   [Shortcut]
'   Target=<program file>
'   WorkingDirectory=<folder the program starts in>
'   Arguments=<command-line arguments>
'   IconPath=<icon file>
Namespace vbAccelerator.Components.Shell

    Public Class ShellLink
        Implements IDisposable

        Public Target As String = ""
        Public WorkingDirectory As String = ""
        Public IconPath As String = ""
        Public Arguments As String = ""

        Public Sub Save(ByVal linkFile As String)
            IO.File.WriteAllLines(linkFile, New String() {"[Shortcut]", "Target=" & Target, "WorkingDirectory=" & WorkingDirectory, "Arguments=" & Arguments, "IconPath=" & IconPath})
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
