''' <summary>
''' Asks for the SQL Server that Connect uses and writes ServerDetail.txt beside the exe, one value a
''' line: server, database, user id, password.
''' </summary>
Public Class ServerDetails

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If txtServer.Text.Trim = "" Or txtDatabase.Text.Trim = "" Then
            MessageBox.Show("Kindly enter the Server and the Database !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        IO.File.WriteAllLines(Application.StartupPath & "\ServerDetail.txt", New String() {txtServer.Text.Trim, txtDatabase.Text.Trim, txtUserID.Text.Trim, txtPassword.Text})
        Me.Close()
    End Sub
End Class
