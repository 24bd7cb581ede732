Option Strict Off
Option Explicit On

Friend Class frmAbout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into message group 8.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ElblVersion = 1
    End Enum

    ''' <summary>
    ''' Selects the product whose name and image the form shows. Set it before the form loads.
    ''' </summary>
    Public Application As GPLApplication.ApplicationEnum

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The title and the version label come from the frmAbout message group, indexed by ELabel.
        Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAbout, ELabel.ETitle)
        cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        lblProductName.Text = GPLApplication.GetApplicationName(Application)
        ' The installed version is appended to the translated label after a space.
        lblVersion.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAbout, ELabel.ElblVersion) & " " & GBasicCS.GG7.GetAppInstallVersion()
        lblCopyright.Text = GPLApplication.GetProtectionLaw()
        picExe.Image = GPLApplication.GetApplicationImage(Application)
    End Sub

    ''' <summary>
    ''' Closing is the form's only action, and no DialogResult is set.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
