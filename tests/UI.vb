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
    ''' Runs act on the first visible open form whose name or type name is formName (or any, for
    ''' ""), from a timer of this thread, so that a modal dialog opened next can be driven.
    ''' </summary>
    Public Sub OnShown(ByVal formName As String, ByVal act As Action(Of Form))
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If f.Visible AndAlso (formName = "" OrElse f.Name = formName OrElse f.GetType().Name = formName) Then
                                         tmr.Stop()
                                         tmr.Dispose()
                                         act(f)
                                         Exit Sub
                                     End If
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    Public Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    Public Sub Click(ByVal f As Form, ByVal name As String)
        DirectCast(Ctl(f, name), Button).PerformClick()
    End Sub
End Module
