''' <summary>
''' Implements ICertificatePolicy by ignoring the service point, certificate, request and problem
''' code, so every certificate check it answers succeeds.
''' </summary>
Public Class YurikagoPolicy : Implements System.Net.ICertificatePolicy
    Public Function CheckValidationResult(ByVal srvPoint As System.Net.ServicePoint, ByVal cert As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal request As System.Net.WebRequest, ByVal certificateProblem As Integer) As Boolean Implements System.Net.ICertificatePolicy.CheckValidationResult
        '無条件に有効とする
        Return True
    End Function
End Class
