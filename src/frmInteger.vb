Option Strict Off
Option Explicit On

Friend Class frmInteger
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into message group 24.
    ''' </summary>
    Private Enum ELabel
        ETitle = 0
        ElblValue = 1
        EValueOut = 2
    End Enum

    ''' <summary>
    ''' Starts as the given value. Only OK replaces it with the typed number, so callers should read
    ''' it only after DialogResult OK.
    ''' </summary>
    Public value As Integer
    Private minValue As Integer
    Private maxValue As Integer

    ''' <summary>
    ''' OK stays disabled while the text is no integer between minValue and maxValue.
    ''' </summary>
    Public Sub New(ByVal minValue As Integer, ByVal maxValue As Integer, ByVal Label As String, ByVal Title As String, ByVal Icon As System.Drawing.Icon, ByVal value As Integer)
        InitializeComponent()
        ' The bounds must be stored before LoadMessage, which writes them into lblStatus. For
        ' example, bounds 1 and 10 give the message followed by " 1 - 10".
        Me.minValue = minValue
        Me.maxValue = maxValue
        Me.value = value
        Me.Text = Title
        lblValue.Text = Label
        If Icon Is Nothing Then
            Me.ShowIcon = False
        Else
            Me.Icon = Icon
        End If
        ' This must follow the Title and Label assignments, because it fills only empty ones with
        ' the default texts.
        LoadMessage()
        ' When this changes the text, TextChanged runs Updatecontext, so OK and lblStatus start
        ' out matching the initial value.
        txtValue.Text = CStr(value)
    End Sub

    Private Sub LoadMessage()
        If Me.Text = "" Then Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmInteger, ELabel.ETitle)
        If lblValue.Text = "" Then lblValue.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmInteger, ELabel.ElblValue)
        lblStatus.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmInteger, ELabel.EValueOut) & " " & minValue & " - " & maxValue
        cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
        cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
    End Sub

    Private Sub Updatecontext()
        Dim isvalid As Boolean
        isvalid = GGlobal.GUII.IsLongFieldValid(txtValue.Text)
        ' The range test runs only when IsLongFieldValid accepts the text, so CInt sees only text
        ' that passed that check. Both bounds are inclusive: with 1 and 10, "10" passes and "11"
        ' fails, showing lblStatus and disabling OK.
        If isvalid Then isvalid = CInt(txtValue.Text) >= minValue And CInt(txtValue.Text) <= maxValue
        ' The returned value is ignored here. The call is made only for what it does with
        ' lblValue.
        GGlobal.GUII.IsFieldValid(isvalid, lblValue)
        lblStatus.Visible = Not isvalid
        cmdOK.Enabled = isvalid
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        Updatecontext()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' OK is enabled only when Updatecontext accepted the text, so CInt receives an in-range
        ' number.
        value = CInt(txtValue.Text)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
