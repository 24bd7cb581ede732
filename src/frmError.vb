' Shows a GError to the user as a dialog with the message, its class, method, error number, system
' text and extra info, plus optional details and a button that opens a log file. The caller sets
' LogPath, AllowDetails and ErrorObject before the form loads. On load, captions come from the
' message catalog, the error values are appended to them, and empty values hide their controls.
' The collapsed size is then stored as MinimumSize, and the details button grows the form from
' that size.
Option Strict Off
Option Explicit On
Imports GBasic
Friend Class frmError
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each value is a message index passed to FindMessage in the error domain, one per caption.
    ''' </summary>
    Private Enum ELabels
        ETitle = 0
        EcmdOk = 1
        EShowDetails = 2
        EHideDetails = 3
        ElblClass = 4
        ElblMethod = 5
        EfraDetail = 6
        EtxtInfo = 7
        ElblErrNumber = 8
        EcmdViewLog = 9
    End Enum

    ''' <summary>
    ''' Load reads ErrorObject directly, so it must be assigned before the form is shown.
    ''' </summary>
    Public LogPath As String
    Public AllowDetails As Boolean
    Public ErrorObject As GError

    Dim detailVisible As Boolean
    Dim showDetails As String
    Dim hideDetails As String

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' AutoSize is switched on with GrowAndShrink while the form is resized. Expanded height is the
    ''' minimum height plus the frame height plus 7; for example, 150 + 200 + 7 gives 357. After
    ''' expanding, AutoSize is turned off again.
    ''' </summary>
    Private Sub cmdDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetail.Click
        AutoSize = True
        AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
        detailVisible = Not detailVisible
        Updatecontext()
        If detailVisible Then
            Me.Height = Me.MinimumSize.Height + fraDetail.Height + 7
            Me.Width = Me.MinimumSize.Width
        Else
            Me.Size = Me.MinimumSize
        End If
        If detailVisible Then
            AutoSize = False
            AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdViewLog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdViewLog.Click
        ' Any failure to start the viewer is ignored; the path is quoted so spaces survive the
        ' command line.
        On Error Resume Next
        Call Shell("Write.exe """ & LogPath & """", AppWinStyle.NormalFocus)
        On Error GoTo 0
    End Sub

    Private Sub frmError_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        detailVisible = False
        ' Details stay disabled unless both Class and Method are non-empty.
        AllowDetails = AllowDetails And ErrorObject.Class <> "" And ErrorObject.Method <> ""
        ' The captions must be loaded first, because the values below are appended after two
        ' spaces to the caption text.
        loadMessage()
        txtMessage.Text = ErrorObject.message.Message
        lblClass.Text = lblClass.Text & "  " & ErrorObject.Class
        lblMethod.Text = lblMethod.Text & "  " & ErrorObject.Method
        lblErrNumber.Text = lblErrNumber.Text & "  " & ErrorObject.ErrNumber
        If ErrorObject.System <> "" Then txtDescription.Text = ErrorObject.System
        txtInfo.Text = txtInfo.Text & "  " & ErrorObject.Info
        cmdViewLog.Visible = LogPath <> "" And GBasicGBGlobal_definst.GB.ExistFile(LogPath, False) <> ""
        cmdDetail.Visible = AllowDetails
        picAttention.Visible = ErrorObject.Level = GBasic.GDeclaration.EErrorLevel.Warning
        picCritical.Visible = ErrorObject.Level = GBasic.GDeclaration.EErrorLevel.ErrorLevel
        txtInfo.Visible = ErrorObject.Info <> ""
        lblErrNumber.Visible = ErrorObject.ErrNumber <> 0
        txtDescription.Visible = ErrorObject.System <> ""
        ' The frame is hidden before the size is captured, so MinimumSize is the collapsed size
        ' that cmdDetail_Click falls back to.
        Updatecontext()
        Me.MinimumSize = Me.Size
    End Sub

    Private Sub loadMessage()
        Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ETitle)
        cmdOK.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EcmdOk)
        showDetails = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EShowDetails)
        hideDetails = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EHideDetails)
        lblClass.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ElblClass)
        lblMethod.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ElblMethod)
        fraDetail.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EfraDetail)
        txtInfo.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EtxtInfo)
        lblErrNumber.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.ElblErrNumber)
        cmdViewLog.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDError, ELabels.EcmdViewLog)
    End Sub

    Private Sub Updatecontext()
        fraDetail.Visible = detailVisible
        cmdDetail.Text = IIf(detailVisible, hideDetails, showDetails)
    End Sub
End Class
