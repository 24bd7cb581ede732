''' <summary>
''' Collects the settings for one Crystal Reports run through property setters and writes them into
''' a ReportDocument when Action is set. ReportFileName loads the report. SubreportToChange chooses
''' which report later connection, formula and selection settings belong to, and shared dictionaries
''' key those settings by MAINREPORT or by the lowercase subreport name. Setting Action applies
''' margins, text, formulas, selection formulas, sort fields and table logons in that order, hands
''' this object to a GReportViewer for output, then disposes the document and calls Reset, so each
''' run needs its settings, report file included, given again. ReportConnector holds one login and
''' its connection type.
''' </summary>
Public Class GReportDoc
    Implements IDisposable

    ''' <summary>
    ''' Key for the main report in Connectors and _SelectionFormulas, and the Report value of
    ''' main-report formulas; subreports use their lowercase name as the key instead.
    ''' </summary>
    Private Const MAINREPORT As String = "_MAIN_REPORT_"

    ''' <summary>
    ''' Recreated by Reset and disposed at the end of each Action, so a reference kept from an
    ''' earlier run points to a disposed document.
    ''' </summary>
    Friend doc As CrystalDecisions.CrystalReports.Engine.ReportDocument

    ''' <summary>
    ''' Output target handed to GReportViewer.Print; Reset does not clear it, so it carries over
    ''' from one run to the next.
    ''' </summary>
    Private docprint As GReportViewer.DestinationEnum


    ''' <summary>
    ''' Parameter values keyed by the caller's index, each being the text ParameterFields takes from
    ''' between the first two semicolons.
    ''' </summary>
    Private Parameters As Dictionary(Of Int16, String)
    Private _WindowState As System.Windows.Forms.FormWindowState
    ''' <summary>
    ''' Last connector that Connect, UserName, Password or DataFiles created or found; connectReport
    ''' only falls back to it when Connectors is empty.
    ''' </summary>
    Private CurrentConnexion As ReportConnector
    ''' <summary>
    ''' One connector per report key. Connect adds with Dictionary.Add, so calling it for a key that
    ''' already has a connector (including one made by UserName, Password or DataFiles) throws.
    ''' </summary>
    Private Connectors As Dictionary(Of String, ReportConnector)
    Private _SQLQuery As String
    Private _ReportTitle As String
    Private _WindowTitle As String
    Private ReportName As String
    ''' <summary>
    ''' Keyed by Formula.GetKey, so a later formula with the same key replaces the earlier one.
    ''' </summary>
    Private _Formulas As Dictionary(Of String, Formula)
    ''' <summary>
    ''' Working slot shared by SortFields, which stores the last parsed field here, and
    ''' InsertSortfield, which reloads it for each entry it applies.
    ''' </summary>
    Private _SortField As SortField
    ''' <summary>
    ''' Holds at most one formula per report key, already passed through CleanStringForSelection.
    ''' </summary>
    Private _SelectionFormulas As Dictionary(Of String, String)
    ''' <summary>
    ''' Keys count record sort fields only; InsertSortfield shifts them past the report's group sort
    ''' fields.
    ''' </summary>
    Private _SortFields As Dictionary(Of Int16, SortField)
    ''' <summary>
    ''' When not empty, SetGraphTitle writes this text into every text object of the main report.
    ''' </summary>
    Private _GraphText As String

    ''' <summary>
    ''' Margin values; SetMargins applies only those above zero and keeps the report's own margin
    ''' for the rest.
    ''' </summary>
    Private _left As Integer
    Private _top As Integer
    Private _right As Integer
    Private _bottom As Integer
    ''' <summary>
    ''' SetMargins does nothing unless this is set, so the report's margins stay untouched when no
    ''' margin was given.
    ''' </summary>
    Private _marginChanged As Boolean
    Private _PrinterName As String
    ''' <summary>
    ''' Reset sets this to 1, so one copy is printed unless CopiesToPrinter says otherwise.
    ''' </summary>
    Private _NumberOfCopies As Int32
    ''' <summary>
    ''' Passed to the viewer only when MSMail_Server is not empty.
    ''' </summary>
    Private _MailParams As MSMailParam
    Private _pdfName As String

    Public Sub New()
        ' Reset builds the document and every collection, so the object is usable straight after
        ' construction.
        Reset()
    End Sub
    Public Property PDFName() As String
        Get
            Return _pdfName
        End Get
        Set(ByVal Value As String)
            _pdfName = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs the report; the value itself is ignored. Every setting is written into doc first, and
    ''' only then is the viewer built and Print called.
    ''' </summary>
    Public WriteOnly Property Action() As Int16
        Set(ByVal Value As Int16)

            ' The document's title comes from ReportTitle; the window title falls back to it when
            ' the caller gave none.
            doc.SummaryInfo.ReportTitle = _ReportTitle
            If String.IsNullOrEmpty(_WindowTitle) Then
                _WindowTitle = _ReportTitle
            End If

            SetMargins()
            SetGraphTitle()
            insertFormulas()
            InsertSelectionFormula()
            InsertSortfield()

            ' Logons are applied last, after formulas, selection and sort fields are in the
            ' document.
            connectReport()

            ' The viewer receives this object rather than the bare document, and reaches doc and
            ' MainRecordSelectionFormula through it.
            Dim grv As New GReportViewer(Me)
            grv.WindowTitle = _WindowTitle
            grv.CopiesToPrinter = _NumberOfCopies
            grv.WindowState = _WindowState
            grv.FileName = _pdfName
            ' An empty parameter set and an empty mail server leave the viewer's own defaults in
            ' place.
            If Parameters.Count > 0 Then grv.Parameters = Parameters
            If Not String.IsNullOrEmpty(_MailParams.MSMail_Server) Then grv.Mail_Parameter = _MailParams
            grv.Print(docprint, _PrinterName)

            ' After output the document is disposed and Reset starts a fresh one, so
            ' ReportFileName and all settings must be given again before the next Action;
            ' Destination and WindowState are kept.
            doc.Dispose()
            Reset()

        End Set
    End Property

    Public WriteOnly Property Connect() As String
        Set(ByVal Value As String)
            ' Values are taken by position, not by key name. For "DSN=src;UID=u;PWD=p;" temp
            ' becomes "src;UID=u;PWD=p;", source "src"; then "u;PWD=p;" gives user "u"; then "p;"
            ' gives pwd "p". The first two values must each end with ';'.
            Dim temp As String = Value.Substring(Value.IndexOf("="c) + 1)
            Dim source As String = temp.Remove(temp.IndexOf(";"c))
            temp = temp.Substring(temp.IndexOf("="c) + 1)
            Dim user As String = temp.Remove(temp.IndexOf(";"c))
            temp = temp.Substring(temp.IndexOf("="c) + 1)
            Dim pwd As String = temp
            ' A password at the end of the string with no trailing ';' is kept whole.
            If pwd.IndexOf(";"c) > 0 Then
                pwd = pwd.Remove(pwd.IndexOf(";"c))
            End If
            Dim database As String = source
            ' For a SQL Server DSN the database name comes from the DSN definition; for any other
            ' DSN type the source name doubles as the database name.
            Dim dsn As GBasic.GDsn = GBasic.GDsn.GetDSN(source)
            If dsn.Type = GBasic.GDeclaration.EDBDriverType.dbSQLServer Then
                database = dsn.SQLDatabase
            End If

            ' The connector keeps the default DSN type, so connectReport does not mark it as MDB.
            CurrentConnexion = New ReportConnector(source, database, user, pwd)
            ' Stores this connexion for the current subreport
            If ReportName = String.Empty Then
                ' Stored under the key of the report chosen by SubreportToChange, which
                ' connectReport and connectSubreportwithConnectors look up later.
                Connectors.Add(MAINREPORT, CurrentConnexion)
            Else
                Connectors.Add(ReportName.ToLower, CurrentConnexion)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Chooses the connection for the main report's tables, then hands subreports to
    ''' connectSubreport or connectSubreportwithConnectors. With no connectors it uses
    ''' CurrentConnexion and returns early when that is Nothing; with connectors but none for the
    ''' main report, only subreports are touched.
    ''' </summary>
    Private Sub connectReport()
        Dim connector As ReportConnector = Nothing

        If Connectors.Count = 0 Then
            If CurrentConnexion Is Nothing Then Return ' no connection : abort
            connector = CurrentConnexion
        ElseIf Not Connectors.TryGetValue(MAINREPORT, connector) Then
            ' Only subreports have a connection: the main report's tables keep their own.
            connectSubreportwithConnectors(Nothing)
            Return
        End If

        ' Built once and shared by every main-report table and by each subreport that has no
        ' connector of its own.
        Dim cryConnectionInfo As New CrystalDecisions.Shared.ConnectionInfo
        cryConnectionInfo.ServerName = connector.ServerOrDsn
        cryConnectionInfo.DatabaseName = connector.Database
        cryConnectionInfo.UserID = connector.UserId
        cryConnectionInfo.Password = connector.UserPwd
        ' The MDB connection type is applied only here, for the main report's connector.
        If connector.Type = ReportConnector.EConnectionType.MDB Then
            cryConnectionInfo.Type = CrystalDecisions.Shared.ConnectionInfoType.MDB
        End If

        ' ------------------------
        '  Get report tables:
        ' ------------------------

        Dim cryTables As CrystalDecisions.CrystalReports.Engine.Tables = doc.Database.Tables
        For Each cryTable As CrystalDecisions.CrystalReports.Engine.Table In cryTables
            '  Get table log on information
            '  this contains the connection object
            Dim cryTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = cryTable.LogOnInfo
            cryTableLogonInfo.ConnectionInfo = cryConnectionInfo
            '  Needed to modify connection object header
            cryTable.LogOnInfo.ConnectionInfo.AllowCustomConnection = True
            ' Apply new connection information to table
            cryTable.ApplyLogOnInfo(cryTableLogonInfo)
        Next

        ' The empty-Connectors path reaches this point only through CurrentConnexion, and then
        ' every subreport gets the same connection.
        If Connectors.Count = 0 Then
            connectSubreport(cryConnectionInfo)
        Else
            connectSubreportwithConnectors(cryConnectionInfo)
        End If

    End Sub

    ''' <summary>
    ''' Gives the tables of every subreport found in every section the same connection info as the
    ''' main report.
    ''' </summary>
    Private Sub connectSubreport(ByVal cryConnectionInfo As CrystalDecisions.Shared.ConnectionInfo)


        Dim cryreportsections As CrystalDecisions.CrystalReports.Engine.Sections = doc.ReportDefinition.Sections

        For Each cryreportsection As CrystalDecisions.CrystalReports.Engine.Section In cryreportsections

            ' In each section we need to find the subreport. To do this we need to 
            ' look at all the individual report objects. 
            Dim cryreportobjects As CrystalDecisions.CrystalReports.Engine.ReportObjects = cryreportsection.ReportObjects
            For Each cryreportobject As CrystalDecisions.CrystalReports.Engine.ReportObject In cryreportobjects

                ' We have finally found the subreport. Get the report object as a
                ' subreportobject and open the subreport.
                If cryreportobject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                    Dim cryreportobjectssubreport As CrystalDecisions.CrystalReports.Engine.SubreportObject = CType(cryreportobject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                    ' The subreport is opened once for each subreport object met in the sections.
                    Dim subreportdocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = cryreportobjectssubreport.OpenSubreport(cryreportobjectssubreport.SubreportName)

                    ' Get tables of subreport
                    Dim crySubreportTables As CrystalDecisions.CrystalReports.Engine.Tables = subreportdocument.Database.Tables
                    For Each crySubreportTable As CrystalDecisions.CrystalReports.Engine.Table In crySubreportTables
                        Dim crySubreportTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = crySubreportTable.LogOnInfo
                        crySubreportTableLogonInfo.ConnectionInfo = cryConnectionInfo
                        crySubreportTable.LogOnInfo.ConnectionInfo.AllowCustomConnection = True
                        crySubreportTable.ApplyLogOnInfo(crySubreportTableLogonInfo)
                    Next

                End If
            Next
        Next


    End Sub
    ''' <summary>
    ''' Same walk as connectSubreport, but each subreport first looks for a connector of its own.
    ''' cryConnectionInfo is Nothing when the main report has no connector.
    ''' </summary>
    Private Sub connectSubreportwithConnectors(ByVal cryConnectionInfo As CrystalDecisions.Shared.ConnectionInfo)


        Dim cryreportsections As CrystalDecisions.CrystalReports.Engine.Sections = doc.ReportDefinition.Sections

        For Each cryreportsection As CrystalDecisions.CrystalReports.Engine.Section In cryreportsections

            ' In each section we need to find the subreport. To do this we need to 
            ' look at all the individual report objects. 
            Dim cryreportobjects As CrystalDecisions.CrystalReports.Engine.ReportObjects = cryreportsection.ReportObjects
            For Each cryreportobject As CrystalDecisions.CrystalReports.Engine.ReportObject In cryreportobjects

                ' We have finally found the subreport. Get the report object as a
                ' subreportobject and open the subreport.
                If cryreportobject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                    Dim cryreportobjectssubreport As CrystalDecisions.CrystalReports.Engine.SubreportObject = CType(cryreportobject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                    ' A subreport with its own connector gets only the four login values. The
                    ' connector's Type is not applied here. Other subreports use the main report's
                    ' connection, or keep their own when the main report has none.
                    Dim subConnectionInfo As CrystalDecisions.Shared.ConnectionInfo
                    ' The lookup lowercases the subreport name because Connect, UserName, Password
                    ' and DataFiles store keys lowercased.
                    If Connectors.ContainsKey(cryreportobjectssubreport.SubreportName.ToLower) Then
                        subConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo
                        Dim connector As ReportConnector = Connectors.Item(cryreportobjectssubreport.SubreportName.ToLower)
                        subConnectionInfo.DatabaseName = connector.Database
                        subConnectionInfo.Password = connector.UserPwd
                        subConnectionInfo.ServerName = connector.ServerOrDsn
                        subConnectionInfo.UserID = connector.UserId
                    Else
                        If cryConnectionInfo Is Nothing Then Continue For
                        subConnectionInfo = cryConnectionInfo
                    End If
                    Dim subreportdocument As CrystalDecisions.CrystalReports.Engine.ReportDocument = cryreportobjectssubreport.OpenSubreport(cryreportobjectssubreport.SubreportName)

                    ' Get tables of subreport
                    Dim crySubreportTables As CrystalDecisions.CrystalReports.Engine.Tables = subreportdocument.Database.Tables
                    For Each crySubreportTable As CrystalDecisions.CrystalReports.Engine.Table In crySubreportTables
                        Dim crySubreportTableLogonInfo As CrystalDecisions.Shared.TableLogOnInfo = crySubreportTable.LogOnInfo
                        crySubreportTableLogonInfo.ConnectionInfo = subConnectionInfo
                        crySubreportTable.LogOnInfo.ConnectionInfo.AllowCustomConnection = True
                        crySubreportTable.ApplyLogOnInfo(crySubreportTableLogonInfo)
                    Next

                End If
            Next
        Next


    End Sub

    ''' <summary>
    ''' Passed to the viewer as CopiesToPrinter.
    ''' </summary>
    Public Property CopiesToPrinter() As Integer
        Get
            CopiesToPrinter = _NumberOfCopies
        End Get
        Set(ByVal Value As Integer)
            _NumberOfCopies = Value
        End Set
    End Property

    ''' <summary>
    ''' Kept across runs, since Reset does not clear docprint.
    ''' </summary>
    Public Property Destination() As GReportViewer.DestinationEnum
        Get
            Destination = docprint
        End Get
        Set(ByVal Value As GReportViewer.DestinationEnum)
            docprint = Value
        End Set
    End Property

    ''' <summary>
    ''' Default property, so obj(i) = "..." behaves exactly like obj.Formulas(i) = "...".
    ''' </summary>
    Default Public WriteOnly Property FFormulas(ByVal index As Int16) As String
        Set(ByVal Value As String)
            Formulas(index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Overwrites the text of every text object in the main report's sections, not just one title;
    ''' subreports are not searched.
    ''' </summary>
    Private Sub SetGraphTitle()
        If Not String.IsNullOrEmpty(_GraphText) Then
            Dim crSections As CrystalDecisions.CrystalReports.Engine.Sections = doc.ReportDefinition.Sections
            For Each crSection As CrystalDecisions.CrystalReports.Engine.Section In crSections
                Dim crReportObjects As CrystalDecisions.CrystalReports.Engine.ReportObjects = crSection.ReportObjects
                For Each crReportObj As CrystalDecisions.CrystalReports.Engine.ReportObject In crReportObjects
                    Select Case crReportObj.Kind
                        Case CrystalDecisions.Shared.ReportObjectKind.TextObject
                            CType(crReportObj, CrystalDecisions.CrystalReports.Engine.TextObject).Text = _GraphText
                    End Select
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' The index is ignored, so the last value set is the one used.
    ''' </summary>
    Public WriteOnly Property GraphText(ByVal index As Int16) As String
        Set(ByVal Value As String)
            _GraphText = Value
        End Set
    End Property

    Public WriteOnly Property GraphType(ByVal index As Int16) As String
        Set(ByVal value As String)


        End Set
    End Property

    ''' <summary>
    ''' Also raises _marginChanged, which SetMargins needs before it changes anything.
    ''' </summary>
    Public WriteOnly Property MarginBottom() As Integer
        Set(ByVal Value As Integer)
            _bottom = Value
            _marginChanged = True
        End Set
    End Property

    ''' <summary>
    ''' Starts from the report's current margins and replaces only the values above zero; with only
    ''' the bottom set to 500, the other three margins keep their values from the report.
    ''' </summary>
    Private Sub SetMargins()
        If _marginChanged Then
            Dim pm As CrystalDecisions.Shared.PageMargins = doc.PrintOptions.PageMargins
            If _left > 0 Then pm.leftMargin = _left
            If _top > 0 Then pm.topMargin = _top
            If _right > 0 Then pm.rightMargin = _right
            If _bottom > 0 Then pm.bottomMargin = _bottom
            doc.PrintOptions.ApplyPageMargins(pm)
        End If
    End Sub

    ''' <summary>
    ''' Each MSMail_ property reads and writes one field of _MailParams; this one maps to
    ''' MSMail_AttachmentName.
    ''' </summary>
    Public Property MSMail_AttachementFileName() As String
        Get
            Return _MailParams.MSMail_AttachmentName
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_AttachmentName = Value
        End Set
    End Property

    Public Property MSMail_bccList() As String
        Get
            Return _MailParams.MSMail_bccList
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_bccList = Value
        End Set
    End Property

    Public Property MSMail_ccList() As String
        Get
            Return _MailParams.MSMail_ccList
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_ccList = Value
        End Set
    End Property

    Public Property MSMail_From() As String
        Get
            Return _MailParams.MSMail_From
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_From = Value
        End Set
    End Property

    Public Property MSMail_Message() As String
        Get
            Return _MailParams.MSMail_Message
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_Message = Value
        End Set
    End Property

    Public WriteOnly Property MSMail_Password() As String
        Set(ByVal Value As String)
            _MailParams.MSMail_Password = Value
        End Set
    End Property

    ''' <summary>
    ''' Besides giving the server, a non-empty value is what makes Action pass the mail settings to
    ''' the viewer.
    ''' </summary>
    Public Property MSMail_Server() As String
        Get
            Return _MailParams.MSMail_Server
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_Server = Value
        End Set
    End Property

    Public Property MSMail_SSL() As Boolean
        Get
            Return _MailParams.MSMail_SSL
        End Get
        Set(ByVal Value As Boolean)
            _MailParams.MSMail_SSL = Value
        End Set
    End Property

    Public Property MSMail_Subject() As String
        Get
            Return _MailParams.MSMail_Subject
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_Subject = Value
        End Set
    End Property

    Public Property MSMail_ToList() As String
        Get
            Return _MailParams.MSMail_ToList
        End Get
        Set(ByVal Value As String)
            _MailParams.MSMail_ToList = Value
        End Set
    End Property

    Public WriteOnly Property MSMail_User() As String
        Set(ByVal Value As String)
            _MailParams.MSMail_User = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed to Print together with Destination; Reset empties it.
    ''' </summary>
    Public WriteOnly Property PrinterName() As String
        Set(ByVal Value As String)
            _PrinterName = Value
        End Set
    End Property

    ''' <summary>
    ''' Finds or creates the connector for the current report key and marks it MDB. TryGetValue also
    ''' points CurrentConnexion at the found connector, and creating one here makes a later Connect
    ''' for the same key throw.
    ''' </summary>
    Public WriteOnly Property Password() As String
        Set(ByVal Value As String)
            Dim ds As String
            If ReportName = String.Empty Then
                ds = MAINREPORT
            Else
                ds = ReportName.ToLower
            End If
            If Connectors.TryGetValue(ds, CurrentConnexion) Then
                Connectors.Item(ds).UserPwd = Value
                Connectors.Item(ds).Type = ReportConnector.EConnectionType.MDB
            Else
                CurrentConnexion = New ReportConnector()
                CurrentConnexion.UserPwd = Value
                CurrentConnexion.Type = ReportConnector.EConnectionType.MDB
                Connectors.Add(ds, CurrentConnexion)
            End If
        End Set
    End Property

    Public Property ReportTitle() As String
        Get
            Return _ReportTitle
        End Get
        Set(ByVal Value As String)
            _ReportTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' Loads into the current document, so it must come after Reset (or construction) and before
    ''' Action and SubreportFormulas, both of which read this document.
    ''' </summary>
    Public WriteOnly Property ReportFileName() As String
        Set(ByVal Value As String)
            doc.Load(Value)
            doc.DataDefinition.SortFields.Reset()
        End Set
    End Property

    ''' <summary>
    ''' Replaces the document and every collection with new empty ones and restores the defaults;
    ''' Destination and WindowState are not touched.
    ''' </summary>
    Public Sub Reset()

        doc = New CrystalDecisions.CrystalReports.Engine.ReportDocument
        Parameters = New Dictionary(Of Int16, String)
        CurrentConnexion = Nothing
        Connectors = New Dictionary(Of String, ReportConnector)()
        ReportName = String.Empty
        _ReportTitle = String.Empty
        _WindowTitle = String.Empty
        _Formulas = New Dictionary(Of String, Formula)
        _SortField = Nothing
        _SelectionFormulas = New Dictionary(Of String, String)
        _SortFields = New Dictionary(Of Int16, SortField)
        _GraphText = String.Empty
        _left = 0
        _top = 0
        _right = 0
        _bottom = 0
        _marginChanged = False
        _PrinterName = String.Empty
        _NumberOfCopies = 1
        _MailParams = New MSMailParam
        _pdfName = String.Empty
    End Sub

    Public WriteOnly Property SectionFormat(ByVal index As Int16) As String
        Set(ByVal Value As String)

        End Set
    End Property


    ''' <summary>
    ''' One formula per report key; a second one for the same key throws, because Dictionary.Add
    ''' rejects the duplicate.
    ''' </summary>
    Public WriteOnly Property SelectionFormula() As String
        Set(ByVal Value As String)
            If ReportName = String.Empty Then
                _SelectionFormulas.Add(MAINREPORT, CleanStringForSelection(Value))
            Else
                _SelectionFormulas.Add(ReportName.ToLower, CleanStringForSelection(Value))
            End If

        End Set
    End Property

    Private Function CleanStringForSelection(ByVal Source As String) As String
        ' Dates go first because CleanDateFormat splits on apostrophes; afterwards each apostrophe
        ' becomes a double quote, so {T.Name} = 'X' turns into {T.Name} = "X".
        Return CleanDateFormat(Source).Replace("'", """")
    End Function

    ''' <summary>
    ''' Replaces "{ts '...'}" and "{d '...'}" markers with the Access date literal from GBDate.
    ''' Splitting the marker text on the apostrophe puts the literal in element 1. A marker whose
    ''' date does not parse stays as it is, and the search goes on after it.
    ''' </summary>
    Private Function CleanDateFormat(ByVal source As String) As String
        Dim resultat As String = source
        ' Every "{ts '" marker is converted before any "{d '" marker.
        Dim key As Integer = source.IndexOf("{ts '")
        If key >= 0 Then
            Do While key >= 0
                ' The text from the marker up to, but not including, the next '}' is split on
                ' apostrophes: "{ts 'X'" gives "{ts ", X and an empty piece. A marker needs a
                ' later '}', otherwise Substring gets a negative length and throws.
                Dim tmp() As String = resultat.Substring(key, (resultat.IndexOf("}"c, key + 1)) - key).Split("'"c)
                If tmp.Length > 1 Then
                    Dim dt As Date
                    If Date.TryParse(tmp(1), dt) Then
                        resultat = resultat.Substring(0, key) & (New GBasic.GBDate(dt)).DateTimeVBtoSQL(GBasic.GDeclaration.EDBDriverType.dbAccess) & resultat.Substring(resultat.IndexOf("}"c, key + 1) + 1)
                    End If
                End If
                ' Searching again from key + 1 skips the literal just inserted at key, and also
                ' skips a marker that was left unchanged.
                key = resultat.IndexOf("{ts '", key + 1)
            Loop
        End If
        key = resultat.IndexOf("{d '")
        If key >= 0 Then
            Do While key >= 0
                Dim tmp() As String = resultat.Substring(key, (resultat.IndexOf("}"c, key + 1)) - key).Split("'"c)
                If tmp.Length > 1 Then
                    Dim dt As Date
                    If Date.TryParse(tmp(1), dt) Then
                        ' "{d '" markers use DateVBtoSQL rather than DateTimeVBtoSQL.
                        resultat = resultat.Substring(0, key) & (New GBasic.GBDate(dt)).DateVBtoSQL(GBasic.GDeclaration.EDBDriverType.dbAccess) & resultat.Substring(resultat.IndexOf("}"c, key + 1) + 1)
                    End If
                End If
                key = resultat.IndexOf("{d '", key + 1)
            Loop
        End If


        Return resultat
    End Function

    ''' <summary>
    ''' The main report's cleaned selection formula, or an empty string when none was given.
    ''' </summary>
    Friend ReadOnly Property MainRecordSelectionFormula() As String
        Get
            If _SelectionFormulas.ContainsKey(MAINREPORT) Then
                Return _SelectionFormulas.Item(MAINREPORT)
            End If
            Return String.Empty
        End Get
    End Property

    Private Sub InsertSelectionFormula()
        ' this method is called from Action
        If _SelectionFormulas.Count = 0 Then Exit Sub ' no selection formula
        ' The main formula goes straight onto the document. When it is the only entry, no
        ' subreport needs to be searched.
        If _SelectionFormulas.ContainsKey(MAINREPORT) Then
            doc.RecordSelectionFormula = _SelectionFormulas.Item(MAINREPORT)
            If _SelectionFormulas.Count = 1 Then Exit Sub
        End If

        ' Recherche des sous etats ayant une formule de selection :
        Dim crReportSection As CrystalDecisions.CrystalReports.Engine.Sections = doc.ReportDefinition.Sections
        For Each crSection As CrystalDecisions.CrystalReports.Engine.Section In crReportSection
            Dim crReportObjeList As CrystalDecisions.CrystalReports.Engine.ReportObjects = crSection.ReportObjects
            For Each crreportobject As CrystalDecisions.CrystalReports.Engine.ReportObject In crReportObjeList
                If crreportobject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                    Dim crsubobject As CrystalDecisions.CrystalReports.Engine.SubreportObject = CType(crreportobject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                    ' Only subreports whose lowercase name has an entry are opened.
                    If _SelectionFormulas.ContainsKey(crsubobject.SubreportName.ToLower) Then
                        Dim crsubreport As CrystalDecisions.CrystalReports.Engine.ReportDocument = crsubobject.OpenSubreport(crsubobject.SubreportName)
                        ' The value is looked up by the opened subreport's own Name, lowercased,
                        ' not by the SubreportName that was checked above.
                        crsubreport.RecordSelectionFormula = _SelectionFormulas.Item(crsubreport.Name.ToLower)
                    End If
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' The index is ignored. The file path becomes both Database and ServerOrDsn of the current
    ''' report's connector, which is then marked MDB.
    ''' </summary>
    Public WriteOnly Property DataFiles(ByVal index As Int16) As String
        Set(ByVal Value As String)
            Dim ds As String
            If ReportName = String.Empty Then
                ds = MAINREPORT
            Else
                ds = ReportName.ToLower
            End If
            If Connectors.TryGetValue(ds, CurrentConnexion) Then
                Connectors.Item(ds).Database = Value
                Connectors.Item(ds).ServerOrDsn = Value
                Connectors.Item(ds).Type = ReportConnector.EConnectionType.MDB
            Else
                CurrentConnexion = New ReportConnector()
                CurrentConnexion.Database = Value
                CurrentConnexion.ServerOrDsn = Value
                CurrentConnexion.Type = ReportConnector.EConnectionType.MDB
                Connectors.Add(ds, CurrentConnexion)
            End If

        End Set
    End Property

    Public WriteOnly Property Formulas(ByVal index As Int16) As String
        Set(ByVal Value As String)

            ' An empty value and the two-apostrophe value "''" are both ignored.
            If Not String.IsNullOrEmpty(Value) Then
                If Value <> "''" Then

                    ' The text before the first '=', trimmed, is the formula name and the text
                    ' after it is the formula text. "Title = 'X'" gives name "Title" and text "
                    ' 'X'". A value without '=' is the whole text of the main report's formula at
                    ' position index.
                    Dim ff As String = Value
                    ' When there is no '=', IndexOf returns -1, so fv is the whole value.
                    Dim fv As String = Value.Substring(Value.IndexOf("="c) + 1)
                    If ff.IndexOf("="c) >= 0 Then ff = ff.Remove(ff.IndexOf("="c))
                    ff = ff.Trim()
                    Dim tmpFormulae As Formula = Nothing
                    If ReportName = String.Empty Then
                        ' Equal lengths mean no '=' was cut and Trim removed nothing, so the value
                        ' is stored by position; a value without '=' but with surrounding spaces
                        ' is stored by name instead.
                        If ff.Length = Value.Length Then
                            tmpFormulae = New Formula(MAINREPORT, index, fv)
                        Else
                            tmpFormulae = New Formula(MAINREPORT, ff, fv)
                        End If
                    Else
                        ' Subreport formulas are always stored by name, under the lowercase
                        ' subreport name.
                        tmpFormulae = New Formula(ReportName.ToLower, ff, fv)
                    End If
                    ' Assigning by key rather than calling Add lets a later formula with the same
                    ' key replace the earlier one.
                    If tmpFormulae IsNot Nothing Then _Formulas(tmpFormulae.GetKey) = tmpFormulae

                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Writes each stored formula into the document. Main-report formulas go into its formula
    ''' fields, and subreport formulas go through SubreportFormulas, which opens the matching
    ''' subreport.
    ''' </summary>
    Private Sub insertFormulas()
        If _Formulas.Count > 0 Then
            For Each Element As String In _Formulas.Keys
                Dim tmp As Formula = _Formulas.Item(Element)
                If tmp.Report = MAINREPORT Then
                    ' An index of -1 selects the formula field by name; any other index selects it
                    ' by position.
                    If tmp.index = -1 Then
                        doc.DataDefinition.FormulaFields.Item(tmp.name).Text = tmp.value
                    Else
                        doc.DataDefinition.FormulaFields.Item(tmp.index).Text = tmp.value
                    End If
                Else
                    SubreportFormulas(tmp.Report, tmp.name) = tmp.value
                End If
            Next
        End If
    End Sub

    Public WriteOnly Property ParameterFields(ByVal index As Int16) As String
        Set(ByVal Value As String)
            If Not String.IsNullOrEmpty(Value) Then

                ' The text between the first and second semicolon is the value: "P1;Value;x"
                ' stores "Value". A value with fewer than two semicolons makes Remove throw,
                ' because IndexOf returns -1.
                Dim ff As String = Value.Substring(Value.IndexOf(";"c) + 1)
                ff = ff.Remove(ff.IndexOf(";"c))
                ' Setting the same index again replaces the earlier value.
                If Parameters.ContainsKey(index) Then
                    Parameters.Item(index) = ff
                Else
                    Parameters.Add(index, ff)
                End If

            End If
        End Set
    End Property


    Public WriteOnly Property SortFields(ByVal index As Int16) As String
        Set(ByVal Value As String)
            If Not String.IsNullOrEmpty(Value) Then
                Dim ascend As Boolean = True
                ' A leading or trailing '-' gives descending order; anything else sorts ascending.
                If Value.EndsWith("-") Or Value.StartsWith("-") Then
                    ascend = False
                End If

                ' An '@' after the first character marks a formula: "{@Total}" gives "@Total" as
                ' both table and field, which InsertSortfield then matches against the formula
                ' fields.
                If Value.IndexOf("@"c) > 0 Then
                    Dim field As String = Value.Substring(Value.IndexOf("@"c))
                    field = field.Remove(field.IndexOf("}"c))
                    _SortField = New SortField(field, field, ascend)
                    ' Uses Add, so giving the same index twice throws.
                    _SortFields.Add(index, _SortField)
                Else
                    ' A database field: "{Orders.Date}" gives table "Orders" and field "Date".
                    Dim table As String = Value.Substring(Value.IndexOf("{"c) + 1)
                    table = table.Remove(table.IndexOf("."c))
                    Dim field As String = Value.Substring(Value.IndexOf("."c) + 1)
                    field = field.Remove(field.IndexOf("}"c))
                    _SortField = New SortField(table, field, ascend)
                    _SortFields.Add(index, _SortField)
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Puts each stored sort field into an existing record sort slot of the document; no sort slot
    ''' is ever added.
    ''' </summary>
    Private Sub InsertSortfield()
        If _SortFields Is Nothing OrElse _SortFields.Count = 0 Then Exit Sub
        ' Group sort fields are counted so that the caller's index can skip over them.
        Dim groupSfCount As Integer = 0
        For Each sf As CrystalDecisions.CrystalReports.Engine.SortField In doc.DataDefinition.SortFields
            If sf.SortType = CrystalDecisions.Shared.SortFieldType.GroupSortField Then
                groupSfCount += 1
            End If
        Next
        For Each Key As Int16 In _SortFields.Keys
            _SortField = _SortFields(Key)
            ' With two group sort fields in the report, caller index 0 targets sort slot 2.
            Dim Index As Integer = Key + groupSfCount

            For Each myTable As CrystalDecisions.CrystalReports.Engine.Table In doc.Database.Tables
                If (myTable.Name = _SortField.table) Then
                    For Each dfd As CrystalDecisions.CrystalReports.Engine.DatabaseFieldDefinition In myTable.Fields
                        If dfd.Name = _SortField.field Then
                            ' The slot must already exist and be a record sort field; otherwise
                            ' this entry leaves the report unchanged.
                            If doc.DataDefinition.SortFields.Count > Index Then
                                Dim CSortField As CrystalDecisions.CrystalReports.Engine.SortField = doc.DataDefinition.SortFields(Index)
                                If CSortField.SortType = CrystalDecisions.Shared.SortFieldType.RecordSortField Then

                                    Try
                                        CSortField.Field = dfd
                                        If _SortField.ascend Then
                                            CSortField.SortDirection = CrystalDecisions.Shared.SortDirection.AscendingOrder
                                        Else
                                            CSortField.SortDirection = CrystalDecisions.Shared.SortDirection.DescendingOrder
                                        End If
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' A formula, "@Name" as both table and field, takes the slot the same way.
            For Each ffd As CrystalDecisions.CrystalReports.Engine.FormulaFieldDefinition In doc.DataDefinition.FormulaFields
                If "@" & ffd.Name = _SortField.field AndAlso doc.DataDefinition.SortFields.Count > Index AndAlso doc.DataDefinition.SortFields(Index).SortType = CrystalDecisions.Shared.SortFieldType.RecordSortField Then
                    doc.DataDefinition.SortFields(Index).Field = ffd
                    doc.DataDefinition.SortFields(Index).SortDirection = If(_SortField.ascend, CrystalDecisions.Shared.SortDirection.AscendingOrder, CrystalDecisions.Shared.SortDirection.DescendingOrder)
                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' Later Connect, UserName, Password, DataFiles, Formulas and SelectionFormula calls apply to
    ''' this subreport, keyed by its lowercase name; an empty string returns to the main report.
    ''' Reset empties it.
    ''' </summary>
    Public WriteOnly Property SubreportToChange() As String
        Set(ByVal Value As String)
            ReportName = Value
        End Set
    End Property


    ''' <summary>
    ''' Writes the formula text straight into the document at once, so the report file must already
    ''' be loaded. Names are compared case-insensitively, and every matching subreport object is
    ''' opened and set.
    ''' </summary>
    Public WriteOnly Property SubreportFormulas(ByVal SubreportName As String, ByVal fieldname As String) As String
        Set(ByVal Value As String)
            Dim crReportSection As CrystalDecisions.CrystalReports.Engine.Sections = doc.ReportDefinition.Sections
            For Each crSection As CrystalDecisions.CrystalReports.Engine.Section In crReportSection
                Dim crReportObjeList As CrystalDecisions.CrystalReports.Engine.ReportObjects = crSection.ReportObjects
                For Each crreportobject As CrystalDecisions.CrystalReports.Engine.ReportObject In crReportObjeList
                    If crreportobject.Kind = CrystalDecisions.Shared.ReportObjectKind.SubreportObject Then
                        Dim crsubobject As CrystalDecisions.CrystalReports.Engine.SubreportObject = CType(crreportobject, CrystalDecisions.CrystalReports.Engine.SubreportObject)
                        If crsubobject.SubreportName.ToLower = SubreportName.ToLower Then
                            crsubobject.OpenSubreport(crsubobject.SubreportName).DataDefinition.FormulaFields(fieldname).Text = Value

                        End If
                    End If
                Next
            Next
        End Set
    End Property
    ''' <summary>
    ''' Same find-or-create step as Password, for the user ID; it also marks the connector MDB.
    ''' </summary>
    Public WriteOnly Property UserName() As String
        Set(ByVal Value As String)
            Dim ds As String
            If ReportName = String.Empty Then
                ds = MAINREPORT
            Else
                ds = ReportName.ToLower
            End If
            If Connectors.TryGetValue(ds, CurrentConnexion) Then
                Connectors.Item(ds).UserId = Value
                Connectors.Item(ds).Type = ReportConnector.EConnectionType.MDB
            Else
                CurrentConnexion = New ReportConnector()
                CurrentConnexion.UserId = Value
                CurrentConnexion.Type = ReportConnector.EConnectionType.MDB
                Connectors.Add(ds, CurrentConnexion)
            End If
        End Set
    End Property
    Public Property WindowState() As System.Windows.Forms.FormWindowState
        Get
            Return _WindowState
        End Get
        Set(ByVal Value As System.Windows.Forms.FormWindowState)
            _WindowState = Value
        End Set
    End Property
    Public Property WindowTitle() As String
        Get
            Return _WindowTitle
        End Get
        Set(ByVal Value As String)
            _WindowTitle = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets seven mail fields in one call; the port can be set only here.
    ''' </summary>
    Public Sub SetMailParam(ByVal Server As String,
                            ByVal Port As Integer,
                            ByVal FromAddress As String,
                            ByVal FileName As String,
                            ByVal user As String,
                            ByVal password As String,
                            ByVal SSL As Boolean)
        _MailParams.MSMail_Server = Server
        _MailParams.MSMail_Port = Port
        _MailParams.MSMail_From = FromAddress
        _MailParams.MSMail_AttachmentName = FileName
        _MailParams.MSMail_User = user
        _MailParams.MSMail_Password = password
        _MailParams.MSMail_SSL = SSL
    End Sub

    ''' <summary>
    ''' Makes a repeated Dispose skip disposing the document a second time.
    ''' </summary>
    Private disposedValue As Boolean = False        ' Pour détecter les appels redondants

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Only the document is released, and only on an explicit Dispose call.
        If Not Me.disposedValue Then
            If disposing Then
                If doc IsNot Nothing Then
                    doc.Dispose()
                    doc = Nothing
                End If
            End If

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic a ajouté ce code pour implémenter correctement le modèle pouvant être
    ' supprimé.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ne modifiez pas ce code. Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
        Dispose(True)
        ' No finalizer runs once Dispose has been called.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' One login for a report: the four values that become a Crystal ConnectionInfo, plus a type
''' telling connectReport whether to mark the main connection as MDB.
''' </summary>
Friend Class ReportConnector

    Public ServerOrDsn As String
    Public Database As String
    Public UserId As String
    Public UserPwd As String

    Public Sub New(ByVal server As String, ByVal db As String, ByVal user As String, ByVal pwd As String)
        ServerOrDsn = server
        Database = db
        UserId = user
        UserPwd = pwd
    End Sub

    ''' <summary>
    ''' Leaves every login value Nothing; Password, UserName and DataFiles fill them in one at a
    ''' time.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stays DSN for connectors made by Connect; Password, UserName and DataFiles switch it to MDB.
    ''' </summary>
    Public Type As EConnectionType = EConnectionType.DSN


    Public Enum EConnectionType
        DSN = 0
        MDB
    End Enum
End Class
