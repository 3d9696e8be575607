''' <summary>
''' Plain data holder for a certificate's identifiers, validity dates and public-certificate detail.
''' </summary>
Public Class Certificado
    Public Property id As String
    Public Property FechaInicioValidez As Date
    Public Property FechaCaducidad As Date
    Public Property DetalleCertPublico As String
    Public Property CERT_ID As String
End Class
