Option Strict Off
Option Explicit On

Public Class GExclusiveCheckList

    ' True while MakeExclusive unchecks the other items: the ItemCheck each of those unchecks
    ' raises again is let through.
    Private bUnchecking As Boolean

    ''' <summary>
    ''' For an ItemCheck handler: checking an item unchecks all the others, and unchecking the
    ''' checked item is refused, so once an item is checked one always stays checked.
    ''' </summary>
    Public Sub MakeExclusive(ByRef LstBox As CheckedListBox, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs)
        Dim I As Short
        If bUnchecking Then Exit Sub

        'Teste si c'est la dernière case cochée
        If eventArgs.Index < LstBox.Items.Count Then

            If eventArgs.CurrentValue = System.Windows.Forms.CheckState.Checked Then
                'Case déjà cochée
                eventArgs.NewValue = System.Windows.Forms.CheckState.Checked
                Exit Sub
            End If

            bUnchecking = True
            For I = 0 To LstBox.Items.Count - 1
                'Décoche les autres cases
                If I <> eventArgs.Index And LstBox.GetItemChecked(I) Then
                    LstBox.SetItemChecked(I, False)
                End If
            Next I
            bUnchecking = False
        End If
    End Sub

    ''' <summary>
    ''' Same as MakeExclusive, but unchecking is allowed, so the list may end with no item checked.
    ''' </summary>
    Public Sub MakeExclusiveNotMandatory(ByRef LstBox As CheckedListBox, ByVal eventArgs As System.Windows.Forms.ItemCheckEventArgs)
        Dim I As Short

        'Teste si c'est la dernière case cochée
        If eventArgs.Index < LstBox.Items.Count Then

            For I = 0 To LstBox.Items.Count - 1
                'Décoche les autres cases
                If I <> eventArgs.Index And LstBox.GetItemChecked(I) Then
                    LstBox.SetItemChecked(I, False)
                End If
            Next I
        End If

    End Sub

    ''' <summary>
    ''' Returns the index of the first checked item, or -1 when none is checked or the list is
    ''' empty.
    ''' </summary>
    Public Function FindSelectedItem(ByRef LstBox As CheckedListBox) As Short
        Dim I As Short

        For I = 0 To LstBox.Items.Count - 1
            If LstBox.GetItemChecked(I) Then
                FindSelectedItem = I
                Exit Function
            End If
        Next I

        Return -1

    End Function

End Class
