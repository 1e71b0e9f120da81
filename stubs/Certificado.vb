' Stands in for the Certificado library (finds the signing certificate in the user's store).
Imports System.Security.Cryptography.X509Certificates

Namespace Global.Certificado

    Public Class Certificado
        ' The certificate with the given serial number from the user's personal store, or Nothing.
        Public Function buscaPorSerial(serial As String) As X509Certificate2
            Dim loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            loja.Open(OpenFlags.ReadOnly)
            Dim achados = loja.Certificates.Find(X509FindType.FindBySerialNumber, serial.Trim, False)
            loja.Close()
            If achados.Count = 0 Then Return Nothing
            Return achados(0)
        End Function
    End Class

End Namespace
