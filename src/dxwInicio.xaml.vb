Imports System.IO
Imports DevExpress.Xpf.Core

''' <summary>
''' Main window: every screen opens as a tab of grupodoc. The menu stays disabled until a user
''' logs in against usuarios; the login sets the session that all screens read. The database
''' server and port are kept in Comun.cap, saved in the user's application data folder.
''' </summary>
Public Class dxwInicio

    Private ReadOnly FicheroConfiguracion As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "GestionBELTERIA", "ConfiguracionAP.xml")

    Public Sub New()
        InitializeComponent()
        Comun.dwi = Me
        Comun.RutaTemporal = Path.Combine(Path.GetTempPath(), "GestionBELTERIA") & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Comun.RutaTemporal)
        If File.Exists(FicheroConfiguracion) Then
            Comun.cap = tsl5.Utilidades.deserializar(File.ReadAllText(FicheroConfiguracion), GetType(ConfiguracionAP))
        Else
            Comun.cap = New ConfiguracionAP With {.ServidorBD = "localhost", .PuertoBD = 3306}
        End If
        tbServidor.Text = Comun.cap.ServidorBD
        tbPuerto.Text = Comun.cap.PuertoBD.ToString
    End Sub

    Private Sub btEntrar_Click(sender As Object, e As RoutedEventArgs)
        Try
            Comun.cap.ServidorBD = tbServidor.Text.Trim
            Comun.cap.PuertoBD = CInt(tbPuerto.Text)
            bdBELTERIA.Utilidades.ServidorBD = Comun.cap.ServidorBD
            bdBELTERIA.Utilidades.PuertoBD = Comun.cap.PuertoBD
            Dim bd = bdBELTERIA.Utilidades.NuevaConexion
            Dim Login = tbUsuario.Text.Trim
            Dim u = bd.usuarios.FirstOrDefault(Function(x) x.Usuario = Login)
            If u Is Nothing OrElse tsl5.crypt.SHA1("GarsaNor." & pbContrasenna.Password) <> u.SHA1Passwd Then
                DXMessageBox.Show("Usuario o contraseña incorrectos", "Atención")
                Return
            End If
            Directory.CreateDirectory(Path.GetDirectoryName(FicheroConfiguracion))
            File.WriteAllText(FicheroConfiguracion, tsl5.Utilidades.Serializar(Comun.cap))
            Dim p = bd.personas.FirstOrDefault(Function(x) x.idUsuario = u.idUsuario)
            bdBELTERIA.Utilidades.dsc = New tsl5.Datos.DatosSesionCliente With {.idUsuario = u.idUsuario}
            bdBELTERIA.Utilidades.idusuario = u.idUsuario
            bdBELTERIA.Utilidades.Usuario = u.Usuario
            bdBELTERIA.Utilidades.idPersona = p?.idPersona
            bdBELTERIA.Utilidades.idOrgano = p?.idOrgano
            bdBELTERIA.Utilidades.OrganosAutorizados = If(bdBELTERIA.Utilidades.idOrgano.HasValue, {bdBELTERIA.Utilidades.idOrgano.Value}.ToList, bd.organos.Select(Function(x) x.idOrgano).ToList)
            spLogin.Visibility = Visibility.Collapsed
            mnPrincipal.IsEnabled = True
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Each menu item's Tag is "Function|Type|OtrosParametros", the FuncionesDinamicas entry
    ''' point, the screen's full type name and the parameters handed to it.
    ''' </summary>
    Private Sub Menu_Click(sender As Object, e As RoutedEventArgs)
        Dim t = CStr(DirectCast(sender, MenuItem).Tag).Split({"|"c}, 3)
        Dim dsc = bdBELTERIA.Utilidades.dsc
        Select Case t(0)
            Case "AbrirAplicacion" : FuncionesDinamicas.AbrirAplicacion(t(1), Me, Comun.dcfg, Comun.dcn, dsc, t(2))
            Case "AbrirApL" : FuncionesDinamicas.AbrirApL(t(1), Me, Comun.dcfg, Comun.dcn, dsc, t(2))
            Case "AbrirAp" : FuncionesDinamicas.AbrirAp(t(1), Me, Comun.dcfg, Comun.dcn, dsc, t(2))
            Case "Salir" : FuncionesDinamicas.Salir(Me, Comun.dcfg, Comun.dcn, dsc, t(2))
        End Select
    End Sub
End Class
