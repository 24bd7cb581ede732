Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Partial Friend Class frmSplash
    Inherits Form

    Private Shared m_vb6FormDefInstance As frmSplash
    Private Shared m_InitializingDefInstance As Boolean

    Public Application As GPLApplication.ApplicationEnum

    Public Sub New()
        MyBase.New()
        ' Only the first instance is registered: one built by DefInstance, or one whose type is
        ' the entry point's declaring type.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'La première instance de la forme de démarrage est l'instance par défaut
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'Requis par le Concepteur Windows Form
        InitializeComponent()
    End Sub

    Public Shared Property DefInstance() As frmSplash
        Get
            ' The flag makes the constructor register the new form itself before the assignment
            ' below runs.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmSplash()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmSplash)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    Private Enum EfrmSplash
        ElblVersion
    End Enum

    Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'Logo de la société
        On Error Resume Next
        ' A missing or unreadable logo is ignored and the picture stays empty.
        Me.picCompany.Image = System.Drawing.Image.FromFile(GB.G7Path & "\Picture\TorvozoLogo.gif")
        On Error GoTo 0

        Me.lblCopyright.Text = GPLApplication.GetProtectionLaw()
        Me.lblVersion.Text = GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmSplash, EfrmSplash.ElblVersion) & " " & GBasicCS.GG7.GetAppInstallVersion()

        'Petit image de l'application
        Me.picExe.Image = GPLApplication.GetApplicationImage(Application)

        ' The design size is kept, the label is autosized to read its natural size, then it is
        ' fixed back to the design size. A 200x20 label that needs 260x40 grows the form by 60
        ' wide and 20 high.
        Dim Size As Size = Me.lblProductName.Size
        Me.lblProductName.AutoSize = True

        Dim ProductName As String = GPLApplication.GetApplicationName(Application)
        ' A name with " '" past its first character is split so the quoted part starts on a new
        ' line.
        If ProductName.IndexOf(" '") > 0 Then
            ProductName = ProductName.Replace(" '", vbCrLf & "'")
        End If
        Me.lblProductName.Text = ProductName
        Dim AutoSize As Size = Me.lblProductName.Size

        Me.lblProductName.AutoSize = False
        Me.lblProductName.Size = Size

        Me.Height += AutoSize.Height - Size.Height
        Me.Width += AutoSize.Width - Size.Width

        Me.CenterToScreen()

    End Sub
End Class
