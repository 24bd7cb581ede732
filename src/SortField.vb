''' <summary>
''' Holds one sort key: table name, field name and an ascending flag.
''' </summary>
Friend Class SortField
    Public table As String
    Public field As String
    Public ascend As Boolean
    Public Sub New()

    End Sub
    Public Sub New(ByVal TableName As String, ByVal FieldName As String, ByVal AscendingOrder As Boolean)
        table = TableName
        field = FieldName
        ascend = AscendingOrder
    End Sub
End Class
