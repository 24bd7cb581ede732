' Stand-in for the maker's GBasic library (settings, messages, paths, typed values, errors and
' file helpers), written from what GUI calls. Only the members GUI uses are here.
Imports System.IO

Namespace GBasic

    Public Module GDeclaration
        Public Enum EErrorLevel As Integer
            Warning = 1
            _Warning = Warning
            ErrorLevel = 2
            ELCritical = 3
        End Enum

        Public Enum EDBDriverType As Integer
            dbSQLServer = 1
            dbAccess = 2
        End Enum
    End Module

    ''' <summary> Paths and session values of the running program, reached as GB. </summary>
    Public Class GGBasic
        Private Shared _GB As New GGBasic

        Public Shared ReadOnly Property GB() As GGBasic
            Get
                Return _GB
            End Get
        End Property

        Public Enum EInitMessages
            InitMessageNoAccess
        End Enum

        Public GPath As String
        Public G7Path As String
        Public GLocalPath As String
        Public UserName As String = Environment.UserName
        Public Password As String = ""
        Public ActiveSeasonLabel As String = ""
        Public ActiveSeasonCode As String = ""
        Public ReadOnly FSystem As New GFSystem
        Public ReadOnly [Error] As New GError

        Public Sub New()
            Init(True)
        End Sub

        ''' <summary> Paths come from GPATH, G7PATH and GLOCALPATH, else the program's folder. </summary>
        Public Function Init(ByVal b As Boolean) As Boolean
            GPath = PathFrom("GPATH")
            G7Path = PathFrom("G7PATH")
            GLocalPath = PathFrom("GLOCALPATH")
            Return Directory.Exists(GPath) AndAlso Directory.Exists(G7Path)
        End Function

        Private Shared Function PathFrom(ByVal name As String) As String
            Dim p As String = Environment.GetEnvironmentVariable(name)
            If String.IsNullOrEmpty(p) Then p = GetExePath()
            Return p.TrimEnd("\"c, "/"c)
        End Function

        Public Shared Function GetExePath() As String
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("\"c, "/"c)
        End Function

        ''' <summary> True when the cash desk runs the new setup (environment NEWCASHDESK=1). </summary>
        Public Shared ReadOnly Property IsNewCashDesk() As Boolean
            Get
                Return Environment.GetEnvironmentVariable("NEWCASHDESK") = "1"
            End Get
        End Property

        Public Shared Function MessageForInit(ByVal m As EInitMessages) As String
            Select Case m
                Case EInitMessages.InitMessageNoAccess
                    Return "No access to the message file of"
            End Select
            Return ""
        End Function

        Public Sub ErrorInitMessage(ByVal msg As String, ByVal className As String, ByVal methodName As String, ByVal file As String)
            MsgBox(msg & vbCrLf & file & vbCrLf & className & "." & methodName, MsgBoxStyle.Critical)
        End Sub

        ''' <summary> Returns the path when the file exists, else "". </summary>
        Public Function ExistFile(ByVal path As String, ByVal showError As Boolean) As String
            If File.Exists(path) Then Return path
            If showError Then MsgBox(path, MsgBoxStyle.Exclamation)
            Return ""
        End Function
    End Class

    Public Class GBGlobal
        Public ReadOnly Property GB() As GGBasic
            Get
                Return GGBasic.GB
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Windows of this X display, through Debian's xdotool. A window handle is the X window id.
    ''' </summary>
    Public Class GFSystem
        Public ReadOnly SysSpecialFolder As New GSysSpecialFolder

        ''' <summary> The first window whose caption (and class, when given) is the whole text, else 0. </summary>
        Public Function FindWindowByName(ByVal className As String, ByVal caption As String) As Integer
            Dim args As String = "search --all --name " & Whole(caption)
            If Not String.IsNullOrEmpty(className) Then args &= " --class " & Whole(className)
            Dim ids() As String = Xdotool(args).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            If ids.Length = 0 Then Return 0
            Return CInt(ids(0))
        End Function

        Public Sub SetFocusWindow(ByVal h As Integer)
            Xdotool("windowraise " & h & " windowfocus " & h)
        End Sub

        ''' <summary> Closes the window's program (its X client). </summary>
        Public Sub CloseWindow(ByVal h As Integer)
            Xdotool("windowkill " & h)
        End Sub

        ' A quoted regular expression that matches the whole text only.
        Private Shared Function Whole(ByVal text As String) As String
            Return """^" & System.Text.RegularExpressions.Regex.Replace(text, "[\\.\[\](){}*+?|^$]", "\$0") & "$"""
        End Function

        Private Shared Function Xdotool(ByVal args As String) As String
            Dim psi As New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Using p As Process = Process.Start(psi)
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Return output
            End Using
        End Function
    End Class

    ''' <summary>
    ''' This user's folders: the desktop, and the programs menu folder of the freedesktop menus
    ''' (~/.local/share/applications).
    ''' </summary>
    Public Class GSysSpecialFolder
        Public Function GetDesktopDirectoryCommon(ByVal create As Boolean) As String
            Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        End Function

        Public Function GetProgramsCommon(ByVal create As Boolean) As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "applications")
        End Function
    End Class

    ''' <summary> Reads a catalogue file of lines "domain TAB code TAB text". </summary>
    Public Class GMMessage
        Private Messages As New Dictionary(Of String, String)

        Public Function Init(ByVal path As String) As Boolean
            Messages.Clear()
            If Not File.Exists(path) Then Return False
            For Each line As String In File.ReadAllLines(path)
                Dim parts() As String = line.Split(New Char() {ControlChars.Tab}, 3)
                If parts.Length = 3 AndAlso IsNumeric(parts(0)) AndAlso IsNumeric(parts(1)) Then
                    Messages(CInt(parts(0)) & "." & CInt(parts(1))) = parts(2)
                End If
            Next
            Return True
        End Function

        ''' <summary> Returns "" when the domain and code are not in the catalogue. </summary>
        Public Function FindMessage(ByVal domain As Integer, ByVal code As Integer) As String
            Dim text As String = Nothing
            If Messages.TryGetValue(domain & "." & code, text) Then Return text
            Return ""
        End Function
    End Class

    ''' <summary> Reads an INI file of [sections] and key=value lines. </summary>
    Public Class GConfig
        Private Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Function Init(ByVal iniPath As String) As Boolean
            Values.Clear()
            If Not File.Exists(iniPath) Then Return False
            Dim section As String = ""
            For Each line As String In File.ReadAllLines(iniPath)
                line = line.Trim()
                If line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    section = line.Substring(1, line.Length - 2).Trim()
                ElseIf line.Contains("=") AndAlso Not line.StartsWith(";") Then
                    Dim p As Integer = line.IndexOf("="c)
                    Values(section & "|" & line.Substring(0, p).Trim()) = line.Substring(p + 1).Trim()
                End If
            Next
            Return True
        End Function

        ''' <summary> Sets value to the key's text, or to defaultValue when the key is missing. </summary>
        Public Function ReadString(ByVal section As String, ByVal key As String, ByVal defaultValue As String, ByRef value As String, ByVal showError As Boolean) As Boolean
            If Values.TryGetValue(section & "|" & key, value) Then Return True
            value = defaultValue
            Return False
        End Function
    End Class

    Public Class GMessage
        Public Domain As Integer
        Public Code As Integer
        Public Message As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal domain As Integer, ByVal code As Integer, ByVal text As String)
            Me.Domain = domain
            Me.Code = code
            Me.Message = text
        End Sub

        Public Overrides Function ToString() As String
            Return Message
        End Function
    End Class

    Public Class GCollectionGMessage
        Inherits List(Of GMessage)
    End Class

    Public Class GError
        Public Level As EErrorLevel
        Public Info As String = ""
        Public message As New GMessage
        Public [Class] As String = ""
        Public Method As String = ""
        Public ErrNumber As Integer
        Public System As String = ""
        Public Source As String = ""

        Public Sub InitWithString(ByVal text As String, ByVal level As EErrorLevel, ByVal className As String, ByVal method As String, ByVal info As String, ByVal system As String, ByVal errNumber As Integer, ByVal source As String)
            Me.message = New GMessage(0, errNumber, text)
            Me.Level = level
            Me.Class = className
            Me.Method = method
            Me.Info = info
            Me.System = system
            Me.ErrNumber = errNumber
            Me.Source = source
        End Sub
    End Class

    Public Class GBDate
        Public Value As Date

        Public Sub New()
        End Sub

        Public Sub New(ByVal d As Date)
            Value = d
        End Sub

        Public Function IsInfOrEgalTo(ByVal other As GBDate) As Boolean
            Return Value <= other.Value
        End Function

        Public Function IsSupOrEgalTo(ByVal other As GBDate) As Boolean
            Return Value >= other.Value
        End Function

        ''' <summary> The date in the short date pattern, day and month on two digits. </summary>
        Public Function DateFormatString() As String
            Dim f As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
            Dim parts() As String = f.ShortDatePattern.Split(New String() {f.DateSeparator}, StringSplitOptions.None)
            For i As Integer = 0 To parts.Length - 1
                If parts(i).Length = 1 Then parts(i) &= parts(i)
            Next
            Return Value.ToString(String.Join("'" & f.DateSeparator & "'", parts))
        End Function

        Public Function DateVBtoSQL(ByVal drv As EDBDriverType) As String
            If drv = EDBDriverType.dbAccess Then Return Value.ToString("\#MM\/dd\/yyyy\#")
            Return Value.ToString("\'yyyy-MM-dd\'")
        End Function

        Public Function DateTimeVBtoSQL(ByVal drv As EDBDriverType) As String
            If drv = EDBDriverType.dbAccess Then Return Value.ToString("\#MM\/dd\/yyyy HH\:mm\:ss\#")
            Return Value.ToString("\'yyyy-MM-dd HH\:mm\:ss\'")
        End Function
    End Class

    Public Class GBBoolean
        Public Value As Boolean
    End Class

    Public Class GBDouble
        Public Value As Double
    End Class

    ''' <summary> A data source name of the ODBC settings. </summary>
    Public Class GDsn
        Public [Type] As EDBDriverType
        Public SQLDatabase As String = ""

        ''' <summary>
        ''' Reads the DSN's Driver and Database from the ODBC settings (the file ODBCINI names, else
        ''' ~/.odbc.ini). A driver whose name holds "SQL Server" makes it dbSQLServer.
        ''' </summary>
        Public Shared Function GetDSN(ByVal name As String) As GDsn
            Dim dsn As New GDsn, ini As New GConfig, driver As String = ""
            Dim file As String = Environment.GetEnvironmentVariable("ODBCINI")
            If String.IsNullOrEmpty(file) Then file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".odbc.ini")
            ini.Init(file)
            ini.ReadString(name, "Driver", "", driver, False)
            ini.ReadString(name, "Database", "", dsn.SQLDatabase, False)
            If driver.IndexOf("SQL Server", StringComparison.OrdinalIgnoreCase) >= 0 Then dsn.Type = EDBDriverType.dbSQLServer
            Return dsn
        End Function
    End Class

    ''' <summary> Walks the subfolders of Root in name order. </summary>
    Public Class GDirectory
        Public Root As String
        Private Names As String()
        Private Index As Integer

        Public Function FindFirstSubDirectoryWithoutPath(ByRef name As String) As Boolean
            Names = New String() {}
            If Directory.Exists(Root) Then
                Names = Directory.GetDirectories(Root)
                For i As Integer = 0 To Names.Length - 1
                    Names(i) = Path.GetFileName(Names(i))
                Next
                Array.Sort(Names, StringComparer.Ordinal)
            End If
            Index = -1
            Return FindNextSubDirectoryWithoutPath(name)
        End Function

        Public Function FindNextSubDirectoryWithoutPath(ByRef name As String) As Boolean
            Index += 1
            If Index >= Names.Length Then Return False
            name = Names(Index)
            Return True
        End Function
    End Class

    Public Class GItem
        Public Code As String
        Public Label As String

        Public Overrides Function ToString() As String
            Return Label
        End Function
    End Class

    Public Class GBasicFile
        Public Path As String

        ''' <summary> True when the file exists and can be opened for reading. </summary>
        Public Function IsAccessible(ByVal showError As Boolean) As Boolean
            Try
                Using File.OpenRead(Path)
                End Using
                Return True
            Catch ex As Exception
                If showError Then MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                Return False
            End Try
        End Function
    End Class

End Namespace
