' Runs a modal login dialog that fills a GPassword object passed to ShowMe, with the caller's
' flags deciding whether the login field and the change-password button appear, and
' message-catalogue texts labelling the controls. Load resets the object's password and flags,
' then lays the form out through ResizeFrame, which the change button calls again once the
' new-password frame is shown. OK copies login, password and new password back only when the two
' new-password entries match after trimming, while Cancel writes nothing back. The caller reads
' the outcome from the DialogResult that ShowMe returns.
Option Strict Off
Option Explicit On
Friend Class frmPassword
	Inherits System.Windows.Forms.Form
	Private Pass As GPassword
	Private ShowLogin As Boolean
	Private AllowChange As Boolean
    Private Enum ELabel
        ETitle = 0
        EcmdCancel
        EcmdOk
        ElblPassword
        EcmdChange
        ElblNew1
        ElblNew2
        EmsgInvalidPasswordTitle
        EmsgInvalidPassword
        ElblLogin
    End Enum
	
    ''' <summary>
    ''' The flags are stored before ShowDialog because Load and ResizeFrame, which run during it,
    ''' read them.
    ''' </summary>
    Public Function ShowMe(ByRef P As GPassword, ByRef pShowLogin As Boolean, ByRef pAllowChange As Boolean, ByRef Title As String) As System.Windows.Forms.DialogResult
        Pass = P
        ShowLogin = pShowLogin
        AllowChange = pAllowChange
        ' The catalogue's texts are set before the caller's title, which replaces its caption.
        Call LoadMessage()
        If Title <> "" Then
            Me.Text = Title
        End If
        Return Me.ShowDialog()
    End Function
	
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
	End Sub
	
    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
        ' The frame is made visible before ResizeFrame so the password frame grows to its 86-pixel
        ' change height; cmdChange is hidden afterwards because ResizeFrame resets its visibility
        ' from AllowChange.
        fraChangePassword.Visible = True
        Call ResizeFrame()
        GUII.SetFocus(mskPassword)
        cmdChange.Visible = False
        picPassword.Visible = True
        Pass.Changed = True
    End Sub
	
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        'The 2 passwords do not match
        If Trim(mskNew1.Text) = Trim(mskNew2.Text) Then
            ' Two empty entries also match, so an empty new password is stored; the untrimmed text
            ' of the first box is what gets kept.
            Pass.Newpassword = mskNew1.Text
        Else
            MsgBox(GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EmsgInvalidPassword), MsgBoxStyle.Exclamation, _
                       GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EmsgInvalidPasswordTitle))
            Exit Sub
        End If
        Pass.Login = txtLogin.Text
        Pass.Password = mskPassword.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
	
    Private Sub frmPassword_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        ' Focus skips to the password box only when a non-blank login is already shown.
        If ShowLogin And Trim(Pass.Login) <> "" Then
            GUII.SetFocus(mskPassword)
        End If
	End Sub
	
    Private Sub frmPassword_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        fraChangePassword.Visible = False
        txtLogin.Text = Pass.Login
        Call ResizeFrame()
        fraChangePassword.BackColor = SystemColors.Control
        fraLogin.BackColor = SystemColors.Control
        fraPassword.BackColor = SystemColors.Control
        ' These are cleared on load so values from an earlier use of the object don't reach the
        ' caller unchanged.
        Pass.Password = ""
        Pass.canceled = False
        Pass.Changed = False
    End Sub
	
    Private Sub LoadMessage()
        Me.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ETitle)
        lblPassword.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblPassword)
        cmdOK.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EcmdOk)
        cmdCancel.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EcmdCancel)
        cmdChange.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.EcmdChange)
        lblNew1.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblNew1)
        lblNew2.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblNew2)
        lblLogin.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDPassword, ELabel.ElblLogin)
    End Sub

    Private Sub ResizeFrame()
        picPassword.Visible = ShowLogin
        fraLogin.Visible = ShowLogin
        cmdChange.Visible = AllowChange
        If Not ShowLogin Then
            fraPassword.Top = fraLogin.Top
        End If
        ' Example: with a 20-pixel password box and the change frame hidden, the frame is 25 high,
        ' OK sits 38 below the frame's top and the form is 66 taller than OK's top.
        fraPassword.Height = CInt(IIf(fraChangePassword.Visible, 86, mskPassword.Height + 5))
        cmdOK.Top = fraPassword.Top + fraPassword.Height + 13
        cmdCancel.Top = cmdOK.Top
        Me.Height = cmdOK.Top + 13 + 53
    End Sub
End Class
