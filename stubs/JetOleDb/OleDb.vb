' Stand-in for System.Data.OleDb with the Jet 4.0 provider, which Mono does not have: only the
' members that AutoBackup calls. The work is handed on to SQLite through Mono.Data.Sqlite.
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend Sqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>
        ''' The Data Source of a Jet connection string, with the program's backslashes turned
        ''' into the machine's separator, because native SQLite does not see MONO_IOMAP.
        ''' </summary>
        Friend Shared Function DataSource(ByVal connectionString As String) As String
            For Each part As String In connectionString.Split(";"c)
                Dim pair As String() = part.Split(New Char() {"="c}, 2)
                If pair.Length = 2 AndAlso pair(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return pair(1).Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
                End If
            Next
            Throw New InvalidOperationException("Keine Data Source in: " & connectionString)
        End Function

        Public Sub Open()
            Dim file As String = DataSource(ConnectionString)
            If Not IO.File.Exists(file) Then Throw New IO.FileNotFoundException("Datenbank nicht gefunden", file)
            Sqlite = New SqliteConnection("Data Source=" & file)
            Sqlite.Open()
        End Sub

        Public Sub Close()
            If Sqlite IsNot Nothing Then Sqlite.Dispose()
            Sqlite = Nothing
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New Collections.Generic.List(Of Object)

        Public Sub Clear()
            Values.Clear()
        End Sub

        ''' <summary>Jet binds ? placeholders by their order, so the name is not used.</summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Private Function Prepare() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Sqlite Is Nothing Then Throw New InvalidOperationException("Die Verbindung ist nicht geöffnet.")
            Dim cmd As SqliteCommand = Connection.Sqlite.CreateCommand()
            cmd.CommandText = CommandText
            For Each value As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter() With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Prepare()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prepare().ExecuteReader())
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly Rows As SqliteDataReader

        Friend Sub New(ByVal rows As SqliteDataReader)
            Me.Rows = rows
        End Sub

        Public Function Read() As Boolean
            Return Rows.Read()
        End Function

        ''' <summary>
        ''' A value typed as Jet returns it, by the column's declared type. Dates are stored as
        ''' the text the program wrote in the current culture, and read back with it.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim i As Integer = Rows.GetOrdinal(name)
                If Rows.IsDBNull(i) Then Return DBNull.Value
                Dim declared As String = Rows.GetDataTypeName(i).ToLowerInvariant()
                If declared.StartsWith("date") Then Return Date.Parse(Rows.GetString(i), Globalization.CultureInfo.CurrentCulture)
                If declared.StartsWith("int") Then Return Rows.GetInt32(i)
                If declared.StartsWith("bit") Then Return Rows.GetBoolean(i)
                Return Rows.GetString(i)
            End Get
        End Property

        Public Sub Close()
            Rows.Close()
        End Sub
    End Class

End Namespace
