''' <summary>
''' Shows and saves the tpsettings row with TPName 'KARVY' that GetUserIdPass reads.
''' </summary>
Public Class frmGSTRRegistration

    Private Sub frmGSTRRegistration_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dr As OleDb.OleDbDataReader
        Try
            ' Only the KARVY row is read; this form has no e-way settings.
            dr = gda.GetRecords("select UserID,Pword,Token,Group_Org,WebSync,[Interval] from tpsettings where TPName = 'KARVY'")
            ' A single Read takes the first row, so if several KARVY rows exist, only one fills
            ' the boxes.
            If dr.HasRows Then
                dr.Read()
                txtUserID.Text = dr("UserID").ToString
                txtPassword.Text = dr("Pword").ToString
                txtToken.Text = dr("Token").ToString
                txtOrgName.Text = dr("Group_Org").ToString
                txtWebSync.Text = dr("WebSync").ToString
                txtBatch.Text = dr("Interval").ToString
            End If
            dr.Close()
            ' Batch falls back to gBatch when there is no row or its Interval is NULL.
            If txtBatch.Text = "" Then txtBatch.Text = gBatch
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim lBatch As Integer
        If txtUserID.Text.Trim = "" Or txtPassword.Text.Trim = "" Then
            MessageBox.Show("Kindly enter the User ID and Password !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' TryParse rejects empty or non-numeric text, and the check rejects 0 and negatives; "25"
        ' passes with lBatch = 25.
        If Not Integer.TryParse(txtBatch.Text.Trim, lBatch) OrElse lBatch <= 0 Then
            MessageBox.Show("Kindly enter a Batch Size above 0 !!!", "DorreTra", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Try
            If db.State = ConnectionState.Closed Then Connect()
            ' OleDb parameters go by position, so the insert lists its columns in the update's order.
            Using cmd As New OleDb.OleDbCommand("update tpsettings set UserID = ?, Pword = ?, Token = ?, Group_Org = ?, WebSync = ?, [Interval] = ? where TPName = ?", db)
                ' Seven values are added. The first six fill the set clause, and the seventh,
                ' TPName, fills the where clause and later the last insert column.
                cmd.Parameters.AddWithValue("@UserID", txtUserID.Text.Trim)
                cmd.Parameters.AddWithValue("@Pword", txtPassword.Text)
                cmd.Parameters.AddWithValue("@Token", txtToken.Text.Trim)
                cmd.Parameters.AddWithValue("@Group_Org", txtOrgName.Text.Trim)
                cmd.Parameters.AddWithValue("@WebSync", txtWebSync.Text.Trim)
                cmd.Parameters.AddWithValue("@Interval", lBatch)
                cmd.Parameters.AddWithValue("@TPName", "KARVY")
                ' Zero rows updated means there is no KARVY row yet, so one is inserted.
                If cmd.ExecuteNonQuery() = 0 Then
                    cmd.CommandText = "insert into tpsettings(UserID,Pword,Token,Group_Org,WebSync,[Interval],TPName) values(?,?,?,?,?,?,?)"
                    cmd.ExecuteNonQuery()
                End If
            End Using
            ' GetUserIdPass reruns after the write so that it reads the saved values. Any error
            ' leaves the form open with its message shown.
            GetUserIdPass()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
