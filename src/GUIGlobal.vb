' Gives access to one shared GGUI held in GGlobal.GUII, creating it on first construction and then
' clearing InitOK.
Option Strict Off
Option Explicit On
Public Class GUIGlobal
    Public ReadOnly Property GU() As GGUI
        Get
            Return GGlobal.GUII
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        If GGlobal.GUII Is Nothing Then
            GGlobal.GUII = New GGUI
            InitOK = False
        End If
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
