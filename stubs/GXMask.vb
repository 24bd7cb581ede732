' Stand-in for the maker's GXMask control: a masked text box on Windows Forms' MaskedTextBox.
Namespace GXMask

    Public Class GMask
        Inherits MaskedTextBox
        Implements ComponentModel.ISupportInitialize

        ''' <summary> Raised whenever the text changes. </summary>
        Public Event Change As EventHandler

        Public Sub New()
            PromptChar = " "c
            PromptInclude = True
        End Sub

        Public Property PromptInclude() As Boolean
            Get
                Return TextMaskFormat = MaskFormat.IncludePromptAndLiterals
            End Get
            Set(ByVal value As Boolean)
                TextMaskFormat = If(value, MaskFormat.IncludePromptAndLiterals, MaskFormat.IncludeLiterals)
            End Set
        End Property

        ''' <summary> False makes the control read-only. </summary>
        Public Property GEnabled() As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        ''' <summary> False turns typed letters into capitals. </summary>
        Public UpperLower As Boolean = True

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not UpperLower Then e.KeyChar = Char.ToUpper(e.KeyChar)
            MyBase.OnKeyPress(e)
        End Sub

        Public Property FontSize() As Short
            Get
                Return CShort(Font.Size)
            End Get
            Set(ByVal value As Short)
                Font = New Font(Font.FontFamily, value, Font.Style)
            End Set
        End Property

        Public Property FontBold() As Boolean
            Get
                Return Font.Bold
            End Get
            Set(ByVal value As Boolean)
                Font = New Font(Font, If(value, Font.Style Or FontStyle.Bold, Font.Style And Not FontStyle.Bold))
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent Change(Me, e)
        End Sub

        Public Sub BeginInit() Implements ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
