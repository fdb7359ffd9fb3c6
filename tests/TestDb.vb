Imports MySql.Data.MySqlClient

''' <summary>The private MariaDB that tests/run starts, and the Access stand-in's files.</summary>
Friend Module TestDb
    Friend Const Server As String = "127.0.0.1;port=3307"
    Friend Const Datenbank As String = "dbtest"
    Friend Const Passwort As String = "geheim"

    Friend Sub MySql(ByVal sql As String)
        Using con As New MySqlConnection("server=" & Server & ";database=" & Datenbank & ";userid=dbtest;password=" & Passwort)
            con.Open()
            Call New MySqlCommand(sql, con).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Runs SQL on an SQLite file and returns the first column of each row.</summary>
    Friend Function Sqlite(ByVal datei As String, ByVal sql As String) As List(Of String)
        Dim zeilen As New List(Of String)
        Using con As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & datei)
            con.Open()
            Using leser = New Mono.Data.Sqlite.SqliteCommand(sql, con).ExecuteReader
                While leser.Read
                    zeilen.Add(leser(0).ToString)
                End While
            End Using
        End Using
        Return zeilen
    End Function
End Module
