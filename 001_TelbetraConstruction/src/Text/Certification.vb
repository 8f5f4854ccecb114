' Installs a process-wide ServicePointManager callback that accepts a server certificate only when
' no SSL policy errors were reported, for every later HTTPS connection.
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Windows.Forms


Namespace Text
  Public Class Certification
    Public Shared Sub OverrideCertificateValidation()
      ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertValidate
    End Sub
    Private Shared Function RemoteCertValidate(sender As Object, cert As X509Certificate, chain As X509Chain, [error] As SslPolicyErrors) As Boolean
      ' Accept the certificate only if it passed validation
      Return [error] = SslPolicyErrors.None
    End Function
  End Class

End Namespace
