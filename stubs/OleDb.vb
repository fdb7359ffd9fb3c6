' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), which there is none of off Windows.
' It holds only the OleDb members that allgemein.vb calls and hands the SQL on to SQLite through
' Mono.Data.Sqlite, so the Access file named by "Data Source" is an SQLite file here.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Friend ReadOnly Sqlite As New SqliteConnection
        Public Property ConnectionString As String

        Public Sub Open()
            Dim teile As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' The host's paths are Windows paths; native SQLite needs them in this machine's form.
            Sqlite.ConnectionString = "Data Source=" & teile("Data Source").ToString.Replace("\", "/")
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly befehl As New SqliteCommand
        Public Property Connection As OleDbConnection
        Public Property CommandType As CommandType

        Public Property CommandText As String
            Get
                Return befehl.CommandText
            End Get
            Set(value As String)
                befehl.CommandText = value
            End Set
        End Property

        Public ReadOnly Property Parameters As SqliteParameterCollection
            Get
                Return befehl.Parameters
            End Get
        End Property

        Public Function ExecuteReader() As OleDbDataReader
            befehl.Connection = Connection.Sqlite
            Return New OleDbDataReader(befehl.ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            befehl.Connection = Connection.Sqlite
            Return befehl.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataReader
        Private ReadOnly leser As SqliteDataReader

        Friend Sub New(leser As SqliteDataReader)
            Me.leser = leser
        End Sub

        Public Function GetSchemaTable() As DataTable
            Return leser.GetSchemaTable()
        End Function

        Public Sub Close()
            leser.Close()
        End Sub
    End Class
End Namespace
