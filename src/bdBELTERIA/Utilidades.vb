' Session of the logged-in user and the connections every screen opens: the database, the FTP server and the internal service.
Imports System.Configuration
Imports System.Data.Common
Imports System.Data.EntityClient

Public Module Utilidades

    ''' <summary>Database server and port chosen at the start; when set they replace those of the configured connection.</summary>
    Public ServidorBD As String
    Public PuertoBD As Integer

    ' Session, set by the login.
    Public dsc As tsl5.Datos.DatosSesionCliente
    Public idusuario As Integer
    Public Usuario As String
    ''' <summary>Person of the user, and that person's organ (Nothing: not bound to one organ).</summary>
    Public idPersona As Integer?
    Public idOrgano As Integer?
    ''' <summary>Organs whose exit registers the user may list.</summary>
    Public OrganosAutorizados As IEnumerable(Of Integer) = New Integer() {}

    ''' <summary>
    ''' A new context over the connection string gestioncacoaEntities of the application's configuration file, with the
    ''' server and port set at the start. The callers always pass the defaults; the parameters change nothing.
    ''' </summary>
    Public Function NuevaConexion(Optional p1 As Boolean = False, Optional p2 As Boolean = False, Optional p3 As String = "", Optional p4 As Object = Nothing) As gestioncacoaEntities
        Dim ecb As New EntityConnectionStringBuilder(ConfigurationManager.ConnectionStrings("gestioncacoaEntities").ConnectionString)
        If ServidorBD <> "" OrElse PuertoBD > 0 Then
            Dim cb As New DbConnectionStringBuilder With {.ConnectionString = ecb.ProviderConnectionString}
            If ServidorBD <> "" Then cb("server") = ServidorBD
            If PuertoBD > 0 Then cb("port") = PuertoBD
            ecb.ProviderConnectionString = cb.ConnectionString
        End If
        Return New gestioncacoaEntities(ecb.ConnectionString)
    End Function

    ''' <summary>The FTP server's settings, from the enumerations FTP.SERVIDOR, FTP.PUERTO, FTP.USUARIO and FTP.CONTRASENNA (ValorAlfabetico1).</summary>
    Public Function ConfiguraFTP(bd As gestioncacoaEntities) As tsFluentFTP.ConfiguracionFTP
        Dim v = bd.enumeraciones.Where(Function(x) x.Codigo.StartsWith("FTP.")).ToDictionary(Function(x) x.Codigo.ToUpper, Function(x) x.ValorAlfabetico1)
        Dim c As New tsFluentFTP.ConfiguracionFTP With {.Servidor = v("FTP.SERVIDOR"), .Usuario = v("FTP.USUARIO"), .Contrasenna = v("FTP.CONTRASENNA")}
        If v.ContainsKey("FTP.PUERTO") AndAlso v("FTP.PUERTO") <> "" Then c.Puerto = CInt(v("FTP.PUERTO"))
        Return c
    End Function

    ''' <summary>Client of the internal service, which checks the files the FTP server has received.</summary>
    Public Function ObtieneWCFCACOAInterno() As WCFCACOAInterno.WCFCACOAInternoCliente
        Return New WCFCACOAInterno.WCFCACOAInternoCliente
    End Function

    ''' <summary>This program's credentials (client kind n) for the calls to that service.</summary>
    Public Function CreaAutenticador(n As Integer, cliente As WCFCACOAInterno.WCFCACOAInternoCliente) As WCFCACOAInterno.Autenticador
        Return New WCFCACOAInterno.Autenticador(n)
    End Function

End Module
