Imports System.Windows.Forms

''' <summary>
''' Thin wrappers over GlobMMessage.FindMessage. Each method pairs one fixed EGUIDomain value with a
''' code from that domain's enum, so a code only has meaning together with its domain.
''' </summary>
Public Class GTranslator

    '*-----------------------------------------------------------------------*
    '* Function   : GetGlobalMessage
    '* Purpose    : Get message for global string
    '* Parameters : Code of the globalmessage
    '* Returns    : The global message
    '*-----------------------------------------------------------------------*
    Function GetGlobalMessage(ByVal Code As EGGUIDglobalMessages) As String
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDglobalMessages, Code)
    End Function

    '*-----------------------------------------------------------------------*
    '* Function   : GetDateTimeLabel
    '* Purpose    : Get message for GUI date parts labels
    '* Parameters : Code of the date time label
    '* Returns    : The date time label
    '*-----------------------------------------------------------------------*
    Function GetDateTimeLabel(ByVal Code As EGUIDateTimeLabel) As String
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDDateTimeLabel, Code)
    End Function

    '*-----------------------------------------------------------------------*
    '* Function   : GetDateTimeLabelPlural
    '* Purpose    : Get message for GUI date parts labels plural
    '* Parameters : Code of the date time label
    '* Returns    : The date time label plural
    '*-----------------------------------------------------------------------*
    Function GetDateTimeLabelPlural(ByVal Code As EGUIDateTimeLabel) As String
        ' The plural labels use their own domain but the same EGUIDateTimeLabel codes as the
        ' singular ones, so both domains must hold an entry for each code.
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDDateTimeLabelPlural, Code)
    End Function

    '*-----------------------------------------------------------------------*
    '* Function   : GetMonthLabel
    '* Purpose    : Get message for GUI months labels
    '*-----------------------------------------------------------------------*
    Function GetMonthLabel(ByVal Month_Renamed As EGUIMonthLabel) As String
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDMonthLabel, Month_Renamed)
    End Function

    '*-----------------------------------------------------------------------*
    '* Function   : GetDayLabel
    '* Purpose    : Get message for GUI day labels
    '*-----------------------------------------------------------------------*
    Function GetDayLabel(ByVal Day_Renamed As EGUIDaylabel) As String
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDDayLabel, Day_Renamed)
    End Function

    '*-----------------------------------------------------------------------*
    '* Function   : GetMonthShortLabel
    '* Purpose    : Get message for GUI shortened months labels
    '*-----------------------------------------------------------------------*
    Function GetMonthShortLabel(ByVal Month_Renamed As EGUIMonthLabel) As String
        ' Takes the same month codes as GetMonthLabel (1 to 12) but looks them up in the
        ' short-label domain.
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDMonthShortLabel, Month_Renamed)
    End Function


    '*-----------------------------------------------------------------------*
    '* Function   : GetDayShortLabel
    '* Purpose    : Get message for GUI shortened day labels
    '*-----------------------------------------------------------------------*
    Function GetDayShortLabel(ByVal Day_Renamed As EGUIDaylabel) As String
        Return GlobMMessage.FindMessage(EGUIDomain.EGUIDDayShortLabel, Day_Renamed)
    End Function

    '*-----------------------------------------------------------------------*
    '* Function   : GetCleanMessage
    '* Purpose    : Trim the message and returns the label
    '*-----------------------------------------------------------------------*
    Function GetCleanMessage(ByVal Message As String) As String
        Dim i As Integer
        Dim Label As String
        Label = ""
        ' An empty message gives an empty label. Nothing also takes this path, because VB compares
        ' Nothing as equal to "".
        If Message <> "" Then
            Label = Trim(Message)
            ' Only the first "&" is removed, since it marks the keyboard access key. InStr is
            ' 1-based and returns 0 when there is no match. For example, "&Save:" becomes "Save".
            i = InStr(Label, "&")
            If i Then
                Label = Left(Label, i - 1) & Mid(Label, i + 1)
            End If
            ' Only one trailing colon is removed. The final Trim then drops any space left before
            ' it, so " Code :" becomes "Code".
            If Right(Label, 1) = ":" Then
                Label = Left(Label, Len(Label) - 1)
            End If
        End If
        GetCleanMessage = Trim(Label)
    End Function


End Class
