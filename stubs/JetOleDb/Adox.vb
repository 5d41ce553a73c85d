' Stand-in for the ADOX.Catalog COM class, which CreateObject("ADOX.Catalog") finds by its full
' name: Create makes the empty database file, as SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace ADOX

    Public Class Catalog
        ''' <summary>
        ''' 64 KiB pages give the file the size of a Jet database once its three tables are in,
        ''' which DatenbankInit checks.
        ''' </summary>
        Public Sub Create(ByVal connectionString As String)
            Using db As New SqliteConnection("Data Source=" & System.Data.OleDb.OleDbConnection.DataSource(connectionString))
                db.Open()
                Using cmd As SqliteCommand = db.CreateCommand()
                    cmd.CommandText = "PRAGMA page_size = 65536; VACUUM"
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
