' Wraps a Crystal Reports ReportDocument and sends it to a modal viewer window, a printer, an
' e-mail attachment or a PDF file. Callers construct it from a ReportDocument or a GReportDoc, set
' the public fields and then call Print, which reads those fields only at that moment. The
' printer, mail and file paths push Parameters into the document by index before output, while the
' window path hands them to frmReportViewer. GetReportIcon converts an icon or bitmap into a 48×48
' PNG byte array.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices

Public Class GReportViewer

    ''' <summary>
    ''' Print reads keys 0, 1, … Count-1 and sets report parameter i from key i. The keys must be
    ''' exactly that contiguous range, or the dictionary lookup throws KeyNotFoundException.
    ''' </summary>
    Public Parameters As Dictionary(Of Short, String)
    Public Size As New System.Drawing.Size(761, 495)
    Public WindowState As FormWindowState = FormWindowState.Normal
    Public CopiesToPrinter As Integer = 1
    Public WindowTitle As String = String.Empty
    Friend Mail_Parameter As MSMailParam
    Public FileName As String
    Private _icon As System.Drawing.Icon = Nothing
    ''' <summary>
    ''' Set only by the Icon setter, so the viewer keeps its own icon unless Icon was assigned, even
    ''' when it was assigned Nothing.
    ''' </summary>
    Private _iconSpecified As Boolean = False
    Private _greportDoc As GReportDoc
    Private _reportDocument As CrystalDecisions.CrystalReports.Engine.ReportDocument

    Public Property Icon() As System.Drawing.Icon
        Get
            Return _icon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            _icon = value
            _iconSpecified = True
        End Set
    End Property

    Public Sub New(ByVal report As CrystalDecisions.CrystalReports.Engine.ReportDocument)
        _reportDocument = report
    End Sub
    ''' <summary>
    ''' Keeps the GReportDoc for the viewer window and renders its doc for every destination.
    ''' </summary>
    Public Sub New(ByVal report As GReportDoc)
        _greportDoc = report
        _reportDocument = report.doc
    End Sub

    Public Enum DestinationEnum As Integer
        ToWindow
        ToPrinter
        ToMail
        ToFile
    End Enum

    Public Sub Print(ByVal destination As DestinationEnum, Optional ByVal printerName As String = Nothing)
        Select Case destination
            Case DestinationEnum.ToPrinter
                If Not (Parameters Is Nothing) Then
                    Dim i As Short
                    For i = 0 To Parameters.Count - 1
                        _reportDocument.SetParameterValue(i, Parameters.Item(i))
                    Next
                End If

                If Not String.IsNullOrEmpty(printerName) Then
                    _reportDocument.PrintOptions.PrinterName = printerName
                End If

                ' Each copy is a separate one-copy print job: 3 gives three jobs, and 0 or less
                ' prints nothing.
                For i As Integer = 1 To CopiesToPrinter
                    _reportDocument.PrintToPrinter(1, False, 0, 0)
                Next
            Case DestinationEnum.ToWindow

                Dim visu As New frmReportViewer
                If Not (Mail_Parameter Is Nothing) Then visu.MailParams = Mail_Parameter
                visu.Text = WindowTitle
                visu.reportDocument = Me._reportDocument
                visu.gReportDoc = Me._greportDoc
                visu.Size = Size
                visu.WindowState = WindowState
                visu.parameters = Parameters
                If _iconSpecified Then
                    visu.Icon = Icon
                End If
                ' ShowDialog blocks until the viewer closes, so the form is disposed only after
                ' the user is done with it.
                visu.ShowDialog()
                visu.Dispose()

            Case DestinationEnum.ToMail
                ' With no Mail_Parameter the mail destination does nothing, not even setting
                ' parameters.
                If Not (Mail_Parameter Is Nothing) Then
                    If Not (Parameters Is Nothing) Then
                        Dim i As Short
                        For i = 0 To Parameters.Count - 1
                            _reportDocument.SetParameterValue(i, Parameters.Item(i))
                        Next
                    End If
                    SendToEMail(Mail_Parameter)
                End If
            Case DestinationEnum.ToFile
                If Not String.IsNullOrEmpty(FileName) Then
                    If Not (Parameters Is Nothing) Then
                        Dim i As Short
                        For i = 0 To Parameters.Count - 1
                            _reportDocument.SetParameterValue(i, Parameters.Item(i))
                        Next
                    End If
                    GGUI.SaveReportToPdf(_reportDocument, FileName)
                End If
        End Select

    End Sub

    Private Sub SendToEMail(ByVal mailParam As MSMailParam)
        ' Falls back to a fixed path. This writes into the caller's MSMailParam object, so
        ' Mail_Parameter keeps that path after the call.
        If String.IsNullOrEmpty(mailParam.MSMail_AttachmentName) Then
            mailParam.MSMail_AttachmentName = "C:\file1.pdf"
        End If

        GGUI.SaveReportToPdf(_reportDocument, mailParam.MSMail_AttachmentName)

        ' The order matters: the PDF must exist before sending, and it is deleted only once
        ' SendToEMail returns.
        GGUI.SendToEMail(mailParam)
        System.IO.File.Delete(mailParam.MSMail_AttachmentName)
    End Sub

    Public Shared Function GetReportIcon(ByVal icon As System.Drawing.Icon) As Byte()
        ' Disposes the temporary bitmap from ToBitmap once the PNG bytes are built.
        Using image As Bitmap = icon.ToBitmap
            Return GetReportIcon(image)
        End Using
    End Function
    Public Shared Function GetReportIcon(ByVal image As Bitmap) As Byte()
        Dim reportIcon() As Byte = Nothing

        ' With the default SizeMode the image is drawn unscaled at the top-left over the grey
        ' background. A larger image is cropped to 48×48, and a smaller one leaves a grey margin.
        Dim pb As PictureBox = New PictureBox
        pb.BackColor = Color.FromArgb(188, 192, 195)
        pb.Size = New System.Drawing.Size(48, 48)
        pb.Image = image

        Dim myBitmap As New Bitmap(48, 48)
        ' DrawToBitmap renders the control even though it is never shown on a form.
        pb.DrawToBitmap(myBitmap, pb.ClientRectangle)
        Using stream As New System.IO.MemoryStream
            myBitmap.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
            reportIcon = stream.ToArray()
        End Using
        pb.Dispose()
        myBitmap.Dispose()
        Return reportIcon
    End Function
End Class
