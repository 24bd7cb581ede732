' Binds a ListBox to the rows an ODBC query returns, showing one column and using another as each
' item's value. The query and DSN are kept so Refresh can rerun the query and rebind a fresh
' table.
Option Strict Off
Option Explicit On


Imports System.Data.Odbc

Public Class GDBList
    'Class private
    Private dt As DataTable
    Private query As String
    Private dsnName As String
    Private list As System.Windows.Forms.ListBox


    'Class public
    Public Sub New(ByVal lst As ListBox, ByVal DSN As String, ByVal req As String, ByVal ListField As String, ByVal BoundColumn As String)

        list = lst
        query = req
        dsnName = DSN

        Call FillDataTable()

        With list
            .DataSource = dt
            .DisplayMember = ListField
            .ValueMember = BoundColumn
        End With

    End Sub
    'Procédure de rafraichissement
    Public Sub Refresh()

        Call FillDataTable()

        list.DataSource = dt

    End Sub

    Private Sub FillDataTable()

        Dim adapter As OdbcDataAdapter

        ' Builds the connection from the DSN name plus the credentials held in GB at call time.
        adapter = New OdbcDataAdapter(query, "DSN=" & dsnName & ";UID=" & GB.UserName & ";PWD=" & GB.Password)

        dt = New DataTable
        Try
            adapter.Fill(dt)
        Finally
            adapter.Dispose()
        End Try

    End Sub


End Class
