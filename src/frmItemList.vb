' Lets the user pick one or more items from the list in an AskItemsParams object. Init must run
' before the form is shown: it applies the form settings, fills the list and sets any default
' selection. The filter box reloads the list on every edit. OK and Cancel store the outcome in
' selectedItems and set DialogResult. With AllowEmptyLine, an empty string sits at index 0 and is
' returned as Nothing.
Imports System.Windows.Forms
Imports GUI.GDeclaration

Friend Class frmItemList

  ''' <summary>
  ''' Empty until OK is clicked; the caller reads it after the form closes, and Cancel resets it to
  ''' an empty array.
  ''' </summary>
  Public selectedItems As Object() = New List(Of Object)().ToArray()
  Private _params As AskItemsParams

  Public Sub Init(ByVal params As AskItemsParams)
    _params = params
    ' Both dimensions must be positive, otherwise the designer size is kept.
    If params.Size.Height > 0 And params.Size.Width > 0 Then
      Me.Size = params.Size
    End If
    ' Both coordinates must be positive for manual placement; for example (0, 200) falls back to
    ' centering.
    If params.Location.X > 0 And params.Location.Y > 0 Then
      Me.StartPosition = FormStartPosition.Manual
      Me.SetDesktopLocation(params.Location.X, params.Location.Y)
    Else
      Me.StartPosition = FormStartPosition.CenterScreen
    End If
    Me.Text = params.FormTitle
    lblListTitle.Text = params.ListTitle
    If params.Icon Is Nothing Then
      Me.ShowIcon = False
    Else
      Me.Icon = params.Icon
    End If

    myListBox.SelectionMode = params.SelectionMode
    myListBox.Sorted = params.SortList
    lblListTitle.Visible = Not String.IsNullOrEmpty(params.ListTitle)

    txtFilter.Visible = params.ShowFilter

    LoadList()
    LoadMessage()

    If _params.SelectFirstItem Then
      myListBox.SelectedIndex = 0
    Else
      If Not params.DefaultSelectedItems Is Nothing AndAlso params.DefaultSelectedItems.Count > 0 Then
        For Each item In params.DefaultSelectedItems
          ' A Nothing entry stands for the empty line at index 0.
          If item Is Nothing And _params.AllowEmptyLine Then
            myListBox.SelectedIndex = 0
          Else
            myListBox.SelectedItems.Add(item)
          End If
        Next
      End If
    End If
  End Sub

  Private Sub LoadList()
    myListBox.Items.Clear()
    If _params.AllowEmptyLine Then
      myListBox.Items.Add(String.Empty)
    End If
    If Not (_params.List Is Nothing) Then
      ' Each item's ToString is tested as a case-insensitive substring against the trimmed filter
      ' text.
      If txtFilter.Text.Trim <> "" Then
        For Each item In _params.List
          If item.ToString.ToUpper.Contains(txtFilter.Text.ToUpper.Trim) Then
            myListBox.Items.Add(item)
          End If
        Next
      Else
        For Each item In _params.List
          myListBox.Items.Add(item)
        Next
      End If
    End If
    ' Reloading clears the selection, so OK stays disabled until the user selects again.
    UpdateContext()
  End Sub

  Private Sub UpdateContext()
    cmdOK.Enabled = (myListBox.SelectedItems.Count > 0)
  End Sub

  Private Sub LoadMessage()
    Dim MyTranslator As GTranslator = GGlobal.GUII.Translator

    cmdOK.Text = MyTranslator.GetGlobalMessage(EGGUIDglobalMessages.EGUOK)
    cmdCancel.Text = MyTranslator.GetGlobalMessage(EGGUIDglobalMessages.EGUCancel)
  End Sub

  Private Sub myListBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles myListBox.DoubleClick
    ' Double-click confirms only in single-selection mode.
    If myListBox.SelectionMode = SelectionMode.One And cmdOK.Enabled Then
      cmdOK.PerformClick()
    End If
  End Sub

  Private Sub list_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles myListBox.SelectedIndexChanged
    UpdateContext()
  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    selectedItems = New List(Of Object)().ToArray()
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    Dim value As New List(Of Object)
    For Each selecteditem In myListBox.SelectedItems
      ' The empty line at index 0 is returned as Nothing rather than an empty string.
      If _params.AllowEmptyLine AndAlso myListBox.Items.IndexOf(selecteditem) = 0 Then
        value.Add(Nothing)
      Else
        value.Add(selecteditem)
      End If
    Next
    selectedItems = value.ToArray

    Me.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub

  Private Sub txtFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFilter.TextChanged
    LoadList()
  End Sub

End Class
