' Declares the Integer-backed enumerations that the GUI library shares: month and weekday numbers,
' button results, message-box kinds, message domains, global message codes, date-part labels and
' link edition flags. The translator class pairs an EGUIDomain value with a code from one of the
' other enums and passes both to GlobMMessage.FindMessage. The numbers, not the names, therefore
' select the stored text, and renumbering a member changes which message it fetches. The module
' holds no state and no methods.
Imports System.Windows.Forms
Imports System.DateTime

Imports GBasic
Imports GPLApplication
Imports GXNumeric.GXNumeric
Imports System.Runtime.CompilerServices
Imports System.Drawing.Imaging
Imports System.Net.Mail


Public Module GDeclaration

    ''' <summary>
    ''' Numbered 1 to 12 to match DateTime.Month, so a month number casts directly. GetMonthLabel
    ''' and GetMonthShortLabel look these codes up in domains 15 and 18.
    ''' </summary>
    Public Enum EGUIMonthLabel As Integer
        EGUIMLJanuary = 1
        EGUIMLFebruary = 2
        EGUIMLMarch = 3
        EGUIMLApril = 4
        EGUIMLMay = 5
        EGUIMLJune = 6
        EGUIMLJuly = 7
        EGUIMLAugust = 8
        EGUIMLSeptember = 9
        EGUIMLOctober = 10
        EGUIMLNovember = 11
        EGUIMLDecember = 12
    End Enum

    ''' <summary>
    ''' Monday is 1 and Sunday is 7, unlike System.DayOfWeek where Sunday is 0 and Saturday is 6. A
    ''' DayOfWeek value therefore needs remapping, with Sunday going from 0 to 7, before it is used
    ''' here.
    ''' </summary>
    Public Enum EGUIDaylabel As Integer
        EGUIEDLMonday = 1
        EGUIEDLTuesday = 2
        EGUIEDLWednesday = 3
        EGUIEDLThursday = 4
        EGUIEDLFriday = 5
        EGUIEDLSaturday = 6
        EGUIEDLSunday = 7
    End Enum

    Public Enum EButtonOutput As Integer
        EBONone = 0
        EBOOk = 1
        EBOAllOk = 2
    End Enum

    '*=============================*
    '	Type de message
    '*=============================*
    Public Enum ETypeMessageBox As Integer
        ETMBDelete = 0
        ETMBNoImplemented = 1
        ETMBExit = 2
        ETMBCancel = 3
    End Enum

    ''' <summary>
    ''' Each value names a message domain and is passed as the first argument of FindMessage; for
    ''' example, GetDateTimeLabelPlural uses 20 with an EGUIDateTimeLabel code. The values are
    ''' explicit and not contiguous: no member has 10.
    ''' </summary>
    Public Enum EGUIDomain As Integer
        EGUIDMessageBox = 0
        EGUIDErrorMessage = 1
        EGUIDDeleteList = 2
        EGUIDCalculate = 3
        EGUIDPassword = 4
        EGUIDError = 5
        EGUIDChangePassword = 6
        EGUIDfrmSplash = 7
        EGUIDfrmAbout = 8
        EGUIDSubFolder = 9
        EGUIDfrmPrintList = 11
        EGUIDfrmInputComment = 12
        EGUIDfrmConfirm = 13
        EGUIDglobalMessages = 14
        EGUIDMonthLabel = 15
        EGUIDDayLabel = 16
        EGUIDDayShortLabel = 17
        EGUIDMonthShortLabel = 18
        EGUIDDateTimeLabel = 19
        EGUIDDateTimeLabelPlural = 20
        EGUIDfrmDay = 21
        EGUIDfrmDate = 22
        EGUIDfrmPeriod = 23
        EGUIDfrmInteger = 24
        EGUIDfrmAmount = 25
        EGUIDfrmReportViewer = 26
        EGUIDLinkEditionMode = 27
        EGUIDfrmMailMessage = 28
    End Enum

    Public Enum EGUIObjectProperty As Integer
        EGUIOPValue = 1
        EGUIOPSupportLabel = 6
    End Enum

    Public Enum EGUISubFolder
        None = 0
        Tools = 2
    End Enum

    '*=============================*
    '   Global Messages in GUI
    '*=============================*
    Public Enum EGGUIDglobalMessages As Integer
        ''' <summary>
        ''' Looked up through GetGlobalMessage in domain 14. Numbering starts at 1, so 0 has no
        ''' member.
        ''' </summary>
        EGUYes = 1
        EGUNo = 2
        EGUFiltered = 3
        EGUCancel = 4
        EGUOK = 5
        EGUClose = 6
        EGUQuit = 7
        EGUPrint = 8
        EGUCode = 9
        EGULabel = 10
        EGUDelete = 11
        EGUNew = 12
        EGUCreateFrom = 13
        EGUOpen = 14
        EGUHelp = 15
        EGUAdd = 16
        EGUBrowse = 17
        EGUList = 18
        EGUClear = 19
        EGUStartDate = 20
        EGUEndDate = 21
        EGUSend = 22
        EGUNetwork = 23
        EGUModem = 24
        EGUNetworkModem = 25
        EGUFloppyDisk = 26
        EGULocal = 27
        EGUConfirm = 28
        EGUAbandon = 29
        EGURetry = 30
        EGUApply = 31
        EGUTaskInProgress = 32
        EGUSave = 33
        EGUSaveAs = 34
        EGUDisplay = 35
        EGUPath = 36
        EGUDate = 37
        EGUIdentification = 38
        EGUObjectList = 39
        EGUEditionDate = 40
        EGUApplyFilter = 41
        EGURemoveFilter = 42
        EGUSelectionCriteria = 43
        EGUFeatures = 44
        EGUStart = 45
        EGUEnd = 46
        EGUSearch = 47
        EGUType = 48
        EGUValue = 49
        EGUTitleConfig = 50
        EGUPicMask = 51
        EGUCompanyCode = 52
        EGUColCode = 53
        EGUColCompanyCode = 54
        EGUDates = 55
        EGURefresh = 56
        EGUColon = 57
        EGUModify = 58
        EGUNotOwner = 59
        EGUReadOnly = 60
        EGUColLabel = 61
        EGUSucceeded = 62
        EGUFailed = 63
        EGUEditionMode = 64
        EGUObjectAlreadyExist = 65
        EGUTaskStopped = 66
        EGUTaskSucceeded = 67
        EGUTaskFailed = 68
        EGUTaskUncompleted = 69
        EGUTaskCanceled = 70
        EGUTaskFinished = 71
        EGUNewValue = 72
        EGUOldValue = 73
        EGUPrintingFailed = 74
        '!!! Ne pas dépasser EGUIDglobalMessages à 999  !!!
        '!!!   Il reste 8 bits que l on récupère          !!!
        '!!! pour stocker sur 4 byte un code domain code msg!!!
    End Enum

    '*=============================*
    '   Global Date Time Label
    '*=============================*
    Public Enum EGUIDateTimeLabel As Integer
        ''' <summary>
        ''' Shared by GetDateTimeLabel (domain 19) and GetDateTimeLabelPlural (domain 20), so one
        ''' code selects a singular text and a plural text from two domains.
        ''' </summary>
        EGUIDTLYear = 1
        EGUIDTLTreeMonth = 2
        EGUIDTLMonth = 3
        EGUIDTLWeek = 4
        EGUIDTLDay = 5
        EGUIDTLHour = 6
        EGUIDTLMinute = 7
        EGUIDTLSecond = 8
    End Enum
    '!!! Ne pas dépasser DateTimeLabel à 99  !!!

    <Flags()> _
    Public Enum ELinkEditionMode
        ''' <summary>
        ''' Powers of two, so modes can be combined with Or; for example, AddNewAndUpdateOld Or
        ''' AddNewAndPreserveOld gives 6. There is no zero member, so an unset value has no name.
        ''' </summary>
        ClearOldAndAddNew = 1
        AddNewAndUpdateOld = 2
        AddNewAndPreserveOld = 4
    End Enum

End Module
