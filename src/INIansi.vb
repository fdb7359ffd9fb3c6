''' <summary>
''' Writes values into an ini file in the ANSI code page (Windows-1252), as Windows' profile
''' functions do: every other line stays as it was.
''' </summary>
Public Class INIansi
    Public Property Pfad As String

    Public Sub New(ByVal Pfad As String)
        Me.Pfad = Pfad
    End Sub

    ''' <summary>
    ''' Replaces the key's value in its section, or adds the key at the end of its section, or adds
    ''' the section at the end of the file. A missing file is created.
    ''' </summary>
    Public Sub WertSchreiben(ByVal Sektion As String, ByVal Schluessel As String, ByVal Wert As String)
        Dim zeilen As New List(Of String)
        If IO.File.Exists(Pfad) Then zeilen.AddRange(IO.File.ReadAllLines(Pfad, INIansiDirect.Ansi))
        Dim neu As String = Schluessel & "=" & Wert
        Dim ende As Integer = -1
        Dim inSektion As Boolean = False
        For i = 0 To zeilen.Count - 1
            Dim name As String = INIansiDirect.SektionsName(zeilen(i))
            If name IsNot Nothing Then
                If inSektion Then Exit For
                inSektion = String.Equals(name, Sektion, StringComparison.OrdinalIgnoreCase)
                If inSektion Then ende = i + 1
            ElseIf inSektion Then
                If zeilen(i).Trim <> "" Then ende = i + 1
                If INIansiDirect.IstSchluessel(zeilen(i), Schluessel) Then
                    zeilen(i) = neu
                    IO.File.WriteAllLines(Pfad, zeilen, INIansiDirect.Ansi)
                    Exit Sub
                End If
            End If
        Next
        If ende < 0 Then
            zeilen.Add("[" & Sektion & "]")
            ende = zeilen.Count
        End If
        zeilen.Insert(ende, neu)
        IO.File.WriteAllLines(Pfad, zeilen, INIansiDirect.Ansi)
    End Sub
End Class

''' <summary>
''' Reads ini values without an INIansi instance, as Windows' GetPrivateProfileString does.
''' </summary>
Public Class INIansiDirect
    Friend Shared ReadOnly Ansi As Text.Encoding = Text.Encoding.GetEncoding(1252)

    ''' <summary>
    ''' Returns the key's value, trimmed and cut to Groesse - 1 characters. Section and key match
    ''' regardless of case; a missing file, section or key gives Standard.
    ''' </summary>
    Public Shared Function DirectRead(ByVal Datei As String, ByVal Sektion As String, ByVal Schluessel As String, ByVal Standard As String, ByVal Groesse As Integer) As String
        Dim wert As String = Standard
        If IO.File.Exists(Datei) Then
            Dim inSektion As Boolean = False
            For Each zeile As String In IO.File.ReadAllLines(Datei, Ansi)
                Dim name As String = SektionsName(zeile)
                If name IsNot Nothing Then
                    inSektion = String.Equals(name, Sektion, StringComparison.OrdinalIgnoreCase)
                ElseIf inSektion AndAlso IstSchluessel(zeile, Schluessel) Then
                    wert = zeile.Substring(zeile.IndexOf("=") + 1).Trim
                    Exit For
                End If
            Next
        End If
        Return Left(wert, Groesse - 1)
    End Function

    ''' <summary>The name of a "[Sektion]" line, or Nothing for any other line.</summary>
    Friend Shared Function SektionsName(ByVal zeile As String) As String
        zeile = zeile.Trim
        If zeile.StartsWith("[") AndAlso zeile.EndsWith("]") Then Return zeile.Substring(1, zeile.Length - 2).Trim
        Return Nothing
    End Function

    Friend Shared Function IstSchluessel(ByVal zeile As String, ByVal Schluessel As String) As Boolean
        Dim gleich As Integer = zeile.IndexOf("=")
        Return gleich >= 0 AndAlso String.Equals(zeile.Substring(0, gleich).Trim, Schluessel, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
