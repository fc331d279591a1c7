' Stand-in for Jet's OLE DB provider (System.Data.OleDb with microsoft.jet.oledb.4.0), which Mono does not
' implement, as the table editor (004's frmpartab) uses it: a connection to the file that the connection
' string's data source names (an SQLite file of this stand-in), an adapter that fills a table with a select's
' rows, and a command builder that writes the table's changes back. Jet knows a row by its table's key; here
' by SQLite's rowid, which the adapter selects first and hides from the grid. Values are written as the DAO
' stand-in stores them (dates as sortable text, True as -1).
Imports System.Data
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace DAO.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(connectionString As String)
            Sqlite = New SqliteConnection("Data Source=" & JetFile.LocalPath(CStr(New DbConnectionStringBuilder() With {.ConnectionString = connectionString}("data source"))) & ";Version=3;Default Timeout=30;Enlist=False")
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Friend ReadOnly Sqlite As SqliteDataAdapter

        Public Sub New(selectCommandText As String, connection As OleDbConnection)
            Sqlite = New SqliteDataAdapter(Regex.Replace(selectCommandText, "^\s*select\s", "select rowid, ", RegexOptions.IgnoreCase), connection.Sqlite)
        End Sub

        Public Function Fill(dataTable As DataTable) As Integer
            Fill = Sqlite.Fill(dataTable)
            dataTable.Columns("rowid").ColumnMapping = MappingType.Hidden
        End Function

        Public Function Update(dataTable As DataTable) As Integer
            Return Sqlite.Update(dataTable)
        End Function

        ''' <summary>Before a row is written, after the command builder made its command.</summary>
        Friend Sub AvantEcriture(sender As Object, e As RowUpdatingEventArgs)
            For Each p As SqliteParameter In e.Command.Parameters
                Dim v = JetSql.ToStore(p.Value)
                If TypeOf v Is String Then p.DbType = DbType.String
                If TypeOf v Is Long Then p.DbType = DbType.Int64
                p.Value = v
            Next
        End Sub
    End Class

    Public Class OleDbCommandBuilder
        Public Sub New(adapter As OleDbDataAdapter)
            ' A row is found by its rowid alone, as Jet finds it by its key.
            Dim builder As New SqliteCommandBuilder(adapter.Sqlite) With {.ConflictOption = ConflictOption.OverwriteChanges}
            AddHandler adapter.Sqlite.RowUpdating, AddressOf adapter.AvantEcriture
        End Sub
    End Class
End Namespace
