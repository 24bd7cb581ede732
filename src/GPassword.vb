Option Strict Off
Option Explicit On

''' <summary>
''' Asks for a login and password through frmPassword. Login, Password and Newpassword take the
''' entered values only on OK; canceled tells whether the dialog was left another way.
''' </summary>
Public Class GPassword
    Public Login As String = ""
    Public Password As String = ""
    Public Newpassword As String = ""
    Public Changed As Boolean
    Public canceled As Boolean

    Public Function Show(Optional ByVal ShowLogin As Boolean = True, Optional ByVal AllowChange As Boolean = False, Optional ByVal Title As String = "") As DialogResult
        Dim frm As New frmPassword
        Dim r As DialogResult
        r = frm.ShowMe(Me, ShowLogin, AllowChange, Title)
        canceled = (r <> DialogResult.OK)
        frm.Dispose()
        Return r
    End Function
End Class
