' Places forms on screen and builds their title bar text. The shared routines centre any form on
' the primary screen or over a parent, while the instance routines act on Frm, which must be set
' first. Title assembles application, cash desk, season, company, model and user parts into one
' caption.
Option Strict On
Option Explicit On

Public Class GForm

    Public Frm As System.Windows.Forms.Form


    Public Sub CenterScreen()
        CenterScreen(Frm)
    End Sub

    Public Shared Sub CenterScreen(ByVal frmToCenter As System.Windows.Forms.Form)
        ' For a 1920-pixel-wide screen and an 800-pixel form, Left becomes (1920 - 800) / 2 = 560.
        ' CInt rounds half to even, and a form wider than the screen gets a negative position.
        frmToCenter.Left = CInt((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width - frmToCenter.Width) / 2)
        frmToCenter.Top = CInt((System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height - frmToCenter.Height) / 2)
    End Sub

    Public Shared Sub CenterParent(ByVal frmToCenter As System.Windows.Forms.Form, ByVal frmParent As System.Windows.Forms.Form)
        frmToCenter.Left = CInt(frmParent.Left + ((frmParent.Width - frmToCenter.Width) / 2))
        frmToCenter.Top = CInt(frmParent.Top + ((frmParent.Height - frmToCenter.Height) / 2))
    End Sub

    Public Sub Size()

        Frm.Width = 800
        Frm.Height = 600
        Me.CenterScreen()

    End Sub

    Public Sub Title(ByVal application As GPLApplication.ApplicationEnum, ByVal companyLabel As String, ByVal cashDeskModelLabel As String, ByVal userName As String)
        Me.Title(application, companyLabel, cashDeskModelLabel, userName, String.Empty)
    End Sub

    Public Sub Title(ByVal application As GPLApplication.ApplicationEnum, ByVal companyLabel As String, ByVal cashDeskModelLabel As String, ByVal userName As String, ByVal cashDeskLabel As String)

        Dim Titre As String
        Dim SeasonLabel As String

        Titre = GPLApplication.GetApplicationTitle(application)

        If Not String.IsNullOrEmpty(cashDeskLabel) Then
            Titre &= " " & cashDeskLabel
        End If

        ' The season label wins when set, otherwise the season code is shown.
        If GB.ActiveSeasonLabel = "" Then
            SeasonLabel = GB.ActiveSeasonCode
        Else
            SeasonLabel = GB.ActiveSeasonLabel
        End If

        If Not String.IsNullOrEmpty(SeasonLabel) Then
            Titre &= " : " & SeasonLabel
        End If

        ' The bracket is added only when at least one of company, model or user is present.
        If Not (String.IsNullOrEmpty(companyLabel) AndAlso String.IsNullOrEmpty(cashDeskModelLabel) AndAlso String.IsNullOrEmpty(userName)) Then

            Titre &= " ["

            If Not String.IsNullOrEmpty(companyLabel) Then
                Titre &= companyLabel
            End If

            If Not String.IsNullOrEmpty(cashDeskModelLabel) Then

                ' The separator is only needed when something already follows " [": with company
                ' "Co" and user "bob" but no model, the title ends " [Co : bob]", and with only a
                ' model it ends " [Model]".
                If Not Titre.EndsWith(" [") Then
                    Titre &= " : "
                End If

                Titre &= cashDeskModelLabel

            End If

            If Not String.IsNullOrEmpty(userName) Then

                If Not Titre.EndsWith(" [") Then
                    Titre &= " : "
                End If

                Titre &= userName

            End If

            Titre &= "]"

        End If

        Frm.Text = Titre

    End Sub

End Class
