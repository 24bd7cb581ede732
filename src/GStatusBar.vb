''' <summary>
''' Drives a WinForms StatusBar with three panels: free text on the left, the date in the middle and
''' the time on the right. A System.Timers.Timer fires every two seconds on a pool thread. It
''' redraws the date and time only when the minute, hour or day differs from the last shown value.
''' All panel writes go through SetPanelText, which hands calls from other threads to the UI thread
''' through the bar's parent. The timer is disposed together with the bar.
''' </summary>
Public Class GStatusBar
    Private StatBar As StatusBar
    Private WithEvents tmrDisplay As New System.Timers.Timer
    Private LastDate As Date
    Public Sub New(ByVal StatusBar As StatusBar)
        StatBar = StatusBar
        Init()
    End Sub
    Private Sub Init()
        StatBar.Font = New Font("Courier New", 10)
        StatBar.ShowPanels = True

        For i = 1 To 3
            StatBar.Panels.Add("")
        Next
        With StatBar.Panels(0)
            .Alignment = HorizontalAlignment.Left
            .AutoSize = StatusBarPanelAutoSize.Spring
        End With
        With StatBar.Panels(1)
            .Alignment = HorizontalAlignment.Center
            .Style = StatusBarPanelStyle.Text
            .Width = 100
        End With
        With StatBar.Panels(2)
            .Alignment = HorizontalAlignment.Center
            .Style = StatusBarPanelStyle.Text
            .Width = 60
        End With

        With tmrDisplay
            .Interval = 2000
            .Start()
        End With
        ' The timer goes with the status bar.
        AddHandler StatBar.Disposed, Sub() tmrDisplay.Dispose()
        DisplayDateTime()

    End Sub

    ''' <summary>
    ''' NumPanel is ignored; the text always goes to panel 0, just as SetText does.
    ''' </summary>
    Public Sub [State](ByVal NumPanel As Short, ByVal Text As String)
        SetPanelText(0, Text)
    End Sub
    Public Sub [SetText](ByVal Text As String)
        SetPanelText(0, Text)
    End Sub

    Public Delegate Sub SetPanelTextCallback(ByVal NumPanel As Short, ByVal Text As String)
    Private Sub tmrDisplay_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrDisplay.Elapsed
        If LastDate.Minute <> Now.Minute Or LastDate.Hour <> Now.Hour Or LastDate.Day <> Now.Day Then
            DisplayDateTime()
        End If
    End Sub
    Private Sub SetPanelText(ByVal NumPanel As Short, ByVal Text As String)
        ' The timer can fire after the form closes, so writes to a disposed bar are dropped.
        If StatBar.IsDisposed Then
            Exit Sub
        End If
        If StatBar.InvokeRequired Then
            Dim d As New SetPanelTextCallback(AddressOf SetPanelText)
            ' Re-enters this method on the UI thread with the same arguments.
            StatBar.Parent.Invoke(d, New Object() {NumPanel, Text})
        Else
            With StatBar.Panels(NumPanel)
                ' Assigning only on change avoids redrawing the panel when the text is unchanged.
                If .Text <> Text Then
                    .Text = Text
                End If
            End With
        End If
    End Sub

    Private Sub DisplayDateTime()
        LastDate = Now()
        SetPanelText(1, LastDate.ToShortDateString)
        SetPanelText(2, LastDate.ToShortTimeString)

    End Sub
End Class
