' Stand-in for ADOX (ADO Extensions; COM is not available) over SQLite through Mono.Data.Sqlite:
' Catalog.Create makes an empty database, a SQLite file under the name given.
Imports Mono.Data.Sqlite

Namespace Global.ADOX

    Public Class Catalog
        ' Like Jet, fails when the file already exists.
        Public Sub Create(ByVal connectionString As String)
            Dim path = ADODB.Jet.DataSource(connectionString)
            If IO.File.Exists(path) Then Throw New InvalidOperationException("Database already exists.")
            Using db As New SqliteConnection("Data Source=" & path)
                db.Open()
                Using cmd = db.CreateCommand()
                    cmd.CommandText = "PRAGMA user_version = 1"
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub
    End Class

End Namespace
