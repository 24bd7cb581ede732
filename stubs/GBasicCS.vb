' Stand-in for the maker's GBasicCS library (installed version and tracing), written from what GUI
' calls. Only the members GUI uses are here.
Namespace GBasicCS

    Public Enum TraceSourceEnum
        EGPL
    End Enum

    Public Enum TraceLevel
        ETraceError
    End Enum

    Public Class GG7
        ''' <summary> The version of the running program. </summary>
        Public Shared Function GetAppInstallVersion() As String
            Dim a As Reflection.Assembly = If(Reflection.Assembly.GetEntryAssembly(), Reflection.Assembly.GetCallingAssembly())
            Return a.GetName().Version.ToString()
        End Function
    End Class

    ''' <summary> Writes to System.Diagnostics.Trace under the name of its source. </summary>
    Public Class GTrace
        Private Source As TraceSourceEnum

        Public Sub New(ByVal src As TraceSourceEnum)
            Source = src
        End Sub

        Public Sub Print(ByVal level As TraceLevel, ByVal msg As String)
            Diagnostics.Trace.WriteLine(msg, Source.ToString() & " " & level.ToString())
        End Sub
    End Class

End Namespace
