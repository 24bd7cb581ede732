' Feeds a modal frmDeleteList with lines that can align a code column before their label, and
' shows it. Init hands this object to the form, so the form can read its public settings.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Public Class GDeleteList

    'Class public
    Public ObjectCode As String
    Public EnableDelete As Boolean = True
    Public Tabul As Short
    Public ShowCheckBox As Boolean = False
    Public CheckBoxlabel As String
    Public Checked As Boolean = False

    'Class private
    Private frm As frmDeleteList

    Public Sub New()
        MyBase.New()

        frm = New frmDeleteList

    End Sub

    Public Function Show() As DialogResult

        Return frm.ShowDialog()

    End Function

    Public Sub AddItem(ByRef S As String)

        Dim P As Short
        Dim key As String
        Dim Label As String

        P = InStr(S, ":")

        If P > 0 Then
            key = Left(S, P - 1)
            ' Mid from the colon's position keeps the colon: for "A12:Chair", P is 4, key is "A12"
            ' and Label is ":Chair".
            Label = Mid(S, P)
            S = Formatlst(key, Label)
        End If

        frm.lst.Items.Add(S)

    End Sub

    Public Sub Init()

        frm.DeleteList = Me
        EnableDelete = True

    End Sub

    Private Function Formatlst(ByRef Code As String, ByRef Label As String) As String

        If Tabul = 0 Then
            Tabul = 22
        End If
        ' The "!" format fills the Tabul "@" places left to right, so the code is left-aligned and
        ' space-padded, and Left cuts a longer code: with the default 22, "A12" becomes "A12" plus
        ' 19 spaces, then ":Chair".
        Formatlst = Left(VB6.Format(Code, "!" & New String("@"c, Tabul)), Tabul) & Label


    End Function


End Class
