Option Strict Off
Option Explicit On

Friend Class frmInputComment
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into message group 12.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
    End Enum

    ''' <summary>
    ''' Shows Text above a box that starts with DefaultValue. Only OK writes the box into Value and
    ''' returns True.
    ''' </summary>
    Public Function InputValue(ByVal Caption As String, ByVal Text As String, ByRef Value As String, ByVal DefaultValue As String) As Boolean
        Me.Text = IIf(Caption = "", GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmInputComment, ELabel.ETitle), Caption)
        lblText.Text = Text
        txtValue.Text = DefaultValue
        cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        If Me.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Value = txtValue.Text
            Return True
        End If
        Return False
    End Function
End Class
