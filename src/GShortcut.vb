' Creates and removes Windows .lnk shortcuts for a fixed set of executables, in a product-named
' folder on the common desktop and in the common Programs menu. Two lists of Shortcut values
' describe each entry: one for central tools and one for cash-desk tools. CreateAllShortcuts reads
' the setup type from the registry to decide whether the central list is included. CreateShortcuts
' makes the folders and calls MakeShortcut for each entry flagged bCreate, and GetShortcutFile
' maps an entry to its .lnk path. DeleteAllShortcuts rebuilds both lists to find the files to
' remove, then clears generated icons from the Picture folder.
Imports GBasic.GConvert
Imports GBasic.GStringProcessing
Imports GBasic.GGBasic
Imports GFiles.GFilesProcessing
Imports System.IO
Imports GSec.GSecProcessing

Public Class GShortcut
    ''' <summary>
    ''' Describes one shortcut. It has the executable name and directory, an optional localized
    ''' subfolder, the application that supplies the link name and icon, optional command-line
    ''' arguments, and whether it should be created.
    ''' </summary>
    Private Structure Shortcut

        Public subFolder As GDeclaration.EGUISubFolder
        Public application As GPLApplication.ApplicationEnum

        Public target As String
        Public targetDir As String
        Public isExeTarget As Boolean

        Public opt As String

        Public bCreate As Boolean

        ''' <summary>
        ''' Targets an executable in the running program's directory. This is the only constructor
        ''' that sets command-line arguments.
        ''' </summary>
        Public Sub New(application As GPLApplication.ApplicationEnum, exeName As String, Optional bCreate As Boolean = True, Optional opt As String = Nothing)
            Me.subFolder = GDeclaration.EGUISubFolder.None
            Me.application = application
            Me.target = exeName
            Me.targetDir = GBasic.GGBasic.GetExePath
            isExeTarget = True
            Me.opt = opt
            Me.bCreate = bCreate
        End Sub
        ''' <summary>
        ''' Leaves opt at its default Nothing, so the shortcut gets no arguments.
        ''' </summary>
        Public Sub New(subFolder As GDeclaration.EGUISubFolder, application As GPLApplication.ApplicationEnum, exeName As String, Optional bCreate As Boolean = True)
            Me.subFolder = subFolder
            Me.application = application
            Me.target = exeName
            Me.targetDir = GBasic.GGBasic.GetExePath()
            isExeTarget = True
            Me.bCreate = bCreate
        End Sub
        ''' <summary>
        ''' Used when the executable lives outside the program's directory, as the KTReader entry
        ''' does.
        ''' </summary>
        Public Sub New(subFolder As GDeclaration.EGUISubFolder, application As GPLApplication.ApplicationEnum, exeName As String, exeDirectory As String, bCreate As Boolean)
            Me.subFolder = subFolder
            Me.application = application
            Me.target = exeName
            Me.targetDir = exeDirectory
            isExeTarget = True
            Me.bCreate = bCreate
        End Sub
        ''' <summary>
        ''' Builds the path as folder, then the localized subfolder name if one is set, then the
        ''' application's shortcut name, then ".lnk". For example, folder "D", subfolder name "T"
        ''' and shortcut name "N" give "D\T\N.lnk".
        ''' </summary>
        Public Function GetShortcutFile(folder As String) As String

            Dim filePath = folder
            If (Me.subFolder <> GDeclaration.EGUISubFolder.None) Then
                filePath = Path.Combine(filePath, GGlobal.GUII.MMessage.FindMessage(GGlobal.EMessageFile._GUIMessage, Me.subFolder))
            End If
            If (Me.application <> GPLApplication.ApplicationEnum.None) Then
                filePath = Path.Combine(filePath, UpgradeSupport.GGPLApplication_definst.GetApplicationShortcutName(Me.application))
            End If
            Return filePath + ".lnk"
        End Function
    End Structure

    Private Declare Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByVal dwItem1 As Integer, ByVal dwItem2 As Integer)
    ''' <summary>
    ''' Sent with SHCNF_IDLIST and both items zero. It tells the shell that associations changed, so
    ''' it redraws icons for the new links.
    ''' </summary>
    Private Const SHCNE_ASSOCCHANGED As Integer = &H8000000           'http://msdn.microsoft.com/en-us/library/ke7b12te.aspx
    Private Const SHCNF_IDLIST As Integer = &H0


    ''' <summary>
    ''' Returns True when the folder is absent. It returns False on the first file that cannot be
    ''' deleted, leaving later shortcuts and both folders in place.
    ''' </summary>
    Private Shared Function DeleteShortcuts(mainFolder As String) As Boolean
        If Not Directory.Exists(mainFolder) Then
            Return True
        End If
        Dim subFolder = IO.Path.Combine(mainFolder, GGlobal.GUII.MMessage.FindMessage(GGlobal.EMessageFile._GUIMessage, GDeclaration.EGUISubFolder.Tools))
        Dim shortcuts As New List(Of Shortcut)
        ' Both lists are used and bCreate is ignored, so every shortcut that either setup could
        ' have made is targeted. File.Delete does not throw for a missing file, so entries that
        ' were never created pass.
        shortcuts.AddRange(GetShortcutsExeCentral(GBasic.GGBasic.IsNewCashDesk))
        shortcuts.AddRange(GetShortcutsExeCashDesk(GBasic.GGBasic.IsNewCashDesk))
        For Each item In shortcuts
            Try
                File.Delete(item.GetShortcutFile(mainFolder))
            Catch ex As Exception
                Return False
            End Try
        Next


        ' The non-recursive deletes throw when a folder still holds files, and the error is
        ' discarded. Because both deletes share one Try, a Tools folder that stays blocks the
        ' attempt on the main folder.
        Try
            Directory.Delete(subFolder) 'works only if empty
            Directory.Delete(mainFolder)
        Catch ex As Exception

        End Try
        Return True
    End Function

    ''' <summary>
    ''' Article is created only for the old cash desk and Inventory only for the new one. KTReader
    ''' sits in Tools and runs from its own directory under the local path.
    ''' </summary>
    Private Shared Function GetShortcutsExeCentral(bNewCashDesk As Boolean) As Shortcut()
        Dim shortcuts() As Shortcut = {
         New Shortcut(GPLApplication.ApplicationEnum.GData, "GuiData"),
         New Shortcut(GPLApplication.ApplicationEnum.Accounts, "GuiAccount"),
         New Shortcut(GPLApplication.ApplicationEnum.ControlInterface, "GuiControlInterface"),
         New Shortcut(GPLApplication.ApplicationEnum.Article, "GuiGArticle", Not bNewCashDesk),
         New Shortcut(GPLApplication.ApplicationEnum.Invoicing, "GuiInvoicing"),
         New Shortcut(GPLApplication.ApplicationEnum.Export, "GuiGExport"),
         New Shortcut(GPLApplication.ApplicationEnum.Import, "GuiGImport"),
         New Shortcut(GPLApplication.ApplicationEnum.Data, "GuiDta"),
         New Shortcut(GPLApplication.ApplicationEnum.Inventory, "GuiInventory", bNewCashDesk),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.KTReader, "GuiKTReader", IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.GLocalPath, "GuiKTReader"), True)}
        Return shortcuts
    End Function
    ''' <summary>
    ''' AdjustSale reuses the GuiSale executable with the "adj" argument and gets its own link name.
    ''' Several entries are created only for the old cash desk, and CashDesk only for the new one.
    ''' </summary>
    Private Shared Function GetShortcutsExeCashDesk(bNewCashDesk As Boolean) As Shortcut()
        Dim shortcuts() As Shortcut = {
         New Shortcut(GPLApplication.ApplicationEnum.GClient, "GuiGClient"),
         New Shortcut(GPLApplication.ApplicationEnum.Admin, "GuiAdmin"),
         New Shortcut(GPLApplication.ApplicationEnum.Card, "GuiCard"),
         New Shortcut(GPLApplication.ApplicationEnum.Device, "GuiDevice"),
         New Shortcut(GPLApplication.ApplicationEnum.GRental, "GuiGRental", Not bNewCashDesk),
         New Shortcut(GPLApplication.ApplicationEnum.Sale, "GuiSale", Not bNewCashDesk),
         New Shortcut(GPLApplication.ApplicationEnum.AdjustSale, "GuiSale", Not bNewCashDesk, "adj"),
         New Shortcut(GPLApplication.ApplicationEnum.Transmission, "GuiTransmission"),
         New Shortcut(GPLApplication.ApplicationEnum.Stock, "GuiStock"),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.Printing, "GTskPrinting"),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.Rental, "GTskRental", Not bNewCashDesk),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.Information, "GuiInfo"),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.Photography, "GTskPhoto"),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.KTIntegration, "GuiKDReader"),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.TraceViewer, "GuiTraceViewer"),
         New Shortcut(GPLApplication.ApplicationEnum.CashDesk, "GuiCashDesk", bNewCashDesk),
         New Shortcut(GDeclaration.EGUISubFolder.Tools, GPLApplication.ApplicationEnum.CheckUpdate, "GuiCheckUpdate")
         }
        Return shortcuts
    End Function

    ''' <summary>
    ''' Returns False only when a folder cannot be created. Failures in MakeShortcut are ignored,
    ''' and the method still returns True.
    ''' </summary>
    Private Shared Function CreateShortcuts(mainFolder As String, bCentral As Boolean) As Boolean
        Dim subFolder = IO.Path.Combine(mainFolder, GGlobal.GUII.MMessage.FindMessage(GGlobal.EMessageFile._GUIMessage, GDeclaration.EGUISubFolder.Tools))
        Dim filePath = ""
        Try
            ' filePath tracks which folder was being created, so the warning reports the folder
            ' that failed.
            filePath = mainFolder
            Directory.CreateDirectory(filePath)
            filePath = subFolder
            Directory.CreateDirectory(subFolder)
        Catch ex As Exception
            UpgradeSupport.GBasicGBGlobal_definst.GB.Error.InitWithString(ex.Message, GBasic.GDeclaration.EErrorLevel._Warning, "GShortcut", System.Reflection.MethodBase.GetCurrentMethod.ToString, filePath, "", 0, "")
            Return False
        End Try

        ' Read once, so both lists use the same cash-desk choice.
        Dim bNewCashDesk As Boolean = IsNewCashDesk
        If bCentral Then
            Dim shortcuts = GetShortcutsExeCentral(bNewCashDesk)
            For Each item In shortcuts
                If item.bCreate Then
                    MakeShortcut(mainFolder, item)
                End If
            Next
        End If
        ' Cash-desk shortcuts are always made; central ones are added only when bCentral is set.
        Dim shortcuts2 = GetShortcutsExeCashDesk(bNewCashDesk)
        For Each item In shortcuts2
            If item.bCreate Then
                MakeShortcut(mainFolder, item)
            End If
        Next

        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, 0, 0)
        Return True
    End Function

    ''' <summary>
    ''' Returns True without creating anything when the target executable is missing, so absent
    ''' tools are skipped rather than reported. It returns False only when saving the link fails.
    ''' </summary>
    Private Shared Function MakeShortcut(Folder As String, item As Shortcut) As Boolean
        Using sl As New vbAccelerator.Components.Shell.ShellLink
            With sl
                If item.isExeTarget Then
                    .Target = Path.Combine(item.targetDir, item.target + ".exe")
                    .WorkingDirectory = item.targetDir
                    If Not File.Exists(.Target) Then
                        Return True
                    End If
                Else
                    .Target = item.target
                End If
                If item.application <> GPLApplication.ApplicationEnum.None Then
                    ' The icon file is named after the enum member. It is written from the
                    ' application's icon only when absent, so later runs reuse the existing file.
                    Dim iconFile = Path.Combine(Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Picture"), item.application.ToString) + ".ico"
                    If Not File.Exists(iconFile) Then
                        Using stream As IO.FileStream = File.OpenWrite(iconFile)
                            Using ico As Drawing.Icon = UpgradeSupport.GGPLApplication_definst.GetApplicationIcon(item.application)
                                ico.Save(stream)
                            End Using
                            stream.Flush()
                        End Using
                    End If
                    .IconPath = iconFile
                End If
                ' Only entries built with an opt value get arguments.
                If item.opt IsNot Nothing Then
                    .Arguments = item.opt
                End If
                Try
                    .Save(item.GetShortcutFile(Folder))
                Catch ex As Exception
                    Return False
                End Try
            End With
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Always returns True. Results of the folder deletions and of each icon deletion are
    ''' ignored. The Picture folder ships beside the library; without it GetFiles throws.
    ''' </summary>
    Public Shared Function DeleteAllShortcuts() As Boolean
        ' Both locations are named by the product and match the folders CreateAllShortcuts fills.
        Dim Folder = Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetDesktopDirectoryCommon(False), UpgradeSupport.GGPLApplication_definst.GetProductName)
        Dim subFolder = IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetProgramsCommon(False), UpgradeSupport.GGPLApplication_definst.GetProductName)
        DeleteShortcuts(Folder)
        DeleteShortcuts(subFolder)

        Dim PictureFolder = Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.G7Path, "Picture")
        Dim fileList() As String = Directory.GetFiles(PictureFolder, "Gui*.ico")
        For Each sFile In fileList
            Try
                ' Clearing attributes first lets read-only icons be deleted.
                File.SetAttributes(sFile, FileAttributes.Normal)
                File.Delete(sFile)
            Catch
            End Try
        Next
        Dim fileList2() As String = Directory.GetFiles(PictureFolder, "GTsk*.ico")
        For Each sFile In fileList2
            Try
                File.SetAttributes(sFile, FileAttributes.Normal)
                File.Delete(sFile)
            Catch
            End Try
        Next

        Return True
    End Function
    ''' <summary>
    ''' The Programs menu is attempted only after the desktop succeeds. A desktop failure returns
    ''' False with no Programs menu shortcuts made.
    ''' </summary>
    Public Shared Function CreateAllShortcuts() As Boolean
        Dim Folder = Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetDesktopDirectoryCommon(False), UpgradeSupport.GGPLApplication_definst.GetProductName)
        Dim subFolder = IO.Path.Combine(UpgradeSupport.GBasicGBGlobal_definst.GB.FSystem.SysSpecialFolder.GetProgramsCommon(False), UpgradeSupport.GGPLApplication_definst.GetProductName)

        Dim bCentral = IsCentral()
        Dim bDesktop = CreateShortcuts(Folder, bCentral)
        If Not bDesktop Then
            Return False
        Else
            Dim bStart = CreateShortcuts(subFolder, bCentral)
            If Not bStart Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' A missing registry key means central. A SetupType of exactly "Sale" (case-sensitive) means
    ''' not central. Any other value, including an absent value read as "", means central.
    ''' </summary>
    Private Shared Function IsCentral() As Boolean
        Using registredSetupTypeKey = Microsoft.Win32.Registry.Users.OpenSubKey(".Default\Software\IXNOREL\Installation")
            If registredSetupTypeKey Is Nothing Then
                Return True
            End If
            Return String.Compare(CStr(registredSetupTypeKey.GetValue("SetupType", "")), "Sale") <> 0
        End Using
    End Function

End Class
