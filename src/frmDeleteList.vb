Option Strict Off
Option Explicit On

''' <summary>
''' Lists the links of the object to delete. Delete closes with OK and gives the check box back
''' to DeleteList.Checked; Cancel leaves DeleteList as it was.
''' </summary>
Friend Class frmDeleteList
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into message group 2.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ElblList = 1
    End Enum

    ''' <summary>
    ''' Optional. When it is Nothing, the form shows only the default texts, Delete stays enabled
    ''' and the check box stays hidden.
    ''' </summary>
    Public DeleteList As GDeleteList

    Private Sub frmDeleteList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDDeleteList, ELabel.ETitle)
        lblList.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDDeleteList, ELabel.ElblList)
        cmdDelete.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUDelete)
        cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        ' The check box is hidden first, so it stays hidden when no DeleteList is given.
        chkOption.Visible = False
        If Not DeleteList Is Nothing Then
            ' The object code is appended to the label. Trim removes the extra space when either
            ' part is empty.
            lblList.Text = Trim(lblList.Text & " " & DeleteList.ObjectCode)
            ' When EnableDelete is False, only Cancel remains usable.
            cmdDelete.Enabled = DeleteList.EnableDelete
            chkOption.Visible = DeleteList.ShowCheckBox
            chkOption.Text = DeleteList.CheckBoxlabel
            chkOption.Checked = DeleteList.Checked
        End If
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        ' The check box state goes back only on Delete. Cancel or a title-bar close leaves
        ' DeleteList.Checked unchanged, so callers should test for DialogResult OK.
        If Not DeleteList Is Nothing Then DeleteList.Checked = chkOption.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
