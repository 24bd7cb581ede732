' Confirmation dialog with OK, All OK and Cancel buttons. The caller sets Question, shows the
' form, and reads Answer after it closes. On Load, the title, question text and button captions
' are filled from the EGUIDfrmConfirm message domain. Each button stores its matching
' EButtonOutput in Answer and closes the form.
Option Strict On
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class frmConfirm
    Inherits System.Windows.Forms.Form

    Private Enum ELabel
        ETitle = 0
        EcmdOk = 1
        EcmdAllOk = 2
        EcmdCancel = 3
    End Enum

    Private bUnloadedByCode As Boolean
    ''' <summary>
    ''' Copied into the label only during Load, so it must be assigned before the form is shown;
    ''' later changes do not update the text.
    ''' </summary>
    Public Question As String
    ''' <summary>
    ''' Only the three button handlers set this, so closing the form another way leaves whatever
    ''' value it already held.
    ''' </summary>
    Public Answer As GDeclaration.EButtonOutput

    Private Sub cmdAllOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAllOK.Click
        Answer = GDeclaration.EButtonOutput.EBOAllOk
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Cancel reports EBONone rather than a separate cancel value.
        Answer = GDeclaration.EButtonOutput.EBONone
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Answer = GDeclaration.EButtonOutput.EBOOk
        Me.Close()
    End Sub
    Private Sub loadMessage()
        With Me
            .Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, ELabel.ETitle)
            .Label.Text = Question
            .cmdOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, ELabel.EcmdOk)
            .cmdAllOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, ELabel.EcmdAllOk)
            .cmdCancel.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmConfirm, ELabel.EcmdCancel)
        End With
    End Sub
    Private Sub frmConfirm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call loadMessage()
    End Sub
End Class
