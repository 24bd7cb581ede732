Imports GUI

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary> Test helpers: the initialised library, and a driver for modal dialogs. </summary>
Friend Module UI
    Private _G As GUIGlobal

    ''' <summary> GGUI after GUIGlobal and Init, as a calling program gets it. </summary>
    Public Function GU() As GGUI
        If _G Is Nothing Then
            _G = New GUIGlobal
            Assert.True(_G.GU.Init())
        End If
        Return _G.GU
    End Function

    ''' <summary>
    ''' Runs act on the first visible open form whose name, type name or caption is formName (or any, for
    ''' ""), from a timer of this thread, so that a modal dialog opened next can be driven.
    ''' </summary>
    Public Sub OnShown(ByVal formName As String, ByVal act As Action(Of Form))
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If f.Visible AndAlso (formName = "" OrElse f.Name = formName OrElse f.GetType().Name = formName OrElse f.Text = formName) Then
                                         tmr.Stop()
                                         tmr.Dispose()
                                         Try
                                             act(f)
                                         Catch ex As Exception
                                             ' The dialog is closed so that the test goes on and fails.
                                             Console.WriteLine(ex)
                                             f.Close()
                                         End Try
                                         Exit Sub
                                     End If
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary> Where the PDF printer writes its jobs. </summary>
    Public ReadOnly PdfDir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ''' <summary> The text of a PDF the printer wrote, as pdftotext reads it. </summary>
    Public Function PdfText(ByVal pdf As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    ''' <summary> The files of the messages the local SMTP server has received. </summary>
    Public Function Mails() As String()
        Dim box As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SMTP_MAILDIR"), "new")
        If Not IO.Directory.Exists(box) Then Return New String() {}
        Return IO.Directory.GetFiles(box)
    End Function

    ''' <summary> Runs the message loop until cond holds or 30 s pass. </summary>
    Public Function WaitFor(ByVal cond As Func(Of Boolean)) As Boolean
        Dim limit As Date = Now.AddSeconds(30)
        While Not cond()
            If Now > limit Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(100)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Mono's file dialogs make picture thumbnails on a thread that waits on this one, and a click before
    ''' they are made deadlocks: they are let finish first.
    ''' </summary>
    Public Sub LetThumbnailsFinish()
        Dim made As Date = Now.AddSeconds(1)
        WaitFor(Function() Now > made)
    End Sub

    Public Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary> The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text). </summary>
    Public Function MsgText(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
    End Function

    Public Sub Click(ByVal f As Form, ByVal name As String)
        DirectCast(Ctl(f, name), Button).PerformClick()
    End Sub
End Module
