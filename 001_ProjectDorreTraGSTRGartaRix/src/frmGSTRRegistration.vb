''' <summary>
''' Shows and saves the tpsettings rows that GetUserIdPass reads: TPName 'KARVY' for the GST upload
''' and 'EWAYBILL' for the e-way bills.
''' </summary>
Public Class frmGSTRRegistration

    Private Sub frmGSTRRegistration_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dr As SqlClient.SqlDataReader
        Try
            ' Both rows come back in one reader in no set order, so the loop sorts them by TPName
            ' rather than by position.
            dr = gda.GetRecords("select TPName,UserID,Pword,Token,Group_Org,WebSync,[Interval] from tpsettings where TPName in ('KARVY','EWAYBILL')")
            While dr.Read
                ' The match ignores case, and any row that is not KARVY fills the e-way boxes;
                ' with this where clause that can only be EWAYBILL.
                If dr("TPName").ToString.ToUpper = "KARVY" Then
                    txtUserID.Text = dr("UserID").ToString
                    txtPassword.Text = dr("Pword").ToString
                    txtToken.Text = dr("Token").ToString
                    txtOrgName.Text = dr("Group_Org").ToString
                    txtWebSync.Text = dr("WebSync").ToString
                    txtBatch.Text = dr("Interval").ToString
                Else
                    txtEWAYUserID.Text = dr("UserID").ToString
                    txtEWAYPassword.Text = dr("Pword").ToString
                    txtEWAYToken.Text = dr("Token").ToString
                    txtEWAYUrl.Text = dr("WebSync").ToString
                End If
            End While
            dr.Close()
            ' Batch falls back to gBatch when there is no KARVY row or its Interval is NULL, since
            ' ToString turns a NULL into an empty string.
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
            ' The password is saved untrimmed, so leading or trailing spaces stay part of it.
            SaveTPSettings("KARVY", txtUserID.Text.Trim, txtPassword.Text, txtToken.Text.Trim, txtOrgName.Text.Trim, txtWebSync.Text.Trim, lBatch)
            ' The e-way row has no organisation or batch size, so Group_Org is saved empty and
            ' Interval as NULL.
            SaveTPSettings("EWAYBILL", txtEWAYUserID.Text.Trim, txtEWAYPassword.Text, txtEWAYToken.Text.Trim, "", txtEWAYUrl.Text.Trim, DBNull.Value)
            ' GetUserIdPass runs only after both rows are written, so it reads the new values. The
            ' form closes only if every step succeeds.
            GetUserIdPass()
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Updates the row of lTPName, or inserts it when there is none.
    ''' </summary>
    Private Sub SaveTPSettings(ByVal lTPName As String, ByVal lUserID As String, ByVal lPword As String, ByVal lToken As String, ByVal lGroupOrg As String, ByVal lWebSync As String, ByVal lInterval As Object)
        If db.State = ConnectionState.Closed Then Connect()
        ' SqlClient binds parameters by name, so one collection serves both the update and the
        ' insert below whatever their column order.
        Using cmd As New SqlClient.SqlCommand("update tpsettings set UserID = @UserID, Pword = @Pword, Token = @Token, Group_Org = @Group_Org, WebSync = @WebSync, [Interval] = @Interval where TPName = @TPName", db)
            cmd.Parameters.AddWithValue("@UserID", lUserID)
            cmd.Parameters.AddWithValue("@Pword", lPword)
            cmd.Parameters.AddWithValue("@Token", lToken)
            cmd.Parameters.AddWithValue("@Group_Org", lGroupOrg)
            cmd.Parameters.AddWithValue("@WebSync", lWebSync)
            ' lInterval is an Object so that DBNull.Value can pass through for the e-way row.
            cmd.Parameters.AddWithValue("@Interval", lInterval)
            cmd.Parameters.AddWithValue("@TPName", lTPName)
            ' Zero rows updated means no row has this TPName, so one is inserted. If several rows
            ' share the name, all of them are updated.
            If cmd.ExecuteNonQuery() = 0 Then
                cmd.CommandText = "insert into tpsettings(TPName,UserID,Pword,Token,Group_Org,WebSync,[Interval]) values(@TPName,@UserID,@Pword,@Token,@Group_Org,@WebSync,@Interval)"
                cmd.ExecuteNonQuery()
            End If
        End Using
    End Sub
End Class
