''' <summary>
''' Runs the given handler once, after construction returns: the timer's first Tick disables and
''' disposes the timer, then invokes the delegate from the message loop.
''' </summary>
Public Class GLaunch
    Public Delegate Sub LaunchEventHandler()
    Private WithEvents tmr As Timer
    Private Launch As LaunchEventHandler
    Public Sub New(ByVal EventHandler As LaunchEventHandler)
        Launch = EventHandler
        tmr = New Timer
        tmr.Interval = 1
        tmr.Enabled = True
    End Sub

    Private Sub tmr_tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmr.Tick
        tmr.Enabled = False
        tmr.Dispose()
        Launch.Invoke()
    End Sub
End Class
