Imports System.Reflection

''' <summary>Drives the connection-test window as a user does, against the private MariaDB.</summary>
Public Class Form1Tests
    ''' <summary>Fills in the fields, clicks Connect and returns the text of each message box, closing it.</summary>
    Private Function Verbinden(ByVal tabelle As String) As List(Of String)
        ' Every 100 ms the timer scans the open forms; each one that has a private msgbox_text
        ' field has its text recorded and is then closed, so the list keeps the order in which the
        ' boxes appeared during the click.
        Dim texte As New List(Of String)
        Using fenster As New Form1, uhr As New Timer With {.Interval = 100}
            AddHandler uhr.Tick, Sub()
                                     ' ToList copies the open forms first, because closing a box
                                     ' changes Application.OpenForms while it is being walked.
                                     For Each box As Form In Application.OpenForms.Cast(Of Form).ToList
                                         Dim text As FieldInfo = box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         ' Forms without that field, such as the test window
                                         ' itself, are skipped and stay open.
                                         If text Is Nothing Then Continue For
                                         texte.Add(text.GetValue(box))
                                         box.Close()
                                     Next
                                 End Sub
            fenster.Show()
            fenster.Controls("T1").Text = Server
            fenster.Controls("T2").Text = Datenbank
            fenster.Controls("T3").Text = "dbtest"
            fenster.Controls("T4").Text = Passwort
            fenster.Controls("T5").Text = tabelle
            ' The timer is started just before the click so that any box raised while the click
            ' runs is already being polled.
            uhr.Start()
            CType(fenster.Controls("test"), Button).PerformClick()
        End Using
        Return texte
    End Function

    <Fact>
    Public Sub Connect_ReportsRowsAndColumns()
        MySql("DROP TABLE IF EXISTS fenster; CREATE TABLE fenster (id INT, name VARCHAR(20)); INSERT INTO fenster VALUES (1, 'a'), (2, 'b'), (3, NULL)")
        ' Three rows, one with a NULL name, and two columns must be reported as Rows 3 and Cols 2,
        ' after the connection message.
        Assert.Equal({"Connection Sucessful", "Table contains " & vbCrLf & "Rows: " & vbTab & "3" & vbCrLf & "Cols: " & vbTab & "2"}, Verbinden("fenster"))
    End Sub

    <Fact>
    Public Sub Connect_ShowsServerErrorForMissingTable()
        ' The missing table's error text from the server is expected word for word as the second
        ' message.
        Assert.Equal({"Connection Sucessful", "Table 'dbtest.fehlt' doesn't exist"}, Verbinden("fehlt"))
    End Sub
End Class
