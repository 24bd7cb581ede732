' Presents a GBasic.GError to the user, either through the detailed frmError dialog or through a
' message box whose title and labels come from the localized message catalogue. The message boxes
' join the error's message with its Info text, under a catalogue label, only when Info is not
' empty. DisplayAdvertWithContinu adds a continue prompt and returns the user's Yes or No, while
' DisplaySingleMessage shows plain text under the error title.
Option Strict Off
Public Class GErrorMessage

    Private Enum ELabel
        ELTitle
        ELInfo
        ELTech
        ELTitleAdvert
        ELContinu
    End Enum

    Public Shared Sub Display(ByVal Error_Renamed As GBasic.GError, Optional ByVal WithDetails As Boolean = True, Optional ByVal LogPath As String = "")

        Dim MsgInfo, MsgTitle As String
        Dim frm As frmError = New frmError

        ' With details, the form receives the error and log path and is shown modally; no
        ' catalogue text is read on this path.
        If WithDetails Then
            frm.AllowDetails = True
            frm.LogPath = LogPath
            frm.ErrorObject = Error_Renamed
            frm.ShowDialog()
        Else
            MsgInfo = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELInfo)
            MsgTitle = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELTitle)

            ' A critical level is shown with the exclamation icon, every other level with the
            ' critical icon; both are system modal.
            If Error_Renamed.Level = GBasic.GDeclaration.EErrorLevel.ELCritical Then

                If Error_Renamed.Info <> "" Then
                    MsgBox(Error_Renamed.message.Message & vbCrLf & vbCrLf & MsgInfo & " " & Error_Renamed.Info, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, MsgTitle)
                Else
                    MsgBox(Error_Renamed.message.Message, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal, MsgTitle)
                End If

            Else

                If Error_Renamed.Info <> "" Then
                    MsgBox(Error_Renamed.message.Message & vbCrLf & vbCrLf & MsgInfo & " " & Error_Renamed.Info, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, MsgTitle)
                Else
                    MsgBox(Error_Renamed.message.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal, MsgTitle)
                End If

            End If

        End If

    End Sub

    Public Shared Function DisplayAdvertWithContinu(ByVal Error_Renamed As GBasic.GError) As MsgBoxResult

        Dim MsgInfo, MsgTitle, MsgCont As String

        MsgInfo = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELInfo)
        MsgCont = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELContinu)
        MsgTitle = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELTitleAdvert)

        ' The Info line is inserted between the message and the continue prompt only when present,
        ' each part separated by a blank line.
        If Error_Renamed.Info <> "" Then
            DisplayAdvertWithContinu = MsgBox(Error_Renamed.message.Message & vbCrLf & vbCrLf & MsgInfo & " " & Error_Renamed.Info & vbCrLf & vbCrLf & MsgCont, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MsgTitle)
        Else
            DisplayAdvertWithContinu = MsgBox(Error_Renamed.message.Message & vbCrLf & vbCrLf & MsgCont, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MsgTitle)
        End If

    End Function

    Public Shared Sub DisplaySingleMessage(ByVal M As String)
        Dim Caption As String

        Caption = GlobMMessage.FindMessage(EGUIDomain.EGUIDErrorMessage, ELabel.ELTitle)

        MsgBox(M, MsgBoxStyle.Exclamation, Caption)

    End Sub

End Class
