Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Module GGlobal


    ''' <summary>
    ''' Shared message source used by the GUI helpers for their localized texts.
    ''' </summary>
    Public GlobMMessage As New GBasic.GMMessage
    Public Config As New GBasic.GConfig
    Public InitOK As Boolean
    Public GUII As GGUI
    Public callingExeName As String

    ''' <summary>
    ''' Message domains of the GUI catalogue that are read outside GDeclaration.EGUIDomain.
    ''' </summary>
    Public Enum EMessageFile As Integer
        _GUIMessage = EGUIDomain.EGUIDSubFolder
    End Enum


End Module
