' Copies address records from a MySQL table into the Adresse table of a temporary Access database.
' Main finds planverw.mdb one folder above the startup folder, reads the temp folder from a
' per-user INI, and reads connection settings and column mappings from PlanVerw.ini, logging each
' one to DBimport.txt. It then builds paired MySQL and Access column lists and reads Access column
' sizes so values can be cut to fit. The whole MySQL result is loaded into memory, old
' MySQL-tagged rows are deleted and each row is inserted with its own parameterized command.
' Progress goes to the AdressenEinlesen key of the user INI, and both connections are closed in
' Finally.
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Module allgemein 'syrora.DBmysql.allgemein
    Sub Main()
        ' Created with an empty path; Pfad is set once the user INI location is known, and every
        ' WertSchreiben call comes after that.
        Dim iniAllg As New INIansi("")

        Dim ipfad As String = ""
        Dim iniPfad As String = ""
        Dim DBIni As String = ""
        Dim tmppfad As String = ""
        Dim importtxt As String = ""
        Try
            ' The data folder is the parent of the startup folder, so a program in C:\App\bin
            ' looks for C:\App\planverw.mdb and C:\App\<user>.ini.
            ipfad = IO.Directory.GetParent(Application.StartupPath).FullName
            ' End stops the process at once, with no message and no log entry.
            If IO.File.Exists(ipfad + "\planverw.mdb") = False Then
                End
            End If
            iniAllg.Pfad = ipfad + "\" + System.Environment.UserName + ".ini"
            iniPfad = ipfad + "\" + System.Environment.UserName + ".ini"
            DBIni = ipfad + "\PlanVerw.ini"
            tmppfad = INIansiDirect.DirectRead(iniPfad, "Einstellungen", "Tmp", "", 1024)
            ' The temp folder must exist and its TmpDate entry must equal today's date as
            ' yyyyMMdd, so a folder recorded on an earlier day is treated as missing and
            ' AdressenEinlesen is set to refresh before exiting.
            If IO.Directory.Exists(tmppfad) = False _
            Or INIansiDirect.DirectRead(iniPfad, "Einstellungen", "TmpDate", "", 1024) <> Date.Now.ToString("yyyyMMdd") Then
                iniAllg.WertSchreiben("Einstellungen", "AdressenEinlesen", "refresh")
                MsgBox("Temporärer Pfad ist nicht definiert!" & vbCr & vbCr _
                & "Einlesen von Adressen wird beendet!", MsgBoxStyle.Information, "Hinweis")
                End
            End If
            If IO.File.Exists(tmppfad + "\Adresse.mdb") = False Then
                iniAllg.WertSchreiben("Einstellungen", "AdressenEinlesen", "refresh")
                MsgBox("Datenbank nicht vorhanden!" & vbCr & vbCr _
                & tmppfad + "\Adresse.mdb", MsgBoxStyle.Information, "Hinweis")
                End
            End If
            ' Any exception in this setup block is swallowed, and the variables keep whatever was
            ' assigned before it.
            importtxt = tmppfad & "\DBimport.txt"
        Catch ex As Exception
        End Try
        ' initialize variables
        Dim MySqlDBConnection As MySqlConnection = Nothing
        ' This command first reads the Access schema and is later replaced by new commands for the
        ' delete and for each insert.
        Dim AccessDBConnection As New OleDbConnection
        Dim accesComm As New OleDbCommand
        Try
            Dim AappPfad As String = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "APfad", "", 1024))
            ' Each log label is padded so the value starts at column 51. For example, two spaces
            ' plus "DBPfad" (6 chars) plus 42 spaces come to 50 characters.
            _WriteRead.txt_WriteAll(importtxt, "  DBPfad" + New String(" ", 48 - Len("DBPfad")) + AappPfad + vbCrLf, True, False)
            Dim ADBName As String = INIansiDirect.DirectRead(DBIni, "MySQL", "ADB", "", 1024)
            _WriteRead.txt_WriteAll(importtxt, "  DBName" + New String(" ", 48 - Len("DBName")) + ADBName + vbCrLf, True, False)
            Dim AUserName As String = INIansiDirect.DirectRead(DBIni, "MySQL", "AUser", "", 1024)
            _WriteRead.txt_WriteAll(importtxt, "  DBUSR" + New String(" ", 48 - Len("DBUSR")) + AUserName + vbCrLf, True, False)
            Dim APassword As String = INIansiDirect.DirectRead(DBIni, "MySQL", "APWD", "", 1024)
            ' The password is read for the connection string but written to the log only as
            ' asterisks.
            _WriteRead.txt_WriteAll(importtxt, "  DBPWD" + New String(" ", 48 - Len("DBPWD")) + "********" + vbCrLf, True, False)
            Dim ATabelle As String = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "ATabelle", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "  DBTabelle" + New String(" ", 48 - Len("DBTabelle")) + ATabelle + vbCrLf, True, False)
            ' open the connections to both the MySQL and Access databases
            With AccessDBConnection
                .ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" _
                & tmppfad + "\Adresse.mdb"
                .Open()
            End With
            MySqlDBConnection = New MySqlConnection()
            With MySqlDBConnection
                ' The server value comes from the APfad key, and all parts are joined unescaped
                ' into the connection string.
                .ConnectionString = "server=" & AappPfad & ";database=" & ADBName & ";userid=" & AUserName & ";password=" & APassword
                .Open()
            End With
            ' prepare and execute a 'select' statement
            Dim MySqlCommText As String = ""
            Dim AccessCommText As String = ""
            Dim AField As String
            ' Each mapping appends the MySQL column and its Access column at the same position, so
            ' aFieldMySql(b) always pairs with aFieldAccess(b). An empty INI value skips both.
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FID", "", 1024))
            ' The prefix "   DBFeld: " is 11 characters, so padding to 39 minus the key length
            ' also puts the mapped column name at column 51.
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FID" + New String(" ", 39 - Len("FID")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText & "," & AField
                AccessCommText += ",ID"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FFirma", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FFirma" + New String(" ", 39 - Len("FFirma")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Firma"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FAnrede", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FAnrede" + New String(" ", 39 - Len("FAnrede")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Anrede"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FVorname", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FVorname" + New String(" ", 39 - Len("FVorname")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",VName"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FNachname", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FNachname" + New String(" ", 39 - Len("FNachname")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText += "," + AField
                AccessCommText += ",Name"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FStrasse", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FStrasse" + New String(" ", 39 - Len("FStrasse")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText += "," + AField
                AccessCommText += ",Strasse"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FLand", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FLand" + New String(" ", 39 - Len("FLand")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Land"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FPlz", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FPlz" + New String(" ", 39 - Len("FPlz")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Plz"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FOrt", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FOrt" + New String(" ", 39 - Len("FOrt")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Ort"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FTelefon", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FTelefon" + New String(" ", 39 - Len("FTelefon")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Tel"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FTelefax", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FTelefax" + New String(" ", 39 - Len("FTelefax")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Fax"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FMobil", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FMobil" + New String(" ", 39 - Len("FMobil")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Mobil"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FEmail", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FEmail" + New String(" ", 39 - Len("FEmail")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Email"
            End If
            AField = Trim(INIansiDirect.DirectRead(DBIni, "MySQL", "FInternet", "", 1024))
            _WriteRead.txt_WriteAll(importtxt, "   DBFeld: FInternet" + New String(" ", 39 - Len("FInternet")) + AField + vbCrLf, True, False)
            If AField <> "" Then
                MySqlCommText = MySqlCommText + "," + AField
                AccessCommText += ",Internet"
            End If
            ' Every entry adds a leading comma, so this exits when no mapping was set. It also
            ' exits when the only mapping is a one-character name, because ",a" has length 2. Exit
            ' Sub inside Try still runs Finally, so both connections are closed.
            If Len(Trim(MySqlCommText)) < 3 Then
                Exit Sub
            End If
            ' Drops the leading comma, so ",name,ort" becomes "name,ort"; the Access list is
            ' trimmed the same way to keep positions aligned.
            MySqlCommText = Right(MySqlCommText, Len(MySqlCommText) - 1)
            AccessCommText = Right(AccessCommText, Len(AccessCommText) - 1)
            ' A mapping value that contains a comma would add extra entries here and shift the
            ' pairing with aFieldAccess.
            Dim aFieldMySql() As String = Split(MySqlCommText, ",")
            Dim aFieldAccess() As String = Split(AccessCommText, ",")
            ' One size per mapped Access column, indexed like aFieldAccess. An entry stays 0 if no
            ' Access column with that name is found.
            Dim cLen(aFieldAccess.Length - 1) As Integer
            With accesComm
                .Connection = AccessDBConnection
                .CommandType = CommandType.Text
                ' The reader is opened only to get the schema; each schema row gives a ColumnName
                ' and a ColumnSize.
                .CommandText = "Select * from Adresse"
            End With
            Dim rdrAccess As OleDbDataReader = accesComm.ExecuteReader()
            Dim dtbschema As DataTable = rdrAccess.GetSchemaTable
            For Each rowmax As DataRow In dtbschema.Rows
                For s = 0 To UBound(aFieldAccess)
                    ' The match is plain, case-sensitive string equality. If an Access name
                    ' differs in case from the table, its size stays 0 and Left later cuts every
                    ' value for that column to an empty string.
                    If rowmax("ColumnName").ToString = aFieldAccess(s) Then
                        cLen(s) = rowmax("ColumnSize")
                        Exit For
                    End If
                Next
            Next
            ' The reader must be closed before the connection runs another command.
            rdrAccess.Close()
            ' define access command to insert data into the access table
            Dim wert As String
            Dim wert1 As String
            Dim mysqlComm As MySqlCommand
            Dim mysqlAdapt As New MySqlDataAdapter
            Dim mysqldb As DataTable = New DataTable()
            ' Open table in the MySQL database and add it to a standard .NET dataadapter
            mysqlComm = New MySqlCommand("Select " & MySqlCommText & " From " & ATabelle, MySqlDBConnection)
            mysqlAdapt.SelectCommand = mysqlComm
            ' Create a versatile datatable
            mysqlAdapt.Fill(mysqldb)
            accesComm = New OleDbCommand
            With accesComm
                .Connection = AccessDBConnection
                .CommandType = CommandType.Text
                ' Rows from earlier imports are tagged Bereich = 'MySQL' and are removed once the
                ' MySQL rows are read, so a failed query keeps them. Rows from other sources stay.
                .CommandText = "DELETE FROM Adresse where Bereich = 'MySQL'"
            End With
            ' The delete runs through ExecuteReader, and the reader is closed at once so the
            ' connection is free for the inserts.
            rdrAccess = accesComm.ExecuteReader()
            rdrAccess.Close()
            ' Null cells in every column are set to empty strings. The column name is bracketed in
            ' the filter so names with spaces or special characters still parse.
            For zz As Integer = 0 To mysqldb.Columns.Count - 1
                Dim rowa() As DataRow = mysqldb.Select("[" & mysqldb.Columns(zz).ColumnName & "] is null")
                For Each row In rowa
                    row(mysqldb.Columns(zz).ColumnName) = ""
                Next
            Next

            ' With ID and Firma mapped this builds "INSERT INTO Adresse ([ID],[Firma],[Bereich])
            ' VALUES (@ID,@Firma,@Bereich)". OLE DB binds parameters by position, so they must be
            ' added in aFieldAccess order.
            wert = "INSERT INTO Adresse ("
            wert1 = ""
            ' The column list and the placeholder list are built in one pass; only the first entry
            ' gets no leading comma.
            For s = 0 To UBound(aFieldAccess)
                If s = 0 Then
                    wert = wert & "[" & aFieldAccess(s) & "]"
                    wert1 = "@" & aFieldAccess(s)
                Else
                    wert = wert & ",[" & aFieldAccess(s) & "]"
                    wert1 = wert1 & ",@" & aFieldAccess(s)
                End If
            Next
            ' Bereich comes last in both lists, so its parameter is added after the loop over the
            ' mapped columns.
            wert = wert + ",[Bereich]) VALUES (" + wert1 + ",@Bereich)"
            Dim ri As Integer = 0
            ' Start and end lines are padded to column 51 like the settings: "  Einlesen Start:"
            ' (17 chars) plus 33 spaces.
            _WriteRead.txt_WriteAll(importtxt, "  Einlesen Start:" + New String(" ", 47 - Len("Einlesen Start")) + Date.Now.ToString("HH:mm:ss") + vbCrLf, True, False)
            For z = 0 To mysqldb.Rows.Count - 1
                ' A row that fails to insert is logged, skipped and not counted in ri.
                Try
                    ' Each row gets a fresh command, so parameters from the previous row are never
                    ' reused.
                    accesComm = New OleDbCommand()
                    With accesComm
                        .Connection = AccessDBConnection
                        .CommandType = CommandType.Text
                        .CommandText = wert
                        For b = 0 To UBound(aFieldAccess)
                            ' The MySQL value is looked up by the column name at the same
                            ' position, cut to the Access column size, then trimmed. With cLen(b)
                            ' = 5 and "  Berlin", Left gives "  Ber" and Trim gives "Ber".
                            .Parameters.AddWithValue("@" & aFieldAccess(b), Left(mysqldb.Rows(z)(aFieldMySql(b)).ToString(), cLen(b)).Trim)
                        Next
                        .Parameters.AddWithValue("@Bereich", "MySQL")
                        .ExecuteNonQuery()
                    End With
                    accesComm = Nothing
                    ' Progress is written after each successful insert, for example "MySQL
                    ' einlesen (3/120)", so a failed row leaves the last success in the INI.
                    iniAllg.WertSchreiben("Einstellungen", "AdressenEinlesen", "MySQL einlesen" & " (" & z + 1 & "/" & mysqldb.Rows.Count & ")")
                    ri = ri + 1
                Catch ex As Exception
                    _WriteRead.txt_WriteAll(importtxt, "  ERROR Zeile " & z + 1 & ": " & ex.Message & vbCrLf, True, False)
                End Try
            Next
            ' The end line adds the number of rows that were inserted, which can be lower than the
            ' number of rows read.
            _WriteRead.txt_WriteAll(importtxt, "  Einlesen Ende:" + New String(" ", 47 - Len("Einlesen Ende")) + Date.Now.ToString("HH:mm:ss") + " (" & ri & ")" + vbCrLf, True, False)
        Catch ex As Exception
            ' The VB Err object holds the number and description of the exception caught here.
            ' Padding 27 spaces after the 23-character label again puts the value at column 51.
            _WriteRead.txt_WriteAll(importtxt, "  ERROR NR, Description" + New String(" ", 48 - Len("ERROR NR, Description")) & Err.Number & ": " & Err.Description & vbCrLf, True, False)
        Finally
            ' make sure we release the database connection
            If Not IsNothing(MySqlDBConnection) Then MySqlDBConnection.Close()
            ' Both connections are closed whether the import finished, left early or failed.
            If Not IsNothing(AccessDBConnection) Then AccessDBConnection.Close()
        End Try
    End Sub
End Module
