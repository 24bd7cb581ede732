' A Windows Forms dialog for reviewing and editing an outgoing mail's sender, recipients, subject,
' body, attachment and delivery-notification flag. On load it copies values from MailParam into
' the controls, creating an empty MailParam if none was set. It then loads localized captions and
' enables Send according to mode. Callers set MailParam and mode before showing it. OK writes the
' edited fields back into that same MailParam and returns DialogResult.OK, while Cancel leaves it
' unchanged.
Imports GLOBAL_STRING

Public Class frmMailMessage

#Region "Variables"
    ''' <summary>
    ''' Members number implicitly from 0, so ElblInfo is 1 and EchkDeliveryNotif is 10. Each value
    ''' is the key passed to FindMessage, so inserting or reordering members changes which caption
    ''' each control receives.
    ''' </summary>
    Private Enum ELabel As Integer
        ETitle = 0
        ElblInfo
        ElblFrom
        ElblTo
        ElblCC
        ElblBCC
        ElblSubject
        ElblMessage
        EcmdSend
        ElblAttach
        EchkDeliveryNotif
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so a mode field never assigned stays 0 and matches neither member.
    ''' Load then neither fills recipients nor locks fields, and UpdateContext treats it like
    ''' EMultiple.
    ''' </summary>
    Public Enum EmsgMode
        ESingle = 1
        EMultiple
    End Enum

    Public MailParam As MSMailParam
    Public mode As EmsgMode
#End Region


    Private Sub frmMailMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If MailParam Is Nothing Then
            MailParam = New MSMailParam()
        End If

        With MailParam
            txtFrom.Text = .MSMail_From
            txtBody.Text = .MSMail_Message
            txtSubject.Text = .MSMail_Subject
            ' Only single mode prefills the attachment and recipient lists; in multiple mode those
            ' boxes start empty.
            If (mode = EmsgMode.ESingle) Then
                txtAttachment.Text = .MSMail_AttachmentName
                txtBCC.Text = .MSMail_bccList
                txtCC.Text = .MSMail_ccList
                txtTo.Text = .MSMail_ToList
            End If

            chkDeliveryNotification.Checked = .MSMail_DeliveryNotification
        End With

        cmbUser.Visible = False
        cmdAddBCC.Visible = False
        cmdAddCC.Visible = False
        cmdAddTo.Visible = False
        ' A sender supplied by MailParam is locked, which matches cmdOK_Click writing txtFrom back
        ' only when MSMail_From was empty.
        If (Not String.IsNullOrEmpty(txtFrom.Text)) Then
            txtFrom.Enabled = False
        End If
        ' Multiple mode locks sender, attachment and To, but CC and BCC stay editable.
        If (mode = EmsgMode.EMultiple) Then
            txtFrom.Enabled = False
            txtAttachment.Enabled = False
            txtTo.Enabled = False
        End If
        ' UpdateContext runs last so Send reflects the values just filled in.
        loadMessage()
        UpdateContext()
    End Sub

    ''' <summary>
    ''' In single mode Send needs non-empty From, To and attachment. For example, with From and To
    ''' filled but no attachment, cmdOK stays disabled. Subject, body, CC and BCC never affect it.
    ''' </summary>
    Private Sub UpdateContext()
        Dim bEnabled As Boolean
        If (mode = EmsgMode.ESingle) Then
            bEnabled = Not String.IsNullOrEmpty(txtFrom.Text)
            bEnabled = bEnabled And Not String.IsNullOrEmpty(txtTo.Text)
            bEnabled = bEnabled And Not String.IsNullOrEmpty(txtAttachment.Text)
        Else
            bEnabled = True
        End If
        cmdOK.Enabled = bEnabled
    End Sub

    Private Sub loadMessage()
        Me.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ETitle)
        lblInfo.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblInfo)
        cmdCancel.Text = GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        cmdOK.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.EcmdSend)
        lblAttach.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblAttach)
        lblBCC.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblBCC)
        lblBody.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblMessage)
        lblCC.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblCC)
        lblFrom.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblFrom)
        lblSubject.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblSubject)
        lblTo.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.ElblTo)
        chkDeliveryNotification.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmMailMessage, ELabel.EchkDeliveryNotif)
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Returning Cancel without writing anything leaves the caller's MailParam as it was.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Every field is written back, including To and attachment in multiple mode, where those
        ' boxes were never filled, so their empty text is stored.
        With MailParam
            .MSMail_AttachmentName = txtAttachment.Text
            .MSMail_bccList = txtBCC.Text
            .MSMail_ccList = txtCC.Text
            If (String.IsNullOrEmpty(.MSMail_From)) Then
                .MSMail_From = txtFrom.Text
            End If
            .MSMail_Message = txtBody.Text
            .MSMail_Subject = txtSubject.Text
            .MSMail_ToList = txtTo.Text
            .MSMail_DeliveryNotification = chkDeliveryNotification.Checked
        End With
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtFrom_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFrom.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtTo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTo.TextChanged
        UpdateContext()
    End Sub

    ''' <summary>
    ''' CC, BCC, subject, body and the checkbox are not part of the enable rule, so these handlers
    ''' only repeat the same check.
    ''' </summary>
    Private Sub txtCC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCC.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtBCC_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBCC.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtAttachment_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAttachment.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtSubject_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSubject.TextChanged
        UpdateContext()
    End Sub

    Private Sub txtBody_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBody.TextChanged
        UpdateContext()
    End Sub

    Private Sub chkDeliveryNotification_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDeliveryNotification.CheckedChanged
        UpdateContext()
    End Sub
End Class
