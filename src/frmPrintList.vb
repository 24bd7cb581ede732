Option Strict Off
Option Explicit On

Imports GBasic

Imports GBasicCS

Partial Friend Class frmPrintList
	Inherits System.Windows.Forms.Form
	
	Private Enum EfrmPrintList
		ELTitle = 0
		ELPrint = 1
		ELShow = 2
		ELCancel = 3
	End Enum
	
	' Public members
	' ==============
	' the form constructor needs to set Title, listItems and withButtons
	' Title is the title of the form
	' listItems is a collection of strings to be displayed - e.g. the names of reports available
	' WithButtons determines whether control buttons are displayed on not
	Public Title As String
	Public withButtons As Boolean
	Public listItems As GCollectionGMessage
	
	Public item As String
	Public destination As GReportViewer.DestinationEnum

	Public Sub New()
		InitializeComponent()
	End Sub
	
	' On sort en renvoyant la valeur de la sélection

	Private Sub cmdShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdShow.Click
		' item holds the selected index as text, for example "2" for the third entry, not the
		' entry's label.
		item = CStr(lstChoices.SelectedIndex)
		destination = GReportViewer.DestinationEnum.ToWindow
		Me.Close()
	End Sub

	Private Sub cmdPrint_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrint.Click
		item = CStr(lstChoices.SelectedIndex)
		destination = GReportViewer.DestinationEnum.ToPrinter
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' An empty item is how callers detect a cancel; destination keeps the ToWindow value set
		' in Load. Escape also lands here through CancelButton.
		item = ""
		Me.Close()
	End Sub

	Private Sub frmPrintList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' display items
		lstChoices.Items.AddRange(listItems.ToArray)
		
		' select the first one
		If lstChoices.Items.Count > 0 Then
			lstChoices.SetSelected(0, True)
		End If
		
		' Enable or disable cmdPrint and cmdShow
		cmdPrint.Enabled = (Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0) And (lstChoices.Items.Count > 0)
		cmdShow.Enabled = (lstChoices.Items.Count > 0)
		
		' load messages
		LoadMessage()
		
		' default destination
		destination = GReportViewer.DestinationEnum.ToWindow
		item = ""
		
		' display buttons if requested
		If Not withButtons Then
			hideButtons()
		End If
	End Sub
	
	Private Sub LoadMessage()
		If Title = "" Then
			Me.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, EfrmPrintList.ELTitle)
		Else
			Me.Text = Title
		End If
		
		Me.ToolTip1.SetToolTip(cmdShow, GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, EfrmPrintList.ELShow))
		Me.ToolTip1.SetToolTip(cmdPrint, GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, EfrmPrintList.ELPrint))
		cmdCancel.Text = GGlobal.GlobMMessage.FindMessage(EGUIDomain.EGUIDfrmPrintList, EfrmPrintList.ELCancel)
	End Sub

	''' <summary>
	''' 123 is the outer height, borders and title bar included, so the list ending at y 92 stays
	''' visible.
	''' </summary>
	Private Sub hideButtons()
		' The buttons are only hidden, not disabled, so a double-click in the list still returns a
		' choice.
		cmdPrint.Visible = False
		cmdShow.Visible = False
		' we need to modify the Height of the form as well, otherwise there is a huge free space on the bottom of the form
		Me.Height = 123
	End Sub
	
	Private Sub lstChoices_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstChoices.DoubleClick
		If cmdShow.Enabled Then cmdShow_Click(cmdShow, New System.EventArgs())
	End Sub
End Class
