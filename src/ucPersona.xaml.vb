Imports System.Windows
Imports System.Data.Objects
Imports DevExpress.Xpf.Editors
Imports tsWPF
Imports tsl5.Extensiones
Imports bdBELTERIA


''' <summary>
''' The control edits one personas record inside an ApCabLin host. EstableceApCabLin must set apCL
''' and ObtieneContexto must create bd before permissions, lists or records can load, because those
''' members read both fields. The host's events (validation, before and after save, delete, print,
''' action and state change) are handled below.
''' </summary>
Public Class ucPersona
    Implements tsWPF.IApCabLin
    ''' <summary>
    ''' Created by ObtieneContexto. The lists, record, certificate and template queries and the raw
    ''' user delete all go through this one context, so the edited entity and its login stay tracked
    ''' by it.
    ''' </summary>
    Private bd As gestioncacoaEntities
    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below bind to the host. It is assigned only in
    ''' EstableceApCabLin.
    ''' </summary>
    Private WithEvents apCL As ApCabLin
    Private idPersona As Integer
    ''' <summary>
    ''' Holds the login id the record had on entering edit state or after the last save, and Nothing
    ''' for a new record. AntesGuardar uses it to skip the record's own login in the duplicate
    ''' check, and to detect a login that has since been removed.
    ''' </summary>
    Private idUsuario As Integer?
    Private Sub CambiarContrasenna_Click(sender As Object, e As RoutedEventArgs)
    End Sub
    ''' <summary>
    ''' Only the documentoidentidad field is handled. The value is passed through CalculoLetraCif,
    ''' and if the result differs from the upper-cased input, it is written both to the entity and
    ''' to ValorOriginalCambiado. Passing it ByRef lets the editor show the corrected value.
    ''' </summary>
    Private Sub ucpersona_ValidarControl(sender As Object, e As ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        ' The sender is read late-bound through its parent. Editors without PropiedadesTS are not
        ' validated.
        Dim p = CType(sender.parent.propiedadests, PropiedadesTS)
        If Not p Is Nothing Then
            Dim personas = CType(apCL.DataContext, bdBELTERIA.personas)
            Select Case p.NombreCampo.ToLower
                Case "documentoidentidad"
                    If Not e.Value Is Nothing Then
                        Dim DocumentoIdentidad = tsl5.Utilidades.CalculoLetraCif(e.Value)
                        ' The comparison is against the upper-cased input, so an entry that
                        ' differs from the result only in letter case is left as typed.
                        If DocumentoIdentidad <> e.Value.ToString.ToUpper Then
                            personas.DocumentoIdentidad = DocumentoIdentidad
                            ValorOriginalCambiado = DocumentoIdentidad
                        End If
                    End If
            End Select
        End If
    End Sub

#Region "Interface IApCabLin"
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Persona"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idPersona"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "personas"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto
        ' The connection data argument is not used, and each call replaces bd with a new context.
        bd = NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        ' Rights for the "AP.PERSONAS" key, checked for the host's user.
        Return Comun.ObtienePermisos(bd, "AP.PERSONAS", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim personas = CType(apCL.DataContext, bdBELTERIA.personas)
        Return personas.Nombre & " " & personas.Apellidos
    End Function

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        cbGrupo.ItemsSource = (From x In bd.gruposusuarios).ToList
        ' Only organos with no FechaBaja are offered.
        cbOrgano.ItemsSource = (From x In bd.organos Where x.FechaBaja Is Nothing).ToList
        apCL.ContenedorCL.cbPlantillas.ItemsSource = Comun.ObtienePlantillas(bd, {"GRUPLA.XHTML"})
        ' The administrator check uses Utilidades.idusuario, not the host's user.
        Dim permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", Utilidades.idusuario)
        ' Only users with Otros get the action list, and action 1 is preselected. Action 1 is run
        ' by apCL_EjecutarAccion.
        If permisos.Otros Then
            Dim lst As New List(Of Accion) From {New Accion With {.idAccion = 1, .Descripcion = "IMPORTAR CERTIFICADO"}}
            apCL.ContenedorCL.cbAcciones.ItemsSource = lst
            apCL.ContenedorCL.beAcciones.EditValue = lst.First.idAccion
        End If
    End Sub

    ''' <summary>
    ''' A Nothing index means a new record; any other value is converted with CInt and loaded. First
    ''' throws if no row has that id.
    ''' </summary>
    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim personas As bdBELTERIA.personas
        If ValorCampoIndice Is Nothing Then
            ''''ACCIÓN NUEVO'''
            personas = New bdBELTERIA.personas
            ' Date.Now.Date drops the time, so FechaAlta holds today at midnight.
            personas.FechaAlta = Date.Now.Date
            lgDatosUsuarios.DataContext = Nothing
        Else
            ''''ACCIÓN EDITAR'''
            Dim id = CInt(ValorCampoIndice)
            personas = (From p In bd.personas Where p.idPersona = id).First
            If Not personas.usuarios Is Nothing Then
                lgDatosUsuarios.DataContext = personas.usuarios
            End If
            ' Certificates are matched by the record's DocumentoIdentidad.
            gcCertificados.ItemsSource = ObtieneListaCertificadosPersonal(personas.DocumentoIdentidad)
            ' The login panel is editable only while AccesoAlPrograma is set.
            lgDatosUsuarios.IsEnabled = personas.AccesoAlPrograma
        End If
        ' The record is stored on the host before returning, since every handler below reads it
        ' back from apCL.DataContext.
        apCL.DataContext = personas
        Return personas
    End Function


    ''' <summary>
    ''' Rows from bd, not bdAux, with DNI equal to NIF and Tipo "PFX" or "CERTIFICADO" are mapped
    ''' one to one. Both id and CERT_ID receive CERT_ID. On any error the host is told, then a new
    ''' exception carrying only the message is thrown.
    ''' </summary>
    Function ObtieneListaCertificadosPersonal(NIF As String) As List(Of Certificado)
        Dim bdAux As gestioncacoaEntities = Nothing
        Try
            Dim lst As New List(Of Certificado)
            Dim qCertificados As IEnumerable(Of certificados) = (From x In bd.certificados
                                                                 Where x.DNI = NIF And (x.Tipo = "PFX" Or x.Tipo = "CERTIFICADO")).ToList

            For Each q In qCertificados
                Dim c As New Certificado
                c.id = q.CERT_ID
                c.FechaInicioValidez = q.Fecha_Validez
                c.FechaCaducidad = q.Fecha_Caducidad
                c.CERT_ID = q.CERT_ID
                ' The detail is three lines: Observaciones, then "VÁLIDO DESDE " plus the start
                ' date, then "VÁLIDO HASTA " plus the expiry date.
                c.DetalleCertPublico = q.Observaciones & vbCrLf & "VÁLIDO DESDE " & q.Fecha_Validez & vbCrLf & "VÁLIDO HASTA " & q.Fecha_Caducidad
                lst.Add(c)
            Next
            Return lst
        Catch ex As Exception
            ErrorNoControladoApCL(apCL, ex)
            Throw New Exception(ex.Message)
        End Try
    End Function

#End Region

    Private Sub btRotar_Click(sender As Object, e As RoutedEventArgs)
        Dim personas As bdBELTERIA.personas = apCL.DataContext
    End Sub

    Private Sub apCL_ImprimirPlantilla(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idPlantilla As Integer) Handles apCL.ImprimirPlantilla
        ' The report gets a one-item list holding the current record as its data source.
        Dim lst As New List(Of bdBELTERIA.personas) From {apCL.DataContext}
        Dim xt As New DevExpress.XtraReports.UI.XtraReport
        ' The layout bytes come from the ficheros.Fichero of the chosen plantilla. First throws if
        ' idPlantilla matches no row.
        xt.LoadLayout(New IO.MemoryStream(bd.plantillas.First(Function(x) x.idPlantilla = idPlantilla).ficheros.Fichero))
        xt.DataSource = lst
        DevExpress.Xpf.Printing.PrintHelper.ShowPrintPreview(Me, xt)
    End Sub

    Private Sub apCL_DespuesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, Cancelar As Boolean) Handles apCL.DespuesGuardar
        Dim personas As bdBELTERIA.personas = apCL.DataContext
        ' Reloads idUsuario after the save, so the next save treats a login created now as
        ' existing.
        idUsuario = personas.idUsuario
    End Sub

    ''' <summary>
    ''' Errors go into MensajesError under fixed keys and each sets Cancelar. The order is: login
    ''' code present and unique, group set, email if ReceptorRegistroEntrada, then password checks.
    ''' The password checks run only when no earlier error was recorded.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar
        Dim personas As bdBELTERIA.personas = apCL.DataContext
        If Not personas.usuarios Is Nothing Then
            If personas.usuarios.Usuario.NothingAVacio = "" Then
                MensajesError = New Hashtable
                MensajesError.Add("Almacenar-Usuario", "El código de usuario es obligatorio")
                Cancelar = True
            Else
                ' A login with the same code blocks the save unless its id is the one in
                ' idUsuario. For a new record, any match blocks it.
                If (From x In bd.usuarios Where x.Usuario = personas.usuarios.Usuario And (idUsuario.HasValue = False OrElse x.idUsuario <> idUsuario)).Any Then
                    MensajesError = New Hashtable
                    MensajesError.Add("Almacenar-Usuario", "Ya existe una persona con ese código de usuario")
                    Cancelar = True
                End If
            End If
            If Not personas.usuarios.idGrupo.HasValue Then
                ' The table is created only when still Nothing, so messages added earlier are
                ' kept.
                If MensajesError Is Nothing Then
                    MensajesError = New Hashtable
                End If
                MensajesError.Add("Almacenar-Grupo", "El Grupo de usuario es obligatorio")
                Cancelar = True
            End If
        End If
        If personas.ReceptorRegistroEntrada = True And personas.CorreoElectronico.NothingAVacio = "" Then
            If MensajesError Is Nothing Then
                MensajesError = New Hashtable
            End If
            MensajesError.Add("Almacenar-Email", "El email es obligatorio si es receptor de registro de entrada")
            Cancelar = True
        End If
        If Not personas.usuarios Is Nothing Then
            If MensajesError Is Nothing Then
                With personas.usuarios
                    Dim passwd = TryCast(pbeContraseña.EditValue, String)
                    ' An empty stored hash means the login has no password yet, so one must be
                    ' typed. With a stored hash, a blank entry keeps the old password.
                    If .SHA1Passwd.NothingAVacio = "" Then
                        If passwd = "" Then
                            MensajesError = New Hashtable
                            MensajesError.Add("Almacenar-Contraseña", "La contraseña es obligatoria")
                            Cancelar = True
                        End If
                    End If
                    If Not passwd = "" Then
                        Dim repeticion = TryCast(pbeRepeticion.EditValue, String)
                        ' The typed password must equal the repetition. If it does, the SHA1 of a
                        ' fixed prefix plus the password replaces SHA1Passwd.
                        If Not passwd = repeticion Then
                            MensajesError = New Hashtable
                            MensajesError.Add("Almacenar-Repeticion", "La contraseña no coincide con la repetición")
                            Cancelar = True
                        Else
                            Dim sha1 = tsl5.crypt.SHA1("GarsaNor." & passwd)
                            .SHA1Passwd = sha1
                        End If
                    End If
                End With
            End If
        End If

        '' si habia usuario y se le elimina que quite el usuario en la tabla
        ' Only when no check above has cancelled the save.
        If idUsuario.HasValue And personas.usuarios Is Nothing And Not Cancelar Then
            ' This runs only when the record had a login that is now unlinked and nothing
            ' cancelled the save. ExecuteStoreCommand sends {0} as a parameter, and the row is
            ' deleted immediately rather than with the pending save.
            Dim com As String = "DELETE FROM Usuarios WHERE idUsuario={0}"
            bd.ExecuteStoreCommand(com, idUsuario.Value)
        Else
            If Not personas.usuarios Is Nothing Then
                ' On every other save, the login's Nombre is refreshed from ApellidosNombre.
                personas.usuarios.Nombre = personas.ApellidosNombre

            End If
        End If

    End Sub

    Private Sub ceAcceso_Cambiado(sender As Object, e As RoutedEventArgs)
        ' Does nothing until the host and a record are present.
        If Not apCL Is Nothing Then
            If Not apCL.DataContext Is Nothing Then
                Dim personas As bdBELTERIA.personas = apCL.DataContext
                If personas.AccesoAlPrograma = True Then
                    ' An existing login is reused; a new one is created only if missing.
                    If personas.usuarios Is Nothing Then personas.usuarios = New bdBELTERIA.usuarios
                    lgDatosUsuarios.DataContext = personas.usuarios
                Else
                    ' The login goes with the access: a saved one is deleted on saving, one just added is dropped.
                    Dim u = personas.usuarios
                    personas.usuarios = Nothing
                    If u IsNot Nothing AndAlso u.EntityState = EntityState.Added Then bd.Detach(u)
                    lgDatosUsuarios.DataContext = Nothing
                End If
                lgDatosUsuarios.IsEnabled = personas.AccesoAlPrograma
            End If
        End If
    End Sub

    ''' <summary>
    ''' Entering edit state (ED) records the login id, and a new record (NU) clears it. Other states
    ''' leave idUsuario as it was.
    ''' </summary>
    Private Sub apCL_EstadoCambiado(EstadoAnterior As tsWPF.EstadosCablin, EstadoNuevo As tsWPF.EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo
            Case EstadosCablin.ED
                Dim personas = CType(apCL.DataContext, bdBELTERIA.personas)
                idUsuario = personas.idUsuario
            Case EstadosCablin.NU
                idUsuario = Nothing
        End Select
    End Sub

    Private Sub apCL_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        Select Case idAccion
            Case 1
                ' The record is saved first. The certificate import and the UC refresh run only
                ' when Guardar returns False.
                If Not apCL.Guardar(sender, Nothing, False, False) Then
                    Dim sel = CType(apCL.DataContext, bdBELTERIA.personas)
                    Enlace_PKI.GuardaCertificado(bd, sel, bd.ip)
                    apCL.RefrescaUC(True, False)
                End If
        End Select
    End Sub

    Private Sub apCL_AntesEliminar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesEliminar
        Dim personas = CType(apCL.DataContext, bdBELTERIA.personas)
        ' A record with any firmantesregistro rows cannot be deleted. The message is shown
        ' directly and MensajesError is not set.
        If personas.firmantesregistro.Any Then
            DevExpress.Xpf.Core.DXMessageBox.Show("No se puede eliminar la persona ya que es firmante de registros.", "Atención")
            Cancelar = True
        End If
    End Sub
End Class
