' Clicking the button builds a MySQL connection string from four text boxes, opens it, reads every
' row of the table named in a fifth box into a DataTable, and reports the row and column counts.
' Loading the form fills those boxes with default values.
Imports MySql.Data.MySqlClient
Public Class Form1
    Dim MySqlCon As MySqlConnection
    Private Sub test_Click(sender As Object, e As EventArgs) Handles test.Click
        MySqlCon = New MySqlConnection()
        MySqlCon.ConnectionString = "server=" + T1.Text.Trim + ";database=" + T2.Text.Trim + ";userid=" + T3.Text.Trim + ";password=" + T4.Text.Trim
        Try
            MySqlCon.Open()
            MsgBox("Connection Sucessful")

            Dim dataAdapter As New MySqlDataAdapter
            Dim DT As New DataTable
            ' Doubling backticks keeps the name a single quoted identifier, so a`b becomes `a``b`.
            Dim sqlSelectAll As String = "select * from `" & T5.Text.Trim.Replace("`", "``") & "`"
            Try
                Dim command As New MySqlCommand(sqlSelectAll, MySqlCon)
                dataAdapter.SelectCommand = command
                dataAdapter.Fill(DT)
                MsgBox("Table contains " & vbCrLf & "Rows: " & vbTab & DT.Rows.Count & vbCrLf & "Cols: " & vbTab & DT.Columns.Count)
            Catch ex As Exception
                ' Query errors are reported here, separately from connection errors.
                MsgBox(ex.Message)
            End Try

            MySqlCon.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Runs even when Open fails, and each click creates a fresh connection.
            MySqlCon.Dispose()
        End Try
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        T1.Text = "db.example"
        T2.Text = "usr_sample_1"
        T3.Text = "sampleuser"
        T4.Text = "YOUR_PASSWORD"
        T5.Text = "Adressen"
    End Sub
End Class
