Imports GDeclaration
''' <summary>
''' Runs one input request on a new frmInputComment by forwarding all arguments to it, then closes
''' the form and returns the form's Boolean result.
''' </summary>
Public Class GInputBox

    ''' <summary>
    ''' All parameters are ByRef, so any assignment that frm.InputValue makes to Value reaches the
    ''' caller's variable.
    ''' </summary>
    Public Function InputValue( _
                            ByRef Caption As String, _
                            ByRef Text As String, _
                            ByRef Value As String, _
                            Optional ByRef DefaultValue As String = "" _
                                ) As Boolean

        Dim frm As New frmInputComment
        Dim res As Boolean
        ' The result is taken before the form is closed.
        res = frm.InputValue(Caption, Text, Value, DefaultValue)
        frm.Close()
        Return res
    End Function

End Class
