''' <summary>
''' Writes text files, in the ANSI code page (Windows-1252) like INIansi, or in UTF-8.
''' </summary>
Public Class _WriteRead
    Public Shared Sub txt_WriteAll(ByVal Datei As String, ByVal Inhalt As String, ByVal Anhaengen As Boolean, ByVal Unicode As Boolean)
        My.Computer.FileSystem.WriteAllText(Datei, Inhalt, Anhaengen, If(Unicode, Text.Encoding.UTF8, INIansiDirect.Ansi))
    End Sub
End Class
