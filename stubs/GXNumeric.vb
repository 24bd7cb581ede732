' Stand-in for the maker's GXNumeric control: a text box that takes a number only.
Namespace GXNumeric

    Public Class GNumeric
        Inherits TextBox
        Implements ComponentModel.ISupportInitialize

        ''' <summary> Format of the number shown when the control loses the focus. </summary>
        Public ViewFormat As String = ""
        Public Negative As Boolean
        Public GAllowEmpty As Boolean

        Public Sub New()
            TextAlign = HorizontalAlignment.Right
        End Sub

        Public Property GEnabled() As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Property FontSize() As Short
            Get
                Return CShort(Font.Size)
            End Get
            Set(ByVal value As Short)
                Font = New Font(Font.FontFamily, value, Font.Style)
            End Set
        End Property

        ''' <summary> Only digits, the decimal separator and, when Negative, a minus sign go in. </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            Dim sep As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) _
                OrElse (e.KeyChar.ToString() = sep AndAlso Not Text.Contains(sep)) _
                OrElse (Negative AndAlso e.KeyChar = "-"c AndAlso SelectionStart = 0))
            MyBase.OnKeyPress(e)
        End Sub

        ''' <summary> An empty text becomes 0 unless GAllowEmpty; a number is shown in ViewFormat. </summary>
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            Dim d As Double
            If Text = "" AndAlso Not GAllowEmpty Then
                Text = "0"
            ElseIf Double.TryParse(Text, d) AndAlso ViewFormat <> "" Then
                Text = d.ToString(ViewFormat)
            End If
            MyBase.OnLeave(e)
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
