' Modal dialog that asks for one amount. The caller calls Init with a GBDouble, a display format,
' a title, a label and an icon, and then shows the form. OK writes the masked text into that
' GBDouble's Value and returns DialogResult.OK. Cancel returns Cancel and leaves the value
' untouched.
Option Strict Off
Option Explicit On

Friend Class frmAmount
	Inherits System.Windows.Forms.Form
    Private Enum ELabel
        EDefaultTitle = 0
        EDefaultAmountLabel = 1
    End Enum

    ''' <summary>
    ''' Set by Init and written by cmdOK_Click, so Init must run before the user can press OK.
    ''' </summary>
    Dim Amount As GBasic.GBDouble

    Public Sub Init(ByRef Amount As GBasic.GBDouble, ByVal ViewFormat As String, ByVal Title As String, ByVal AmountLabel As String, ByVal Icon As System.Drawing.Icon)
        Me.Text = Title
        Me.lblAmount.Text = AmountLabel
        Me.Icon = Icon
        Me.Amount = Amount
        Me.mskAmount.ViewFormat = ViewFormat
        Me.mskAmount.Text = "0"
        LoadMessage()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Option Strict Off lets the masked text string convert implicitly when it is assigned to
        ' Value.
        Me.Amount.Value = Me.mskAmount.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub LoadMessage()
        With GGlobal.GUII.Translator
            Me.cmdOK.Text = .GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
            Me.cmdCancel.Text = .GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
        End With
        ' Runs after Init has set the title and label, so only an empty Title or AmountLabel
        ' argument falls back to the default message.
        If Me.Text = "" Then
            Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAmount, ELabel.EDefaultTitle)
        End If
        If Me.lblAmount.Text = "" Then
            Me.lblAmount.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmAmount, ELabel.EDefaultAmountLabel)
        End If
    End Sub
End Class
