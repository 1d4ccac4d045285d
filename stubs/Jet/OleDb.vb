' Stand-in für Jet OLE DB (Provider Microsoft.Jet.OLEDB.4.0), den es unter Mono nicht gibt.
' Nur die Typen und Glieder, die das Programm aufruft. Die Arbeit macht SQLite (Mono.Data.Sqlite):
' geöffnet wird die Datei, die "Data Source" nennt; Provider und Passwort werden nicht beachtet.
' Das SQL des Programms läuft unverändert, ?-Parameter werden nach ihrer Reihenfolge gebunden.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Public Property ConnectionString As String
        Friend Verbindung As Mono.Data.Sqlite.SqliteConnection
        Friend OffeneLeser As New Collections.Generic.List(Of OleDbDataReader)

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ' Pfad aus "Data Source=...", so wie das Programm ihn baut, mit / statt \
        Friend Shared Function Datei(ByVal connectionString As String) As String
            For Each teil As String In connectionString.Split(";"c)
                Dim p As Integer = teil.IndexOf("="c)
                If p > 0 AndAlso String.Equals(teil.Substring(0, p).Trim, "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return teil.Substring(p + 1).Trim.Replace("\", "/")
                End If
            Next
            Throw New InvalidOperationException("Keine Data Source in der Verbindungszeichenfolge")
        End Function

        Friend Shared Function Sqlite(ByVal connectionString As String) As Mono.Data.Sqlite.SqliteConnection
            Return New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Datei(connectionString) & ";Version=3")
        End Function

        Public Sub Open()
            ' Unlike the real OleDbConnection, which throws when Open is called on a connection
            ' that is already open, this stub just replaces Verbindung with a new SQLite
            ' connection and leaves the old one open.
            Verbindung = Sqlite(ConnectionString)
            Verbindung.Open()
        End Sub

        Public Sub Close()
            For Each leser As OleDbDataReader In OffeneLeser.ToArray
                leser.Close()
            Next
            If Verbindung IsNot Nothing Then
                Verbindung.Close()
                Verbindung = Nothing
            End If
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend Werte As New Collections.Generic.List(Of Object)

        ''' <summary>
        ''' The stub keeps only the value and returns nothing, whereas the real AddWithValue returns
        ''' the OleDbParameter it creates.
        ''' </summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Werte.Add(value)
        End Sub

        Public Sub Clear()
            Werte.Clear()
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String
        Public ReadOnly Parameters As New OleDbParameterCollection
        Private _Connection As OleDbConnection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            _Connection = connection
        End Sub

        Private Function Befehl() As Mono.Data.Sqlite.SqliteCommand
            ' If the connection is not open, Verbindung is Nothing and this throws
            ' NullReferenceException, while the real OleDbCommand throws InvalidOperationException
            ' asking for an open connection.
            Dim cmd As Mono.Data.Sqlite.SqliteCommand = _Connection.Verbindung.CreateCommand()
            cmd.CommandText = CommandText
            ' ohne Namen bindet SQLite die Werte der Reihe nach an die ?-Platzhalter
            For Each wert As Object In Parameters.Werte
                cmd.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter With {.Value = wert})
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim cmd As Mono.Data.Sqlite.SqliteCommand = Befehl()
            Return New OleDbDataReader(_Connection, cmd, cmd.ExecuteReader())
        End Function

        Public Function ExecuteScalar() As Object
            Using cmd As Mono.Data.Sqlite.SqliteCommand = Befehl()
                Return cmd.ExecuteScalar()
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As Mono.Data.Sqlite.SqliteCommand = Befehl()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class

    Public Class OleDbDataReader
        Private _Connection As OleDbConnection
        Private _Befehl As Mono.Data.Sqlite.SqliteCommand
        Private _Leser As Mono.Data.Sqlite.SqliteDataReader

        Friend Sub New(ByVal connection As OleDbConnection, ByVal befehl As Mono.Data.Sqlite.SqliteCommand, ByVal leser As Mono.Data.Sqlite.SqliteDataReader)
            _Connection = connection
            _Befehl = befehl
            _Leser = leser
            connection.OffeneLeser.Add(Me)
        End Sub

        Public Function Read() As Boolean
            Return _Leser.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return _Leser(name)
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                Return _Leser.IsClosed
            End Get
        End Property

        Public Sub Close()
            _Leser.Close()
            _Befehl.Dispose()
            _Connection.OffeneLeser.Remove(Me)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private _SelectText As String
        Private _ConnectionString As String

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnectionString As String)
            _SelectText = selectCommandText
            _ConnectionString = selectConnectionString
        End Sub

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Using verbindung As Mono.Data.Sqlite.SqliteConnection = OleDbConnection.Sqlite(_ConnectionString)
                verbindung.Open()
                Using adapter As New Mono.Data.Sqlite.SqliteDataAdapter(_SelectText, verbindung)
                    Return adapter.Fill(dataTable)
                End Using
            End Using
        End Function
    End Class

End Namespace
