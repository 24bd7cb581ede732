' Lists the dated history folders of one caller and lets the user view or delete the log file in
' each. Loading translates the captions, collects the subfolders under the caller's History
' directory and fills the list. Selecting an entry keeps that folder's log path in currentFile,
' but only if the file is accessible. Show or a double-click reads the file into the text box, and
' Delete removes the whole folder after confirmation. UpdateContext sets the buttons from
' currentFile and the selection after each change.
Imports System.IO
Imports GBasic
Imports GDeclaration
Imports System.Data.OleDb
Public Class frmLogViewer
  'request
  Public Caller As String
  ''' <summary>
  ''' Used as the window caption and as the title of the delete confirmation box.
  ''' </summary>
  Public Title As String
  ''' <summary>
  ''' Optional; the form's icon is replaced only when this is not Nothing.
  ''' </summary>
  Public ic As Icon = Nothing

  'local variables
  Private currentFile As String

#Region "Form"
  'Load Form : load date list
  Private Sub frmLogViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    currentFile = String.Empty
    ' translate message
    LoadMessage()
    'load lstdate
    Loadlstdate()
    'update context
    UpdateContext()
  End Sub

  Private Sub LoadMessage()
    'Load Caption
    With GGlobal.GUII.Translator
      cmdClose.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUClose)
      cmdShow.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUDisplay)
      cmdReset.Text = .GetGlobalMessage(EGGUIDglobalMessages.EGUDelete)
    End With
    Me.Text = Title
    If Not ic Is Nothing Then Me.Icon = ic
  End Sub

  Private Sub Loadlstdate()
    Dim subDirName As String = ""
    Dim dir As New GBasic.GDirectory
    lstDate.Items.Clear()
    Dim bResult As Boolean
    Dim item As GBasic.GItem
    Dim strItem As String
    Dim li As New List(Of String)
    dir.Root = GB.GPath & "\History\" & Caller
    ' Names are collected first so the list can be shown in the reverse of the enumeration order.
    bResult = dir.FindFirstSubDirectoryWithoutPath(subDirName)
    While bResult
      li.Add(subDirName)
      bResult = dir.FindNextSubDirectoryWithoutPath(subDirName)
    End While
    li.Reverse()
    For Each subDirName In li
      strItem = formatDateFromDirName(subDirName)
      ' Folders whose names fail formatting are left out of the list.
      If Not String.IsNullOrEmpty(strItem) Then
        item = New GBasic.GItem
        item.Code = subDirName
        item.Label = strItem
        lstDate.Items.Add(item)
      End If
    Next
  End Sub

  Private Function formatDateFromDirName(ByVal DirName As String) As String
    ' Expects exactly 14 characters and reads year, month, day, hour and minute from the first 12;
    ' the last two are not read. Only the digits are checked here, and the value ranges are left
    ' to the DateTime constructor.
    If DirName.Length <> 14 Then
      Return String.Empty
    End If
    Dim intYear, intMonth, intDay, intHour, intMinute As Integer
    If Int32.TryParse(DirName.Substring(0, 4), intYear) = False Then
      Return String.Empty
    End If
    If Int32.TryParse(DirName.Substring(4, 2), intMonth) = False Then
      Return String.Empty
    End If
    If Int32.TryParse(DirName.Substring(6, 2), intDay) = False Then
      Return String.Empty
    End If
    If Int32.TryParse(DirName.Substring(8, 2), intHour) = False Then
      Return String.Empty
    End If
    If Int32.TryParse(DirName.Substring(10, 2), intMinute) = False Then
      Return String.Empty
    End If
    Dim dt As New DateTime(intYear, intMonth, intDay, intHour, intMinute, 0)
    ' "G" gives the current culture's short date plus long time, with seconds always zero.
    Return dt.ToString("G")
  End Function


  Private Sub UpdateContext()
    ' Show needs an accessible file, while Delete only needs a selection.
    cmdShow.Enabled = Not String.IsNullOrEmpty(currentFile)
    cmdReset.Enabled = lstDate.SelectedIndex <> -1
  End Sub

#End Region

#Region "lstDate"
  Private Sub lstDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDate.DoubleClick
    DisplayText()
  End Sub

#End Region

#Region "Button and Menu"


  Private Sub lstDate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDate.SelectedIndexChanged
    If lstDate.SelectedIndex <> -1 Then
      Dim item As GItem
      item = lstDate.SelectedItem
      Dim filename As String
      filename = GB.GPath & "\History\" & Caller & "\"
      filename &= item.Code & "\log.txt"
      Dim f As New GBasicFile
      f.Path = filename
      Dim bResult As Boolean
      bResult = False
      ' The path is kept only when the file is accessible, so Show stays disabled for folders
      ' without a readable log.
      If f.IsAccessible(bResult) Then
        currentFile = filename
      Else
        currentFile = String.Empty
      End If
      ' Clears text left over from the previous selection.
      txtLog.Text = String.Empty
      UpdateContext()
    End If
  End Sub

  Private Sub DisplayText()
    If Not String.IsNullOrEmpty(currentFile) Then
      ' Read errors are swallowed, leaving the text box empty.
      Try
        Me.txtLog.Text = My.Computer.FileSystem.ReadAllText(currentFile)
      Catch ex As Exception

      End Try
    End If
  End Sub
  Private Sub cmdShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShow.Click
    DisplayText()
  End Sub

  Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
    Me.Close()
  End Sub

  Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
    If lstDate.SelectedIndex <> -1 Then
      Dim selIndex As Integer = lstDate.SelectedIndex
      ' Deletion also needs an accessible log, so an enabled Delete button does nothing for a
      ' folder without one.
      If Not String.IsNullOrEmpty(currentFile) Then
        Dim item As GItem
        item = lstDate.SelectedItem
        If MsgBox(GGlobal.GUII.Translator.GetGlobalMessage(EGGUIDglobalMessages.EGUClear) & " " & item.Label, MsgBoxStyle.Question + MsgBoxStyle.OkCancel, Me.Title) = MsgBoxResult.Ok Then
          My.Computer.FileSystem.DeleteDirectory(GB.GPath & "\History\" & Caller & "\" & item.Code, FileIO.DeleteDirectoryOption.DeleteAllContents)
        Else
          Exit Sub
        End If
        ' update GUI
        lstDate.Items.RemoveAt(selIndex)
        ' The change handler ignores index -1, so the state is reset by hand below.
        lstDate.SelectedIndex = -1
        txtLog.Text = String.Empty
        currentFile = String.Empty
        UpdateContext()
      End If
    End If
  End Sub

#End Region




End Class
