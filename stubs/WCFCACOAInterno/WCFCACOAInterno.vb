' Stand-in for the outside WCF service WCFCACOAInterno (the maker's in-house server, not rebuilt here) and its
' authenticator. The service answers about files in the FTP server's data folder; this stand-in reads that
' folder as seen from this machine: the server path it is given (e.g. CONF.RUTADATOS & "REGISTRO\ENTRADA\12.pdf.tmp")
' is read with "\" as this system's separator, and a relative one is taken under CarpetaDatos.
Imports System.IO
Imports System.Security.Cryptography

Namespace WCFCACOAInterno

    ''' <summary>Identifies the caller to the service (the constructor takes the kind of client, 1 for this program).</summary>
    Public Class Autenticador
        Public Sub New(Tipo As Integer)
        End Sub
    End Class

    Public Class WCFCACOAInternoCliente
        Public ReadOnly Property CarpetaDatos As String

        ''' <summary>CarpetaDatos: folder for relative server paths; by default the appSetting "CarpetaDatosFTP" of the program's config, else the working folder.</summary>
        Public Sub New(Optional CarpetaDatos As String = Nothing)
            Me.CarpetaDatos = If(CarpetaDatos, If(Configuration.ConfigurationManager.AppSettings("CarpetaDatosFTP"), ""))
        End Sub

        ''' <summary>SHA-256 of the file at that server path, lower-case hex (the form of PKICOAS.PKI_COAS.CalcularHashSHA256).</summary>
        Public Function SHA256Fichero(Autenticador As Autenticador, RutaServidor As String) As String
            If Autenticador Is Nothing Then Throw New UnauthorizedAccessException("Autenticador no válido")
            Using f = File.OpenRead(Path.Combine(CarpetaDatos, RutaServidor.Replace("\"c, Path.DirectorySeparatorChar))), h = SHA256.Create
                Return String.Concat(h.ComputeHash(f).Select(Function(b) b.ToString("x2")))
            End Using
        End Function
    End Class

End Namespace
