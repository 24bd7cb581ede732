' Stand-in for Microsoft.VisualBasic.Compatibility (VB6), which Mono does not have: only VB6.Format.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        ''' <summary>
        ''' Formats like VB6: a string style of "@" placeholders fills them from the right, or from
        ''' the left after "!", with spaces for missing characters. Any other style formats a
        ''' number, or a text that reads as one, through Strings.Format; other text is kept as it is.
        ''' </summary>
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Style Is Nothing OrElse Not Style.Contains("@") Then
                If TypeOf Expression Is String Then
                    If Not IsNumeric(Expression) Then Return CStr(Expression)
                    Expression = CDbl(Expression)
                End If
                Return Strings.Format(Expression, Style)
            End If
            Dim s As String = CStr(Expression)
            Dim leftToRight As Boolean = Style.StartsWith("!")
            If leftToRight Then Style = Style.Substring(1)
            Dim places As Integer = Style.Length - Style.Replace("@", "").Length
            If s.Length < places Then
                s = If(leftToRight, s.PadRight(places), s.PadLeft(places))
            End If
            Dim result As New Text.StringBuilder
            Dim pos As Integer = 0
            For Each c As Char In Style
                If c = "@"c Then
                    result.Append(s(pos))
                    pos += 1
                Else
                    result.Append(c)
                End If
            Next
            ' Characters beyond the placeholders are kept at the end, as VB6 does.
            Return result.ToString() & s.Substring(pos)
        End Function
    End Module

End Namespace
