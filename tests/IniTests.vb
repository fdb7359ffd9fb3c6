''' <summary>
''' Checks the ini reader and writer against one temporary file for each test instance. Reads are
''' checked for case-insensitive matching, trimming, the Groesse cut and the Standard fallback.
''' Writes are checked for replacing a value, adding a key inside its section, adding a section and
''' creating a missing file.
''' </summary>
Public Class IniTests
    Private ReadOnly datei As String = IO.Path.GetTempFileName

    <Fact>
    Public Sub DirectRead_MatchesRegardlessOfCase_AndFallsBackToDefault()
        IO.File.WriteAllText(datei, "[Andere]" & vbCrLf & "Tmp=falsch" & vbCrLf & "[einstellungen]" & vbCrLf & "  TMP =  /tmp/x  " & vbCrLf)
        Assert.Equal("/tmp/x", INIansiDirect.DirectRead(datei, "Einstellungen", "Tmp", "", 1024))
        ' Groesse 4 keeps 4 - 1 = 3 characters, so "/tmp/x" becomes "/tm".
        Assert.Equal("/tm", INIansiDirect.DirectRead(datei, "Einstellungen", "Tmp", "", 4))
        Assert.Equal("d", INIansiDirect.DirectRead(datei, "Einstellungen", "TmpDate", "d", 1024))
        Assert.Equal("d", INIansiDirect.DirectRead(datei, "MySQL", "Tmp", "d", 1024))
        Assert.Equal("d", INIansiDirect.DirectRead(datei & ".fehlt", "Einstellungen", "Tmp", "d", 1024))
    End Sub

    <Fact>
    Public Sub WertSchreiben_ReplacesOrAddsOnlyItsOwnLine()
        IO.File.WriteAllLines(datei, {"[Einstellungen]", "tmp = alt", "; Notiz", "", "[MySQL]", "ADB=db"})
        Dim ini As New INIansi(datei)
        ini.WertSchreiben("EINSTELLUNGEN", "Tmp", "neu")
        ini.WertSchreiben("Einstellungen", "AdressenEinlesen", "refresh")
        ini.WertSchreiben("Neu", "Wert", "1")
        ' The new key follows "; Notiz" rather than the blank line, because a section's end is its
        ' last non-blank line: that line is index 2, so the insert goes at 3.
        Assert.Equal({"[Einstellungen]", "Tmp=neu", "; Notiz", "AdressenEinlesen=refresh", "", "[MySQL]", "ADB=db", "[Neu]", "Wert=1"}, IO.File.ReadAllLines(datei))
        IO.File.Delete(datei)
        ini.WertSchreiben("Einstellungen", "Tmp", "x")
        ' With the file deleted, the write creates it with just the section and the key.
        Assert.Equal({"[Einstellungen]", "Tmp=x"}, IO.File.ReadAllLines(datei))
    End Sub

    <Fact>
    Public Sub UmlautIsWrittenAndReadInAnsi()
        Call New INIansi(datei).WertSchreiben("Einstellungen", "Ort", "Müller")
        ' The umlaut must be stored as a single code-page byte and be read back unchanged.
        Assert.Contains(CByte(&HFC), IO.File.ReadAllBytes(datei))
        Assert.Equal("Müller", INIansiDirect.DirectRead(datei, "Einstellungen", "Ort", "", 1024))
    End Sub
End Class
