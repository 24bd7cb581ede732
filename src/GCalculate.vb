' Brings up the system calculator, or closes it, by looking for a window whose caption equals the
' localized calculator title. The title falls back to "Calculatrice" when the catalogue has no
' text, so both routines must resolve the caption the same way to find the same window.
Option Strict Off
Option Explicit On


Public Class GCalculate

    'Class private
    Private Enum Elabel
        ECalculate
    End Enum

    Public Shared Sub Show()

        ' Any error in the lookup, focus or launch is ignored, so a failure leaves the calculator
        ' simply not shown.
        On Error Resume Next

        Dim H As Integer
        Dim Caption As String

        Caption = GlobMMessage.FindMessage(EGUIDomain.EGUIDCalculate, Elabel.ECalculate)

        'par défaut
        If Caption = "" Then
            Caption = "Calculatrice"
        End If

        'Lance l'exe
        H = GB.FSystem.FindWindowByName(vbNullString, Caption)

        ' A zero handle means no window matched, so a new CALC.EXE is started rather than focusing
        ' one.
        If H <> 0 Then
            Call GB.FSystem.SetFocusWindow(H)
        Else
            Shell("CALC.EXE", AppWinStyle.NormalFocus)
        End If

    End Sub

    Public Shared Sub Hide()

        Dim H As Integer
        Dim Caption As String

        On Error Resume Next

        Caption = GlobMMessage.FindMessage(EGUIDomain.EGUIDCalculate, Elabel.ECalculate)

        'par défaut
        If Caption = "" Then
            Caption = "Calculatrice"
        End If

        H = GB.FSystem.FindWindowByName(vbNullString, Caption)

        If H <> 0 Then
            Call GB.FSystem.CloseWindow(H)
        End If

    End Sub

End Class
