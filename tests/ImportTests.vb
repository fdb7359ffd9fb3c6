''' <summary>
''' Runs the built import as the host starts it: from a subfolder of a host folder laid out as
''' stubs/host.sh does, against the private MariaDB.
''' </summary>
Public Class ImportTests
    ''' <summary>
    ''' Each test instance gets its own random folder under the temp path, so the two tests never
    ''' share a host layout.
    ''' </summary>
    Private ReadOnly host As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
    Private ReadOnly adresse As String = host & "/tmp/Adresse.mdb"
    ''' <summary>
    ''' The columns are joined with "|" so that each row becomes one string, which can be compared
    ''' as a whole.
    ''' </summary>
    Private Const Adressen As String = "SELECT ID || '|' || Firma || '|' || Plz || '|' || Ort || '|' || Bereich FROM Adresse ORDER BY ID"

    Private Function Starten(ByVal tabelle As String, ByVal passwort As String, ByVal tmpDate As String) As Process
        ' The built program is copied into host/DBmysql, so the ini files and planverw.mdb sit in
        ' the folder above it.
        IO.Directory.CreateDirectory(host & "/DBmysql")
        IO.Directory.CreateDirectory(host & "/tmp")
        For Each datei In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            IO.File.Copy(datei, host & "/DBmysql/" & IO.Path.GetFileName(datei))
        Next
        IO.File.WriteAllText(host & "/planverw.mdb", "")
        IO.File.WriteAllText(host & "/PlanVerw.ini", String.Join(vbCrLf, "[MySQL]", "APfad=" & Server, "ADB=" & Datenbank,
            "AUser=dbtest", "APWD=" & passwort, "ATabelle=" & tabelle, "FID=id", "FFirma=firma", "FPlz=plz", "FOrt=ort"))
        IO.File.WriteAllText(host & "/" & Environment.UserName & ".ini", String.Join(vbCrLf, "[Einstellungen]", "Tmp=" & host & "/tmp", "TmpDate=" & tmpDate))
        ' Row 0 is marked MySQL and row 9 Host, so a run can show which rows it replaces and which
        ' it keeps.
        Sqlite(adresse, IO.File.ReadAllText("Adresse.sql") & "INSERT INTO Adresse (ID, Firma, Plz, Ort, Bereich) VALUES ('0', 'Alt', '', '', 'MySQL'), ('9', 'Andere', '', '', 'Host');")
        Dim start As New ProcessStartInfo("mono", """" & host & "/DBmysql/syroraDBmysql.exe""") With {.UseShellExecute = False}
        ' Mono's IO mapping lets the program find files despite differences in case and path
        ' separators.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(start)
    End Function

    Private Function Fortschritt() As String
        Return INIansiDirect.DirectRead(host & "/" & Environment.UserName & ".ini", "Einstellungen", "AdressenEinlesen", "", 1024)
    End Function

    <Fact>
    Public Sub Import_ReplacesEarlierMySqlRows()
        MySql("DROP TABLE IF EXISTS kontakte; CREATE TABLE kontakte (id INT, firma VARCHAR(80), plz VARCHAR(20), ort VARCHAR(40));" &
              "INSERT INTO kontakte VALUES (1, 'Meier GmbH', '80331', 'München'), (2, 'Schulz', '123456789 12', NULL), (3, 'Weber', '1010', 'Wien')")
        Assert.True(Starten("kontakte", Passwort, Date.Now.ToString("yyyyMMdd")).WaitForExit(60000))
        ' Row 0 is gone, rows 1 to 3 are imported and row 9 is kept; the postcode "123456789 12"
        ' arrives as "123456789" and the NULL town arrives empty.
        Assert.Equal({"1|Meier GmbH|80331|München|MySQL", "2|Schulz|123456789||MySQL", "3|Weber|1010|Wien|MySQL", "9|Andere|||Host"}, Sqlite(adresse, Adressen))
        Dim log As String = IO.File.ReadAllText(host & "/tmp/DBimport.txt")
        ' The password line must show eight asterisks in place of the value.
        Assert.Contains("  DBPWD" & New String(" "c, 43) & "********" & vbCrLf, log)
        Assert.DoesNotContain(Passwort, log)
        ' The end line carries a time and the number of imported rows, here 3.
        Assert.Matches("Einlesen Ende: +\d\d:\d\d:\d\d \(3\)", log)
        Assert.Equal("MySQL einlesen (3/3)", Fortschritt)
    End Sub

    <Fact>
    Public Sub Import_StopsOnStaleTmpDate_OrWrongPassword()
        ' With the stale date the process does not end by itself, so the progress value is polled
        ' for up to 300 × 100 ms and the process is then killed.
        Dim prozess As Process = Starten("kontakte", Passwort, "20000101")
        For i = 1 To 300
            If Fortschritt() = "refresh" Then Exit For
            Threading.Thread.Sleep(100)
        Next
        prozess.Kill()
        Assert.Equal("refresh", Fortschritt)
        Assert.Equal({"0|Alt|||MySQL", "9|Andere|||Host"}, Sqlite(adresse, Adressen))
        ' The folder is removed so the second start can copy its files again, because File.Copy
        ' without overwrite fails on files that already exist.
        IO.Directory.Delete(host, True)

        ' A wrong password lets the process end, writes the error header to the log and leaves
        ' Adresse unchanged.
        Assert.True(Starten("kontakte", "falsch", Date.Now.ToString("yyyyMMdd")).WaitForExit(60000))
        Assert.Contains("  ERROR NR, Description", IO.File.ReadAllText(host & "/tmp/DBimport.txt"))
        Assert.Equal({"0|Alt|||MySQL", "9|Andere|||Host"}, Sqlite(adresse, Adressen))
    End Sub
End Class
