' Supplies two shared TLS certificate checks that accept a server certificate only when no SSL
' policy errors are reported. On closing, the form saves three control values as defaults and then
' closes the shared database connection.
Imports Newtonsoft.Json
Imports Newtonsoft
Partial Public Class frmEWAYBILLS
    Inherits System.Windows.Forms.Form

    Public Shared Function ValidateRemoteCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate,
                                                     ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
    End Function
    Public Shared Function ServerCertificateValidationCallback(sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate,
                                                     ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = Net.Security.SslPolicyErrors.None
    End Function

    Private Sub frmEWAYBILLS_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' The combo box is saved by its selected index as text, so having no selection saves "-1".
        UpdateDefaults(Me, cmbHSN, CStr(cmbHSN.SelectedIndex))

        UpdateDefaults(Me, txtLocalCent, txtLocalCent.Text)
        UpdateDefaults(Me, txtRegUnreg, txtRegUnreg.Text)

        ' Closing only when the connection is open skips a connection that is already closed.
        If db.State = ConnectionState.Open Then db.Close()
    End Sub

End Class
