Option Strict Off
Option Explicit On

Imports GBasic

Partial Friend Class frmPeriod
	Inherits System.Windows.Forms.Form

	' Specific Enum for the form
	Private Enum EfrmPeriod
		''' <summary>
		''' Each value selects a message in group 23 of GlobMMessage.
		''' </summary>
		ETitle = 0
		ElblDate1 = 1
		ElblDate2 = 2
		EPeriodOut = 3
	End Enum
	
	' Si return cmdOK, alors d1 et d2 ont été modifiées et contiennent
	' la nouvelle saisie de période (entre mindate et maxdate)
	' canceled permet de savoir si d1 et d2 contiennent la période saisie
	Private dd1 As GBasic.GBDate
	Private dd2 As GBasic.GBDate
	' Période permise pour la saisie
	Private maxdd As GBasic.GBDate
	Private mindd As GBasic.GBDate
	Private mcanceled As GBasic.GBBoolean

	Public Sub New()
		InitializeComponent()
	End Sub
	
	' Initialisation
	Public Sub Init(ByRef d1 As GBasic.GBDate, ByRef d2 As GBasic.GBDate, ByRef minDate As GBasic.GBDate, ByRef maxDate As GBasic.GBDate, ByRef canceled As GBasic.GBBoolean, ByRef Title As String)
		' Results go back through .Value on these objects, so Init must run before OK or Cancel is
		' clicked; otherwise dd1 and mcanceled are Nothing.
		dd1 = d1
		dd2 = d2
		maxdd = maxDate
		mindd = minDate
		mcanceled = canceled
		mskDate1.Text = d1.DateFormatString()
		mskDate2.Text = d2.DateFormatString()
		lblStatus.Visible = False
		Me.Text = Title
		LoadMessage()
	End Sub
	
	Private Sub LoadMessage()
		' IIf evaluates both branches, so FindMessage runs even when a title was given; an empty
		' title falls back to message 23/ETitle.
		Me.Text = IIf(Me.Text = "", GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, EfrmPeriod.ETitle), Me.Text)
		
		Me.cmdOK.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUOK)
		Me.cmdCancel.Text = GGlobal.GUII.Translator.GetGlobalMessage(GDeclaration.EGGUIDglobalMessages.EGUCancel)
		
		lblDate1.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, EfrmPeriod.ElblDate1)
		lblDate2.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, EfrmPeriod.ElblDate2)
		
		lblStatus.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPeriod, EfrmPeriod.EPeriodOut)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' renvoyer l'info que la saisie a été abandonnée
		mcanceled.Value = True
		Me.Close()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		' renvoyer l'info que la saisie n'a pas été abandonnée
		mcanceled.Value = False
		' récupérer les dates saisies
		dd1.Value = CDate(mskDate1.Text)
		dd2.Value = CDate(mskDate2.Text)
		' fermer la boite de dialogue
		Me.Close()
	End Sub
	
	Private Sub Updatecontext()
		Dim isvalid As Boolean
		Dim d1 As New GBasic.GBDate
		Dim d2 As New GBasic.GBDate
		
		isvalid = GGlobal.GUII.IsPeriodFieldValid(mskDate1.Text, mskDate2.Text, lblDate1, lblDate2)
		
		' Checks run in sequence: the max check on d2 only runs once the period is valid and d1 is
		' not before mindd.
		If isvalid Then
			d1.Value = CDate(mskDate1.Text)
			' Verif 1 : d1 au moins égale à mindd
			isvalid = isvalid And GGlobal.GUII.IsFieldValid(d1.IsSupOrEgalTo(mindd), lblDate1)
			lblStatus.Visible = Not isvalid
		End If
		
		If isvalid Then
			d2.Value = CDate(mskDate2.Text)
			' Verif 2 : d2 au plus égale à maxdd
			isvalid = isvalid And GGlobal.GUII.IsFieldValid(d2.IsInfOrEgalTo(maxdd), lblDate2)
			lblStatus.Visible = Not isvalid
		End If
		
		' OK stays disabled until every check passes, so out-of-range dates cannot be written
		' back.
		cmdOK.Enabled = isvalid
	End Sub
	
	Private Sub mskDate1_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate1.Change
		Updatecontext()
	End Sub
	
	Private Sub mskDate2_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mskDate2.Change
		Updatecontext()
	End Sub
End Class
