''' <summary>
''' Holds one formula's report name, either a positional index or a name, and its value text, and
''' builds a lookup key from them.
''' </summary>
Friend Class Formula
    Public Report As String
    Public index As Integer
    Public name As String
    Public value As String

    Public Sub New()

    End Sub
    Public Sub New(ReportName As String, rank As Integer, FormulaValue As String)
        Me.Report = ReportName
        Me.index = rank
        Me.name = String.Empty
        Me.value = FormulaValue
    End Sub
    Public Sub New(ReportName As String, FormulaName As String, FormulaValue As String)
        Me.Report = ReportName
        Me.index = -1
        Me.name = FormulaName
        Me.value = FormulaValue
    End Sub
    ''' <summary>
    ''' An index above zero gives the report plus the number, as report "R" with index 3 gives "R3".
    ''' Otherwise the name is used, as report "A" with name "Total" gives "ATotal".
    ''' </summary>
    Public ReadOnly Property GetKey As String
        Get
            If index > 0 Then
                Return Report + index.ToString()
            Else
                Return Report + name
            End If
        End Get
    End Property
End Class
