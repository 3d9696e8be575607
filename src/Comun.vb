''' <summary>
''' Central helpers that work out a user's permission set for a permission code or id, filter
''' templates by those permissions, store and restore grid layouts in the ficherosconfiguracion
''' table, record error reports in the correos table, upload files over FTP with a hash check, and
''' open user controls in document tabs. The tab-opening methods hand Diseño and the
''' ErrorNoControlado handlers to the tsWPF framework as callbacks, so layout saving and error
''' reporting run through this class whenever an opened control asks for them. Every ObtienePermisos
''' overload applies the same precedence: the full-access user first, then a user-specific
''' authorization, then the user's group, and otherwise nothing. Several methods open their own
''' context through bdBELTERIA.Utilidades.NuevaConexion when none of the right type is given, and
''' several read the current user id from bdBELTERIA.Utilidades.
''' </summary>
Public Class Comun
    ''' <summary>
    ''' The user who gets every permission whatever the stored authorizations say: the appSetting
    ''' "UsuarioAccesoTotal" of the program's config. Empty or missing, no user does.
    ''' </summary>
    Friend Shared ReadOnly UsuarioAccesoTotal As String = If(System.Configuration.ConfigurationManager.AppSettings("UsuarioAccesoTotal"), "")

    ''' <summary>
    ''' Works on a user and authorization lists the caller already holds instead of querying a
    ''' context, which is how ObtienePlantillas checks many templates against one set of loaded
    ''' rows. The full-access name is compared exactly here, case included, while the two overloads
    ''' below lower-case both sides first.
    ''' </summary>
    Public Shared Function ObtienePermisos(Usuario As bdBELTERIA.usuarios, autorizacionesusuarios As List(Of bdBELTERIA.autorizacionesusuarios), autorizacionesgrupos As List(Of bdBELTERIA.autorizacionesgrupos), Codigo As String, idUsuario As Integer) As tsWPF.Permisos
        Dim permisos As New tsWPF.Permisos
        If Usuario.Usuario = UsuarioAccesoTotal AndAlso UsuarioAccesoTotal <> "" Then
            permisos.Consultar = True
            permisos.Eliminar = True
            permisos.Nuevos = True
            permisos.Otros = True
            permisos.Modificar = True
            permisos.Impresion = True
            permisos.Exportar = True
        Else
            ' A user-level row overrides the group completely. If one exists with every Permitir
            ' field False, the result is all False even when the group row allows everything.
            Dim permisosUsuario = (From a In autorizacionesusuarios Where a.permisos.CodigoPermiso = Codigo AndAlso a.idUsuario = idUsuario)
            If permisosUsuario.Count = 0 Then
                ' The group comes from the Usuario object, while the user rows were filtered by
                ' the idUsuario argument, so both must refer to the same user for a consistent
                ' result.
                Dim permisosgrupo = (From g In autorizacionesgrupos Where g.permisos.CodigoPermiso = Codigo AndAlso g.idGrupo = Usuario.idGrupo)
                If permisosgrupo.Count = 0 Then
                    permisos.Consultar = False
                    permisos.Eliminar = False
                    permisos.Nuevos = False
                    permisos.Otros = False
                    permisos.Modificar = False
                    permisos.Impresion = False
                    permisos.Exportar = False
                Else
                    ' When several rows match, the first in list order wins, and each First
                    ' re-scans the filtered list.
                    permisos.Consultar = permisosgrupo.First.PermitirConsultas
                    permisos.Eliminar = permisosgrupo.First.PermitirEliminaciones
                    permisos.Nuevos = permisosgrupo.First.PermitirNuevos
                    permisos.Otros = permisosgrupo.First.OtrosPermisos
                    permisos.Modificar = permisosgrupo.First.PermitirModificaciones
                    permisos.Impresion = permisosgrupo.First.PermitirImpresiones
                    permisos.Exportar = permisosgrupo.First.PermitirExportar
                End If
            Else
                permisos.Consultar = permisosUsuario.First.PermitirConsultas
                permisos.Eliminar = permisosUsuario.First.PermitirEliminaciones
                permisos.Nuevos = permisosUsuario.First.PermitirNuevos
                permisos.Otros = permisosUsuario.First.OtrosPermisos
                permisos.Modificar = permisosUsuario.First.PermitirModificaciones
                permisos.Impresion = permisosUsuario.First.PermitirImpresiones
                permisos.Exportar = permisosUsuario.First.PermitirExportar
            End If
        End If
        Return permisos
    End Function

    ''' <summary>
    ''' Same precedence as the list overload, but users and authorizations are read from bd. The
    ''' user must exist, since First throws otherwise, and names are lower-cased before comparing,
    ''' so "Admin" and "admin" match.
    ''' </summary>
    Public Shared Function ObtienePermisos(bd As bdBELTERIA.gestioncacoaEntities, Codigo As String, idUsuario As Integer) As tsWPF.Permisos
        Dim permisos As New tsWPF.Permisos
        If (From u In bd.usuarios Where u.idUsuario = idUsuario).First.Usuario.ToLower = UsuarioAccesoTotal.ToLower AndAlso UsuarioAccesoTotal <> "" Then
            permisos.Consultar = True
            permisos.Eliminar = True
            permisos.Nuevos = True
            permisos.Otros = True
            permisos.Modificar = True
            permisos.Impresion = True
            permisos.Exportar = True
        Else
            ' Each .First below runs this query again against the store, and without an ordering,
            ' which row is picked among several matches is not fixed.
            Dim permisosUsuario = (From a In bd.autorizacionesusuarios Where a.permisos.CodigoPermiso = Codigo And a.idUsuario = idUsuario)
            If permisosUsuario.Count = 0 Then
                ' The group is looked up only when no user row exists. idGrupo.Value throws
                ' InvalidOperationException for a user with no group, so such a user needs a user
                ' row for this code.
                Dim IdGrupoUsuario = (From u In bd.usuarios Where u.idUsuario = idUsuario).First.idGrupo.Value
                Dim permisosgrupo = (From g In bd.autorizacionesgrupos Where g.permisos.CodigoPermiso = Codigo And g.idGrupo = IdGrupoUsuario)
                If permisosgrupo.Count = 0 Then
                    permisos.Consultar = False
                    permisos.Eliminar = False
                    permisos.Nuevos = False
                    permisos.Otros = False
                    permisos.Modificar = False
                    permisos.Impresion = False
                    permisos.Exportar = False
                Else
                    permisos.Consultar = permisosgrupo.First.PermitirConsultas
                    permisos.Eliminar = permisosgrupo.First.PermitirEliminaciones
                    permisos.Nuevos = permisosgrupo.First.PermitirNuevos
                    permisos.Otros = permisosgrupo.First.OtrosPermisos
                    permisos.Modificar = permisosgrupo.First.PermitirModificaciones
                    permisos.Impresion = permisosgrupo.First.PermitirImpresiones
                    permisos.Exportar = permisosgrupo.First.PermitirExportar
                End If
            Else
                permisos.Consultar = permisosUsuario.First.PermitirConsultas
                permisos.Eliminar = permisosUsuario.First.PermitirEliminaciones
                permisos.Nuevos = permisosUsuario.First.PermitirNuevos
                permisos.Otros = permisosUsuario.First.OtrosPermisos
                permisos.Modificar = permisosUsuario.First.PermitirModificaciones
                permisos.Impresion = permisosUsuario.First.PermitirImpresiones
                permisos.Exportar = permisosUsuario.First.PermitirExportar
            End If
        End If
        Return permisos
    End Function


    ''' <summary>
    ''' Variant keyed by permission id instead of code, with the same precedence and the same group
    ''' requirement as the overload above.
    ''' </summary>
    Public Shared Function ObtienePermisos(bd As bdBELTERIA.gestioncacoaEntities, idPermiso As Integer?, idUsuario As Integer) As tsWPF.Permisos
        Dim permisos As New tsWPF.Permisos
        If (From u In bd.usuarios Where u.idUsuario = idUsuario).First.Usuario.ToLower = UsuarioAccesoTotal.ToLower AndAlso UsuarioAccesoTotal <> "" Then
            permisos.Consultar = True
            permisos.Eliminar = True
            permisos.Nuevos = True
            permisos.Otros = True
            permisos.Modificar = True
            permisos.Impresion = True
            permisos.Exportar = True
        Else
            ' A missing idPermiso gives no permission to anyone except the full-access user,
            ' because that check runs first.
            If Not idPermiso.HasValue Then
                permisos.Consultar = False
                permisos.Eliminar = False
                permisos.Nuevos = False
                permisos.Otros = False
                permisos.Modificar = False
                permisos.Impresion = False
                permisos.Exportar = False
            Else
                Dim permisosUsuario = (From a In bd.autorizacionesusuarios Where a.permisos.idPermiso = idPermiso And a.idUsuario = idUsuario)
                If permisosUsuario.Count = 0 Then
                    Dim IdGrupoUsuario = (From u In bd.usuarios Where u.idUsuario = idUsuario).First.idGrupo.Value
                    Dim permisosgrupo = (From g In bd.autorizacionesgrupos Where g.permisos.idPermiso = idPermiso And g.idGrupo = IdGrupoUsuario)
                    If permisosgrupo.Count = 0 Then
                        permisos.Consultar = False
                        permisos.Eliminar = False
                        permisos.Nuevos = False
                        permisos.Otros = False
                        permisos.Modificar = False
                        permisos.Impresion = False
                        permisos.Exportar = False
                    Else
                        permisos.Consultar = permisosgrupo.First.PermitirConsultas
                        permisos.Eliminar = permisosgrupo.First.PermitirEliminaciones
                        permisos.Nuevos = permisosgrupo.First.PermitirNuevos
                        permisos.Otros = permisosgrupo.First.OtrosPermisos
                        permisos.Modificar = permisosgrupo.First.PermitirModificaciones
                        permisos.Impresion = permisosgrupo.First.PermitirImpresiones
                        permisos.Exportar = permisosgrupo.First.PermitirExportar
                    End If
                Else
                    permisos.Consultar = permisosUsuario.First.PermitirConsultas
                    permisos.Eliminar = permisosUsuario.First.PermitirEliminaciones
                    permisos.Nuevos = permisosUsuario.First.PermitirNuevos
                    permisos.Otros = permisosUsuario.First.OtrosPermisos
                    permisos.Modificar = permisosUsuario.First.PermitirModificaciones
                    permisos.Impresion = permisosUsuario.First.PermitirImpresiones
                    permisos.Exportar = permisosUsuario.First.PermitirExportar
                End If
            End If
        End If
        Return permisos
    End Function


    ''' <summary>
    ''' Returns id and description of the templates the current user may use for the given group
    ''' codes. Templates are read once, authorizations are loaded once, and each template is then
    ''' checked in memory.
    ''' </summary>
    Friend Shared Function ObtienePlantillas(bd As bdBELTERIA.gestioncacoaEntities, Grupos() As String, Optional IncluirTipoListado As Boolean = True) As List(Of tsWPF.Plantilla)
        ' Only the needed columns are projected, plus the permission code and enumeration code
        ' through navigation properties. The query runs at ToList in the loop, after the optional
        ' filter below has been added to it.
        Dim plantillas = From p In bd.plantillas Select New With {p.idPlantilla, p.Descripcion, p.idGrupo, p.idPermiso, p.permisos.CodigoPermiso, p.enumeraciones.Codigo, p.TipoListado}
        ' With IncluirTipoListado False, templates flagged TipoListado are dropped inside the
        ' database query.
        If Not IncluirTipoListado Then
            plantillas = From p In plantillas Where p.TipoListado = False
        End If
        Dim _plantillas As New List(Of tsWPF.Plantilla)
        ' Loads the user whose id is in bdBELTERIA.Utilidades.dsc, plus every user and group
        ' authorization row, so each template's check below runs against these lists through the
        ' list overload of ObtienePermisos.
        Dim uu = (From x In bd.usuarios Where x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario).First
        Dim autu = bd.autorizacionesusuarios.ToList
        Dim autg = bd.autorizacionesgrupos.ToList
        For Each p In plantillas.ToList
            ' A template qualifies only if it has a group and its enumeration code is in Grupos,
            ' which must not be Nothing. A template with no idPermiso needs no permission;
            ' otherwise the user needs Impresion on its permission code. Example: with Grupos =
            ' {"A"}, a template with Codigo "A" and CodigoPermiso "X" appears only if "X" resolves
            ' with Impresion True.
            If p.idGrupo.HasValue AndAlso Grupos.Contains(p.Codigo) Then
                If Not p.idPermiso.HasValue OrElse Comun.ObtienePermisos(uu, autu, autg, p.CodigoPermiso, bdBELTERIA.Utilidades.dsc.idUsuario).Impresion Then
                    ' Only id and description are copied to the result.
                    Dim plantilla As New tsWPF.Plantilla
                    plantilla.idPlantilla = p.idPlantilla
                    plantilla.Descripcion = p.Descripcion
                    _plantillas.Add(plantilla)
                End If
            End If
        Next
        Return _plantillas
    End Function

    Friend Shared Function Diseño(bd As System.Data.Objects.ObjectContext, Operacion As tsWPF.OperacionDiseñoEnum, CodigoAplicacion As String, ByRef DescripcionDiseño As String, ByRef TodosUsuarios As Boolean, DiseñoActual() As Byte) As Byte()
        Try
            Select Case Operacion
                Case tsWPF.OperacionDiseñoEnum.DESERIALIZAGRID
                    Dim ctx As bdBELTERIA.gestioncacoaEntities
                    ' bd is used directly only when its runtime type is exactly
                    ' gestioncacoaEntities. Any other context gets a new connection, so changes
                    ' are saved there and not in the caller's context.
                    If bd.GetType Is GetType(bdBELTERIA.gestioncacoaEntities) Then ctx = bd Else ctx = bdBELTERIA.Utilidades.NuevaConexion
                    Dim fichConf As bdBELTERIA.ficherosconfiguracion = Nothing
                    ' Any followed by First makes two queries. A null or empty description both
                    ' count as the working layout.
                    If ctx.ficherosconfiguracion.Any(Function(x) x.Codigo = CodigoAplicacion And x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario And x.Tipo = "USUARIO-G" And (x.Descripcion Is Nothing OrElse x.Descripcion = "")) Then
                        fichConf = ctx.ficherosconfiguracion.First(Function(x) x.Codigo = CodigoAplicacion And x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario And x.Tipo = "USUARIO-G" And (x.Descripcion Is Nothing OrElse x.Descripcion = ""))
                    End If
                    ' Returns Nothing when the user has no stored working layout for this code.
                    If fichConf Is Nothing Then Return Nothing Else Return fichConf.Configuracion
                Case tsWPF.OperacionDiseñoEnum.RECUPERAR
                    Dim f As tsWPF.dxwDiseñoColumnas
                    Dim ctx As bdBELTERIA.gestioncacoaEntities
                    If bd.GetType Is GetType(bdBELTERIA.gestioncacoaEntities) Then ctx = bd Else ctx = bdBELTERIA.Utilidades.NuevaConexion
                    Dim fichConf As List(Of tsWPF.DiseñoGuardado) = Nothing
                    ' Lists the named designs for this code that are the user's own or shared. The
                    ' dialog shows them as shared when idUsuario is Nothing.
                    Dim consulta = From fc In ctx.ficherosconfiguracion Select fc.idFicheroConfiguracion, fc.idUsuario, fc.Descripcion, fc.Codigo, fc.Tipo Where (Codigo = CodigoAplicacion And Tipo = "USUARIO-G") And (idUsuario Is Nothing OrElse idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario) And Descripcion IsNot Nothing
                    fichConf = (From y In consulta Select New tsWPF.DiseñoGuardado With {.Descripcion = y.Descripcion, .TodosLosUsuarios = Not y.idUsuario.HasValue, .idDiseño = y.idFicheroConfiguracion}).ToList
                    ' DelegadoEliminarPlantilla lets the dialog delete a design, and it does so on
                    ' its own connection rather than ctx.
                    f = New tsWPF.dxwDiseñoColumnas(CodigoAplicacion, DescripcionDiseño, TodosUsuarios, True, fichConf, AddressOf DelegadoEliminarPlantilla)
                    ' On confirmation, the chosen design's bytes are returned and its description
                    ' and sharing flag are copied to the ByRef arguments. On cancel, Nothing is
                    ' returned and the arguments stay unchanged.
                    If f.ShowDialog Then
                        ' _IdDiseño must name an existing row; First throws otherwise.
                        Dim fcElegido = ctx.ficherosconfiguracion.First(Function(x) x.idFicheroConfiguracion = f._IdDiseño)
                        TodosUsuarios = f._TodosLosUsuarios
                        DescripcionDiseño = f._Descripcion
                        Return fcElegido.Configuracion
                    Else
                        Return Nothing
                    End If
                ' Stores the current layout as the working layout, updating the user's existing
                ' row or inserting one with a null description, and returns Nothing.
                Case tsWPF.OperacionDiseñoEnum.GRABAR
                    Dim ctx As bdBELTERIA.gestioncacoaEntities
                    If bd.GetType Is GetType(bdBELTERIA.gestioncacoaEntities) Then ctx = bd Else ctx = bdBELTERIA.Utilidades.NuevaConexion
                    Dim fichConf As bdBELTERIA.ficherosconfiguracion = Nothing
                    If ctx.ficherosconfiguracion.Any(Function(x) x.Codigo = CodigoAplicacion And x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario And x.Tipo = "USUARIO-G" And (x.Descripcion Is Nothing OrElse x.Descripcion = "")) Then
                        fichConf = ctx.ficherosconfiguracion.First(Function(x) x.Codigo = CodigoAplicacion And x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario And x.Tipo = "USUARIO-G" And (x.Descripcion Is Nothing OrElse x.Descripcion = ""))
                    End If
                    If fichConf Is Nothing Then
                        fichConf = New bdBELTERIA.ficherosconfiguracion
                        fichConf.Codigo = CodigoAplicacion
                        fichConf.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario
                        fichConf.Tipo = "USUARIO-G"
                        fichConf.Descripcion = Nothing
                        ctx.AddToficherosconfiguracion(fichConf)
                    End If
                    ' The new bytes replace any previous layout. SaveChanges writes every pending
                    ' change in ctx, including any the caller left in a passed-in context.
                    fichConf.Configuracion = DiseñoActual
                    ctx.SaveChanges()
                    Return Nothing
                ' Saves the layout as a named design chosen in the dialog; nothing is written when
                ' the dialog is cancelled.
                Case tsWPF.OperacionDiseñoEnum.GRABARCOMO
                    Dim f As tsWPF.dxwDiseñoColumnas
                    Dim ctx As bdBELTERIA.gestioncacoaEntities
                    If bd.GetType Is GetType(bdBELTERIA.gestioncacoaEntities) Then ctx = bd Else ctx = bdBELTERIA.Utilidades.NuevaConexion
                    Dim fichConf As List(Of tsWPF.DiseñoGuardado) = Nothing
                    ' The same designs as RECUPERAR lists: not the working layout, nor other types' rows.
                    Dim consulta = From fc In ctx.ficherosconfiguracion Select fc.idFicheroConfiguracion, fc.idUsuario, fc.Descripcion, fc.Codigo, fc.Tipo Where Codigo = CodigoAplicacion And Tipo = "USUARIO-G" And ((idUsuario.HasValue AndAlso idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario) Or idUsuario Is Nothing) And Descripcion IsNot Nothing
                    fichConf = (From y In consulta Select New tsWPF.DiseñoGuardado With {.Descripcion = y.Descripcion, .TodosLosUsuarios = Not y.idUsuario.HasValue, .idDiseño = y.idFicheroConfiguracion}).ToList
                    f = New tsWPF.dxwDiseñoColumnas(CodigoAplicacion, DescripcionDiseño, TodosUsuarios, False, fichConf, AddressOf DelegadoEliminarPlantilla)
                    If f.ShowDialog Then
                        TodosUsuarios = f._TodosLosUsuarios
                        DescripcionDiseño = f._Descripcion
                        Dim fc As bdBELTERIA.ficherosconfiguracion
                        ' With a chosen id, an existing design is overwritten and keeps its stored
                        ' description. Without one, a new row gets the dialog's description.
                        If f._IdDiseño.HasValue Then
                            fc = ctx.ficherosconfiguracion.First(Function(x) x.idFicheroConfiguracion = f._IdDiseño)
                        Else
                            fc = New bdBELTERIA.ficherosconfiguracion
                            ctx.AddToficherosconfiguracion(fc)
                            fc.Codigo = CodigoAplicacion
                            fc.Descripcion = f._Descripcion
                        End If
                        ' Ownership is reset on each save, so overwriting can turn a private
                        ' design into a shared one or back, following the dialog's flag.
                        fc.idUsuario = Nothing
                        If Not f._TodosLosUsuarios Then
                            fc.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario
                        End If
                        fc.Tipo = "USUARIO-G"
                        fc.Configuracion = DiseñoActual
                        ctx.SaveChanges()
                    End If
                    Return Nothing
                ' Every operation value not handled above deletes the current user's working layout
                ' for this code.
                Case Else
                    Dim ctx As bdBELTERIA.gestioncacoaEntities
                    If bd.GetType Is GetType(bdBELTERIA.gestioncacoaEntities) Then ctx = bd Else ctx = bdBELTERIA.Utilidades.NuevaConexion
                    If ctx.ficherosconfiguracion.Any(Function(x) x.Codigo = CodigoAplicacion And x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario And x.Tipo = "USUARIO-G" And (x.Descripcion Is Nothing OrElse x.Descripcion = "")) Then
                        ctx.ficherosconfiguracion.DeleteObject(ctx.ficherosconfiguracion.First(Function(x) x.Codigo = CodigoAplicacion And x.idUsuario = bdBELTERIA.Utilidades.dsc.idUsuario And x.Tipo = "USUARIO-G" And (x.Descripcion Is Nothing OrElse x.Descripcion = "")))
                        ctx.SaveChanges()
                    End If
                    Return Nothing
            End Select
        Catch ex As Exception
            ' Throw rethrows the same exception with its stack trace, so callers see every failure
            ' from the operations unchanged.
            Throw
        End Try
    End Function


    ''' <summary>
    ''' Builds an error report for ex and stores it as a mail record through GeneraRegistroCorreo.
    ''' With bd Nothing, a new connection is opened, which is how the ErrorNoControlado handlers
    ''' call it. Any failure while building or storing the report is shown in a DevExpress message
    ''' box instead of being thrown, so reporting one error does not raise a second one to the
    ''' caller.
    ''' </summary>
    Public Shared Sub GeneraRegistroCorreoExcepcion(bd As bdBELTERIA.gestioncacoaEntities, ex As System.Exception, Rutina As String)
        Try
            If bd Is Nothing Then bd = bdBELTERIA.Utilidades.NuevaConexion
            ' The user id comes from bdBELTERIA.Utilidades.idusuario. First throws if there is no
            ' such user, which ends in the message box.
            Dim Cuerpo As String = "Usuario: " & (From x In bd.usuarios Where x.idUsuario = bdBELTERIA.Utilidades.idusuario).First.Nombre
            Dim StackTrace = "Tipo excepción: " & ex.ToString & vbCrLf
            Dim ex2 = ex
            ' Do...Loop While runs the body before testing, so ex's own trace is always added,
            ' followed by the trace of each inner exception in turn, each on its own line. ex must
            ' not be Nothing.
            Do
                StackTrace &= ex2.StackTrace & vbCrLf
                ex2 = ex2.InnerException
            Loop While Not IsNothing(ex2)
            If StackTrace <> "" Then
                Cuerpo &= vbCrLf & "StackTrace: " & StackTrace
            End If
            ' The sending account is looked up by its fixed Codigo, and First throws when no such
            ' account exists.
            Dim cta = (From c In bd.cuentascorreo Where c.Codigo = "JALBEREN").First
            GeneraRegistroCorreo(bd, "Mensaje Automático. Error en " & Rutina, Cuerpo, cta, "errores@proveedor.example")
        Catch exe As Exception
            DevExpress.Xpf.Core.DXMessageBox.Show(exe.Message & vbCrLf & exe.StackTrace, "Error Generando Correo Excepcion")
        End Try
    End Sub

    ''' <summary>
    ''' Stores the message as a new correos row, with sender and reply-to both set to the account's
    ''' Remitente and the creation time taken from tsl5.bbdd.AhoraMysql; nothing here sends it.
    ''' SaveChanges commits every pending change in bd, not only this row. Failures are written to
    ''' Debug output and rethrown.
    ''' </summary>
    Friend Shared Sub GeneraRegistroCorreo(bd As bdBELTERIA.gestioncacoaEntities, Asunto As String, Cuerpo As String, cuenta As bdBELTERIA.cuentascorreo, Destinatario As String)
        Try
            Dim CorreoRegistro As New bdBELTERIA.correos
            With CorreoRegistro
                .Asunto = Asunto
                .Cuerpo = Cuerpo
                .Destinatario = Destinatario
                .DireccionRespuesta = cuenta.Remitente
                .FechaCreacion = tsl5.bbdd.AhoraMysql(bd)
                .idcuenta = cuenta.idCuenta
                .Remitente = cuenta.Remitente
            End With
            bd.correos.AddObject(CorreoRegistro)
            bd.SaveChanges()
        Catch ex As Exception
            Debug.Write(ex.Message)
            Throw
        End Try
    End Sub

    Public Shared Property cap As New ConfiguracionAP

    ''' <summary>
    ''' Shared client configuration and connection data. AbrirUcCL has parameters with the same
    ''' names, which shadow these inside it.
    ''' </summary>
    Friend Shared dcfg As New tsl5.Datos.DatosConfiguracionCliente
    Friend Shared dcn As New tsl5.Datos.DatosConexionCliente

    ''' <summary>
    ''' Shared text, empty until assigned. Every Abrir method's OtrosParametros parameter shadows
    ''' it.
    ''' </summary>
    Friend Shared OtrosParametros As String = ""

    Public Shared RutaTemporal As String


    ''' <summary>
    ''' Opens Aplicacion in DocumentGroup through tsWPF.ApCabLin.AbrirUcCL, wiring Diseño as the
    ''' layout callback and ErrorNoControladoApCL for unhandled errors. dcfg, dcn and
    ''' OtrosParametros here are the arguments, not the shared fields, and default to Nothing or
    ''' empty.
    ''' </summary>
    Friend Shared Sub AbrirUcCL(Aplicacion As tsWPF.IApCabLin, DocumentGroup As DevExpress.Xpf.Docking.DocumentGroup, Optional TagsApARefrescar() As String = Nothing, Optional dcfg As tsl5.Datos.DatosConfiguracionCliente = Nothing, Optional dcn As tsl5.Datos.DatosConexionCliente = Nothing, Optional NumeroBD As Integer = 0, Optional dsc As tsl5.Datos.DatosSesionCliente = Nothing, Optional OtrosParametros As String = "", Optional ValorCampoIndice As Object = Nothing, Optional SoloUnNuevo As Boolean = True)
        tsWPF.ApCabLin.AbrirUcCL(Aplicacion, DocumentGroup, TagsApARefrescar, dcfg, dcn, NumeroBD, dsc, OtrosParametros, ValorCampoIndice, SoloUnNuevo, Nothing, AddressOf Diseño, AddressOf Comun.ErrorNoControladoApCL)
    End Sub

    ''' <summary>
    ''' Forwards to tsWPF.ApLineas.AbrirUcL with ErrorNoControladoApL as the error callback. The
    ''' layout callback is the caller's FuncionDiseño, which defaults to Nothing, rather than
    ''' Diseño.
    ''' </summary>
    Friend Shared Sub AbrirUcL(uc As tsWPF.IApLineas, DocumentGroup As DevExpress.Xpf.Docking.DocumentGroup, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, NumeroBD As Integer, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String, Optional EditarEnDobleClick As Boolean = True, Optional FuncionAyuda As tsWPF.ApCabLin.Ayuda = Nothing, Optional FuncionDiseño As tsWPF.ApCabLin.Diseño = Nothing)
        tsWPF.ApLineas.AbrirUcL(uc, DocumentGroup, dcfg, dcn, dsc, OtrosParametros, EditarEnDobleClick, FuncionAyuda, FuncionDiseño, AddressOf ErrorNoControladoApL, Nothing)
    End Sub

    ''' <summary>
    ''' Opens uc in a tab of dwi.grupodoc, so dwi must already be assigned, with Diseño and
    ''' ErrorNoControladoAp as the callbacks.
    ''' </summary>
    Friend Shared Sub AbrirAP(ByVal uc As tsWPF.tsUserControl, idAp As String, OtrosParametros As String)
        uc.AbreAplicacionEnPestaña(dwi.grupodoc, Nothing, AddressOf Diseño, AddressOf ErrorNoControladoAp, OtrosParametros, Nothing, True)
    End Sub
    ''' <summary>
    ''' Makes the same call as AbrirAP.
    ''' </summary>
    Friend Shared Sub Abrirtsuc(ByVal uc As tsWPF.tsUserControl, OtrosParametros As String)
        uc.AbreAplicacionEnPestaña(dwi.grupodoc, Nothing, AddressOf Diseño, AddressOf ErrorNoControladoAp, OtrosParametros, Nothing, True)
    End Sub

    ''' <summary>
    ''' Delete callback for the design dialog: removes the design row by id on a fresh connection
    ''' and saves at once. First throws if the id no longer exists.
    ''' </summary>
    Private Shared Sub DelegadoEliminarPlantilla(idDiseño As Integer)
        Dim ctx = bdBELTERIA.Utilidades.NuevaConexion
        ctx.ficherosconfiguracion.DeleteObject(ctx.ficherosconfiguracion.First(Function(x) x.idFicheroConfiguracion = idDiseño))
        ctx.SaveChanges()
    End Sub

    Public Enum Esquinas
        INFERIOR_IZQUIERDA
        INFERIOR_DERECHA
        SUPERIOR_IZQUIERDA
        SUPERIOR_DERECHA
    End Enum

    ''' <summary>
    ''' Window whose grupodoc receives the tabs opened by AbrirAP and Abrirtsuc.
    ''' </summary>
    Public Shared dwi As dxwInicio

    ''' <summary>
    ''' Uploads FicheroOrigen and returns the local file's SHA-256. The file goes to a .tmp name
    ''' first, and a WCF service hashes the uploaded copy. Only when that hash equals the local one
    ''' is any existing FicheroDestino deleted and the temp file renamed to it, so the destination
    ''' is replaced only by a verified upload.
    ''' </summary>
    Friend Shared Function EnviaFicheroFTP(bd As bdBELTERIA.gestioncacoaEntities, FicheroOrigen As String, FicheroDestino As String) As String
        Dim nIntentos As Integer
        Dim FicheroDestinoOrigen As String = FicheroDestino & ".tmp"
        ' The server-side path is the long text value of the CONF.RUTADATOS enumeration, then
        ' REGISTRO\, then the temp name with slashes turned into backslashes. Example:
        ' FicheroDestino "a/b.pdf" gives "a/b.pdf.tmp" and the path ending "REGISTRO\a\b.pdf.tmp".
        ' This is built before the retry label, so a failure here is not retried.
        Dim RutaSFTP = (From x In bd.enumeraciones Where x.Codigo = "CONF.RUTADATOS").First.ValorAlfabeticoLargo & "REGISTRO\" & FicheroDestinoOrigen.Replace("/", "\")
' Any exception inside the Try, a hash mismatch included, jumps back here, and the FTP setup,
' upload and hash check are all redone.
Reintento: Try
            Dim sftp = bdBELTERIA.Utilidades.ConfiguraFTP(bd)
            tsFluentFTP.ftp.EnviaFichero(FicheroOrigen, FicheroDestinoOrigen, sftp)
            Dim wcfBELTERIA = bdBELTERIA.Utilidades.ObtieneWCFCACOAInterno
            Dim a = bdBELTERIA.Utilidades.CreaAutenticador(1, wcfBELTERIA)
            Dim shaLocal = PKICOAS.PKI_COAS.CalcularHashSHA256(FicheroOrigen)
            ' The hashes must match as strings, so both sides have to produce the same text
            ' format.
            Dim ok = wcfBELTERIA.SHA256Fichero(a, RutaSFTP) = shaLocal
            If ok Then
                If tsFluentFTP.ftp.ExisteFichero(FicheroDestino, sftp) Then tsFluentFTP.ftp.EliminaFichero(FicheroDestino, sftp)
                tsFluentFTP.ftp.RenombraFichero(FicheroDestinoOrigen, FicheroDestino, sftp)
            Else
                Throw New Exception("Hash no coincide")
            End If
            Return shaLocal
        Catch exc As Exception
            ' nIntentos starts at 0 and counts failures. Failures 1 to 5 update the splash text
            ' and retry, and the sixth rethrows, so at most six attempts are made.
            nIntentos += 1
            If nIntentos > 5 Then Throw
            DevExpress.Xpf.Core.DXSplashScreen.SetState("Enviando fichero al servidor. Intento nº " & nIntentos.ToString)
            GoTo Reintento
        End Try
    End Function

    ''' <summary>
    ''' Unhandled-error callbacks for the tsWPF framework. Each one reports the exception through
    ''' GeneraRegistroCorreoExcepcion, naming the control's type as the routine, and passes Nothing
    ''' so a new connection is used.
    ''' </summary>
    Friend Shared Sub ErrorNoControladoApCL(Aplicacion As tsWPF.ApCabLin, ex As Exception)
        Comun.GeneraRegistroCorreoExcepcion(Nothing, ex, Aplicacion.uc.GetType.ToString)
    End Sub
    Friend Shared Sub ErrorNoControladoApL(Aplicacion As tsWPF.ApLineas, ex As Exception)
        Comun.GeneraRegistroCorreoExcepcion(Nothing, ex, Aplicacion.uc.GetType.ToString)
    End Sub
    Friend Shared Sub ErrorNoControladoAp(Aplicacion As tsWPF.tsUserControl, ex As Exception)
        Comun.GeneraRegistroCorreoExcepcion(Nothing, ex, Aplicacion.GetType.ToString)
    End Sub

    ''' <summary>
    ''' Makes the same report for callers that name the origin themselves.
    ''' </summary>
    Friend Shared Sub ErrorNoControlado(Origen As String, ex As Exception)
        Comun.GeneraRegistroCorreoExcepcion(Nothing, ex, Origen)
    End Sub
End Class
