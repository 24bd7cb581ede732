''' <summary>
''' Settings of GGUI.AskItems. A Size or Location left empty keeps the form's own size and centres
''' it on the screen.
''' </summary>
Public Class AskItemsParams
    Public List As System.Collections.IList
    Public DefaultSelectedItems As System.Collections.IList
    Public FormTitle As String = ""
    Public ListTitle As String = ""
    Public SelectionMode As SelectionMode = SelectionMode.One
    Public ShowFilter As Boolean
    Public SortList As Boolean
    Public Icon As System.Drawing.Icon
    Public Size As System.Drawing.Size
    Public Location As System.Drawing.Point
    Public SelectFirstItem As Boolean
    Public AllowEmptyLine As Boolean
End Class
