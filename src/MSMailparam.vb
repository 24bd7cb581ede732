''' <summary>
''' Carries the settings for one e-mail: server, port, credentials, SSL flag, sender, recipient
''' lists, subject, body, attachment path and whether delivery notification is requested.
''' GReportViewer exports the report to the attachment path, filling in a default if it is empty,
''' then passes the object to GGUI.SendToEMail and deletes that file. Strings default to empty, SSL
''' to False, notification to True and the port to 0. The seven-argument constructor leaves
''' recipients, subject and body empty and notification True.
''' </summary>
Public Class MSMailParam
    Public MSMail_From As String = String.Empty
    Public MSMail_AttachmentName As String = String.Empty
    Public MSMail_ToList As String = String.Empty
    Public MSMail_ccList As String = String.Empty
    Public MSMail_bccList As String = String.Empty
    Public MSMail_Subject As String = String.Empty
    Public MSMail_Message As String = String.Empty
    Public MSMail_User As String = String.Empty
    Public MSMail_Password As String = String.Empty
    Public MSMail_Server As String = String.Empty
    Public MSMail_Port As Integer
    Public MSMail_SSL As Boolean = False
    Public MSMail_DeliveryNotification As Boolean = True

    Public Sub New()

    End Sub

    Public Sub New(ByVal Server As String, ByVal Port As Integer, ByVal toList As String, ByVal subject As String, ByVal message As String, ByVal FileName As String, ByVal ccList As String, ByVal Bcclist As String, ByVal FromAddress As String, ByVal user As String, ByVal password As String, ByVal SSL As Boolean, ByVal DeliveryNotification As Boolean)
        MSMail_Server = Server
        MSMail_ToList = toList
        MSMail_bccList = Bcclist
        MSMail_ccList = ccList
        MSMail_Subject = subject
        MSMail_Message = message
        MSMail_From = FromAddress
        MSMail_User = user
        MSMail_Password = password
        MSMail_Port = Port
        MSMail_AttachmentName = FileName
        MSMail_SSL = SSL
        MSMail_DeliveryNotification = DeliveryNotification
    End Sub

    Public Sub New(ByVal Server As String, ByVal Port As Integer, ByVal FromAddress As String, ByVal FileName As String, ByVal user As String, ByVal password As String, ByVal SSL As Boolean)
        MSMail_Server = Server
        MSMail_From = FromAddress
        MSMail_User = user
        MSMail_Password = password
        MSMail_Port = Port
        MSMail_AttachmentName = FileName
        MSMail_SSL = SSL
    End Sub
End Class
