' Stand-in for the Jet OLE DB provider: opens the Data Source as an SQLite file and runs the SQL
' on it unchanged. It checks no workgroup, user or password.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Friend Db As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim builder As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Db = New SqliteConnection("Data Source=" & CStr(builder("Data Source")).Replace("\", "/"))
        End Sub

        Public Sub Open()
            Db.Open()
        End Sub

        Public Sub Close()
            Db.Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private Adapter As SqliteDataAdapter

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Adapter = New SqliteDataAdapter(sql, connection.Db)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Fill = Adapter.Fill(dataSet, srcTable)
            Adapter.SelectCommand.Dispose()
        End Function
    End Class
End Namespace
