Option Strict Off
Option Explicit On

''' <summary>
''' One radio button per choice; choice is the index of the checked one.
''' </summary>
Friend Class FrmRadioList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the checked radio button. It starts as defaultChoice and then follows each click,
    ''' even if the dialog is later cancelled, so callers should check DialogResult before using it.
    ''' </summary>
    Public choice As Integer

    Public Sub Init(ByVal choices As List(Of String), ByVal Title As String, ByVal Icon As System.Drawing.Icon, ByVal defaultChoice As Integer)
        Dim i As Integer
        Me.Text = Title
        If Icon Is Nothing Then
            Me.ShowIcon = False
        Else
            Me.Icon = Icon
        End If
        ' Each button's Tag holds its index, so the one shared handler can tell which button was
        ' checked. A defaultChoice outside 0 to Count-1 checks no button, yet choice still takes
        ' that value.
        For i = 0 To choices.Count - 1
            Dim opt As New RadioButton
            opt.AutoSize = True
            opt.Text = choices(i)
            opt.Tag = i
            opt.Checked = (i = defaultChoice)
            ' The handler is attached after Checked is set, so setting the default does not raise
            ' it.
            AddHandler opt.CheckedChanged, AddressOf opt_CheckedChanged
            pnlChoices.Controls.Add(opt)
        Next
        choice = defaultChoice
        cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
    End Sub

    Private Sub opt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' This is late bound under Option Strict Off. The button that loses its check also raises
        ' the event, but only the newly checked one updates choice.
        If sender.Checked Then choice = sender.Tag
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
