' Edits one incoming-register record (registroentrada) inside an ApCabLin header/line container,
' which reaches it through the IApCabLin members and through the events handled below.
' EstableceApCabLin must run before anything touches apCL, and ObtieneContexto must run before any
' query, because every other member reads the apCL and bd fields they set. ObtieneDataContext
' either builds a new record, loads a stored one, or rebuilds a historic snapshot from serialized
' logs; the remitentes grid binds to the record, and the destinatarios grid is rebuilt from
' persons. Before a save, the selected destinatario rows are synced into the record and, when
' editing, the stored state is written to logs. After a save, a chosen PDF is stamped for preview
' and uploaded by FTP.
Imports bdBELTERIA
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports Microsoft.Win32
Imports System.Data.Objects
Imports System.IO
Imports System.Windows
Imports tsFluentFTP
Imports tsl5.Extensiones
Imports tsl5.Utilidades
Imports tsWPF
Imports bbdd = tsl5.bbdd

Public Class ucRegistroEntrada
    Implements IApCabLin
    ''' <summary>
    ''' Entity context created by ObtieneContexto and shared by every query, SaveChanges and
    ''' DeleteObject in this control, and passed to the static document viewers; the bound record
    ''' and its child rows are tracked here.
    ''' </summary>
    Dim bd As gestioncacoaEntities
    ''' <summary>
    ''' Container that hosts this control, set by EstableceApCabLin; WithEvents lets the Handles
    ''' clauses below receive its events, and its DataContext holds the current registroentrada that
    ''' the handlers cast and edit.
    ''' </summary>
    WithEvents apCL As ApCabLin
    Friend idRegistroEntrada As Integer?
    ''' <summary>
    ''' When set, the control shows a historic snapshot: ObtieneDataContext rebuilds the record from
    ''' that log, EstableceReceptoresRE looks persons and correos up in bd by id, and entering
    ''' Editar state makes the view read-only.
    ''' </summary>
    Friend idLog As Integer?
    ''' <summary>
    ''' List handed to each dxwSeleccionaEntidad dialog opened from the remitentes grid buttons.
    ''' </summary>
    Private Property Ents As List(Of entidades)

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Registro de entrada "
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idRegistroEntrada"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "registroentrada"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    ''' <summary>
    ''' Only the idlog column reacts: it opens a new tab with another instance of this control whose
    ''' idLog is the current log row. Because lg.idLog is also passed as the index value,
    ''' ObtieneDataContext sees a non-Nothing value and takes its snapshot branch; for log 57 the
    ''' extra parameter is "idap=LOG-57".
    ''' </summary>
    Private Sub apCL_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
        Select Case Celda.Column.FieldName.ToLower
            Case "idlog"
                Dim lg = DirectCast(gcLogs.CurrentItem, logs)
                Dim idLogActual = lg.idLog
                Dim uccl = New ucRegistroEntrada()
                uccl.idLog = lg.idLog
                ' The hosting window must be a dxwInicio, since its grupodoc is where the new tab
                ' is opened; any other window type makes DirectCast throw.
                Dim vp = DirectCast(Window.GetWindow(Me), dxwInicio)
                AbrirUcCL(uccl, vp.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, "idap=LOG-" & idLogActual.ToString, lg.idLog, True)
        End Select
    End Sub

    ''' <summary>
    ''' The dcn argument is not used; a new context is always created and kept in bd, which
    ''' ObtienePermisos, ObtieneDataContext and every handler then rely on.
    ''' </summary>
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto
        bd = Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        ' Permissions come from the "AP.ADMINISTRATIVOS" profile of the session user, but Eliminar
        ' is forced off afterwards, so records can never be deleted from this control whatever the
        ' profile allows.
        Dim p = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", apCL.dsc.idUsuario)
        p.Eliminar = False
        Return p
    End Function

    ''' <summary>
    ''' Builds the tab title from an optional snapshot prefix plus the register number, falling back
    ''' to the id. For example, idLog 57 with an empty NumeroRegistro and id 120 gives "Histórico nº
    ''' 57 id: 120"; with no idLog the result starts with a space.
    ''' </summary>
    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim re = DirectCast(apCL.DataContext, registroentrada)
        Dim Titulo = ""
        If idLog.HasValue Then Titulo = "Histórico nº " & idLog.ToString
        If re.NumeroRegistro.NothingAVacio = "" Then
            Return Titulo & " id: " & re.idRegistroEntrada.ToString
        Else
            Return Titulo & " " & re.NumeroRegistro
        End If
    End Function

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        Dim ns = DirectCast(apCL.DataContext, registroentrada)
        Dim tipos As List(Of tiposregistroentrada)
        Dim acciones As List(Of Accion)
        ' Types offered are the active ones plus the one already on the record, so a retired type
        ' still displays, and only those with no organ or the record's organ.
        tipos = (From x In bd.tiposregistroentrada
                 Where (x.FechaBaja Is Nothing OrElse x.idTipoRegistroEntrada = ns.idTipoRegistroEntrada) _
                   And (x.idOrgano Is Nothing OrElse x.idOrgano = ns.idOrgano)).ToList
        cbTipo.ItemsSource = tipos
        ' When the session has no idOrgano every organ is listed; otherwise only that organ.
        ' ToList runs before Where, so the filter is applied in memory.
        cbOrgano.ItemsSource = bd.organos.ToList.Where(Function(x) Utilidades.idOrgano Is Nothing OrElse x.idOrgano = Utilidades.idOrgano).ToList
        cbRemitente.ItemsSource = (From x In bd.entidades
                                   Where x.FechaBaja Is Nothing
                                   Order By x.RazonSocial).ToList
        cbPosicion.ItemsSource = tsl5.DescripcionValor.EnumADescripcionValor(GetType(Comun.Esquinas), Nothing)
        ' The idAccion values 1 to 3 are the cases handled in apCL_EjecutarAccion, and the first
        ' action is preselected in beAcciones.
        acciones = New List(Of Accion)
        acciones.Add(New Accion With {.idAccion = 1, .Descripcion = "VISUALIZAR DOCUMENTO REGISTRADO"})
        acciones.Add(New Accion With {.idAccion = 2, .Descripcion = "VISUALIZAR DOCUMENTO ORIGINAL"})
        acciones.Add(New Accion With {.idAccion = 3, .Descripcion = "ANULAR REGISTRO ACTUAL CON UN REGISTRO NUEVO"})
        apCL.ContenedorCL.cbAcciones.ItemsSource = acciones
        apCL.ContenedorCL.cbAcciones.ItemsSource = acciones
        apCL.ContenedorCL.beAcciones.EditValue = acciones.First.idAccion
    End Sub

    ''' <summary>
    ''' Three paths: Nothing builds a new record with defaults; with idLog set the record is rebuilt
    ''' from serialized logs; otherwise the stored record is loaded and checked against the session
    ''' organ. Every error is rethrown with the same message.
    ''' </summary>
    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Try
            Dim nv As registroentrada
            If ValorCampoIndice Is Nothing Then
                nv = New registroentrada()
                ' Both dates are taken from the server clock through AhoraMysql, so FechaDocumento
                ' starts equal to FechaEntrada.
                nv.FechaEntrada = bbdd.AhoraMysql(bd)
                nv.FechaDocumento = nv.FechaEntrada
                nv.PosicionSello = Comun.Esquinas.SUPERIOR_DERECHA
                ' An unrestricted session gets the first organ in the table; a restricted one gets
                ' its own organ. Both the id and the navigation property are set so bindings and
                ' queries agree.
                If Utilidades.idOrgano Is Nothing Then
                    nv.organos = bd.organos.First
                    nv.idOrgano = nv.organos.idOrgano
                Else
                    nv.idOrgano = Utilidades.idOrgano.Value
                    nv.organos = bd.organos.First(Function(x) x.idOrgano = Utilidades.idOrgano)
                End If
            Else
                If idLog.HasValue Then
                    Try
                        ' The snapshot is the XML stored in the log; the remitentes and
                        ' destinatarios lists live in child logs whose idRelacionado is this log
                        ' id, which is how apCL_AntesGuardar links them when it writes them.
                        Dim lg = bd.logs.First(Function(x) x.idLog = idLog)
                        nv = DirectCast(deserializar(lg.LogXML, GetType(registroentrada)), registroentrada)
                        If bd.logs.Any(Function(x) x.idRelacionado = lg.idLog And x.Aplicacion = "DESTINATARIOSRE") Then
                            Dim lgDestinatarios = bd.logs.First(Function(x) x.idRelacionado = lg.idLog And x.Aplicacion = "DESTINATARIOSRE")
                            Dim destinatarios = deserializar(lgDestinatarios.LogXML, GetType(List(Of destinatariosregent)))
                            For Each d In destinatarios
                                nv.destinatariosregent.Add(d)
                            Next
                        End If
                        If bd.logs.Any(Function(x) x.idRelacionado = lg.idLog And x.Aplicacion = "REMITENTESRE") Then
                            Dim lgRemitentes = bd.logs.First(Function(x) x.idRelacionado = lg.idLog And x.Aplicacion = "REMITENTESRE")
                            Dim remitentes = deserializar(lgRemitentes.LogXML, GetType(List(Of remitentesregistroentrada)))
                            For Each r In remitentes
                                nv.remitentesregistroentrada.Add(r)
                            Next
                        End If
                    Catch exLog As Exception
                        ' Any failure while rebuilding the snapshot, including a missing log, is
                        ' replaced by one generic message.
                        Throw New Exception("No ha sido posible mostrar el registro del cambio.")
                    End Try
                Else
                    ' First throws if no record has this id; the outer Catch turns that into the
                    ' method's exception.
                    Dim id = CInt(ValorCampoIndice)
                    nv = (From r In bd.registroentrada
                          Select r
                          Where r.idRegistroEntrada = id).First
                    ' A session limited to one organ cannot open records of another organ, even by
                    ' id.
                    If Utilidades.idOrgano.HasValue AndAlso nv.idOrgano <> Utilidades.idOrgano.Value Then Throw New Exception("No tiene permisos para consultar el registro")
                End If
                ' The log grid is filled only for existing records, including snapshots. It lists
                ' the REGISTROENTRADA logs of the record id, so in snapshot mode it uses the id
                ' held in the deserialized XML.
                gcLogs.ItemsSource = From x In bd.logs
                                     Where x.id = nv.idRegistroEntrada _
                                       And x.Aplicacion = "REGISTROENTRADA"
            End If
            ' Runs on every path; False keeps the destinatarios already on the record so they
            ' appear preselected in gcDestinatarios.
            gcRemitentes.ItemsSource = nv.remitentesregistroentrada
            EstableceReceptoresRE(nv, False)
            Return nv
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Validates the record, stamps modifier data, fills missing remitente contact data, syncs
    ''' destinatarios from the grid selection and, when editing, logs the stored state. Any
    ''' exception cancels the save and reports its message under the key "Almacenar-Excepcion".
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Try
            Dim re = DirectCast(apCL.DataContext, registroentrada)

            If re.idOrgano = 0 Then Throw New Exception("El órgano es obligatorio")


            re.FechaUltimaModificacion = bbdd.AhoraMysql(bd)
            Dim us = (From x In bd.usuarios Where x.idUsuario = Utilidades.dsc.idUsuario).First
            re.usuarios = us
            re.idUsuarioModificador = Utilidades.idusuario
            re.ipUsuarioModificador = bd.ip

            If Not re.remitentesregistroentrada.Any Then Throw New Exception("Al menos un remitente es obligatorio")
            ' Remitentes are grouped by the pair (idComunicante, idDepartamentoOPersona). Two rows
            ' for entity 5 with no department form a group of 2 and are rejected, while entity 5
            ' with two different departments is allowed.
            If (From x In re.remitentesregistroentrada
                Group x By RemitenteCampo =
                         New With {Key x.idComunicante, Key x.idDepartamentoOPersona} Into Group
                Where Group.Count > 1).Any Then Throw New Exception("Existe algún remitente repetido")

            ' Blank phone or email is filled from the remitente's entity, so each remitente row
            ' needs its entidades loaded.
            For Each r In re.remitentesregistroentrada
                If r.Telefono.NothingAVacio = "" Then
                    If r.entidades.Telefono1.NothingAVacio <> "" Then
                        r.Telefono = r.entidades.Telefono1
                    End If
                End If
                If r.Email.NothingAVacio = "" Then
                    If r.entidades.Email.NothingAVacio <> "" Then
                        r.Email = r.entidades.Email
                    End If
                End If
            Next

            ' The selected rows of gcDestinatarios are the source of truth: record destinatarios
            ' not selected are deleted, and selected persons not yet present are added.
            Dim xDestinatarios = TryCast(gcDestinatarios.ElementosSeleccionados, IEnumerable).Cast(Of DestinatarioRE).ToList
            Dim NumDestinatarios = re.destinatariosregent.Count
            ' The loop runs backwards by index, so removing a row through DeleteObject does not
            ' shift the rows still to be checked.
            For ri = NumDestinatarios - 1 To 0 Step -1
                If Not xDestinatarios.Any(Function(x) x.idPersona = re.destinatariosregent(ri).idPersona) Then
                    'Si se ha eliminado lo borro
                    bd.destinatariosregent.DeleteObject(re.destinatariosregent(ri))
                End If
            Next
            For Each d In xDestinatarios
                If Not re.destinatariosregent.Any(Function(x) x.idPersona = d.idPersona) Then
                    'Si es nuevo lo debo crear
                    Dim nDest As New destinatariosregent()
                    nDest.idPersona = d.idPersona
                    nDest.CorreoElectronico = d.CorreoElectronico
                    ' A destinatario who is the session user's own person is marked as already
                    ' seen when added.
                    If nDest.idPersona = Utilidades.idPersona Then
                        nDest.FechaVisto = Now
                    End If
                    re.destinatariosregent.Add(nDest)
                End If
            Next

            ' At least one destinatario must keep a non-empty CorreoElectronico, otherwise the
            ' save is cancelled.
            If Not re.destinatariosregent.Any(Function(x) x.CorreoElectronico <> "") Then Throw New Exception("Al menos un destinatario con correo es obligatorio")


            ' Only when editing: a separate context reads the record as stored, so unsaved changes
            ' in bd are not included. It logs the record, then its remitentes and destinatarios
            ' under the main log id, which ObtieneDataContext later follows through idRelacionado.
            If apCL.Estado = EstadosCablin.Editar Then
                Using bdPrevio = Utilidades.NuevaConexion(False, False, "", Nothing)
                    Dim rePrevio = (From x In bdPrevio.registroentrada Where x.idRegistroEntrada = re.idRegistroEntrada).First
                    Dim idLog = logs.GeneraLog(bdPrevio, "REGISTROENTRADA", rePrevio.idRegistroEntrada, Nothing, "REGISTRO_COMPLETO", Serializar(rePrevio))
                    logs.GeneraLog(bdPrevio, "REMITENTESRE", rePrevio.idRegistroEntrada, idLog, "REGISTRO_COMPLETO", Serializar(rePrevio.remitentesregistroentrada.ToList))
                    logs.GeneraLog(bdPrevio, "DESTINATARIOSRE", rePrevio.idRegistroEntrada, idLog, "REGISTRO_COMPLETO", Serializar(rePrevio.destinatariosregent.ToList))
                End Using

                gcLogs.ItemsSource =
                    From x In bd.logs
                    Where x.id = re.idRegistroEntrada _
                          And x.Aplicacion = "REGISTROENTRADA"
            End If
        Catch ex As Exception
            Cancelar = True
            MensajesError = New Hashtable
            MensajesError.Add("Almacenar-Excepcion", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Acts only on records without FechaPreparacion that did not arrive through the digital
    ''' office. The user picks a PDF; a stamped copy is written to the temp folder and opened for
    ''' preview. After confirmation, the chosen original file is uploaded and the preparation fields
    ''' are saved.
    ''' </summary>
    Private Sub apCL_DespuesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, Cancelar As Boolean) Handles apCL.DespuesGuardar
        Try
            Try
                Dim re = DirectCast(apCL.DataContext, registroentrada)
                If re.FechaPreparacion Is Nothing And Not re.RecibidoPorSedeDigital Then

                    DXMessageBox.Show("Seleccione ahora el fichero pdf para registrar", "Atención")

                    Dim d = New OpenFileDialog()
                    d.CheckPathExists = True
                    d.Filter = "Documento pdf|*.pdf"
                    If d.ShowDialog Then
                        Dim RutaFicheroOriginal = d.FileName
                        Dim NombreFicheroTemporal = re.idRegistroEntrada.ToString
                        ' The temp name is the id plus NombreFichero when it has no invalid
                        ' file-name characters. For example, id 120 with "carta" gives
                        ' "120_carta.pdf" under Comun.RutaTemporal; an invalid name is silently
                        ' dropped.
                        If re.NombreFichero.NothingAVacio <> "" AndAlso re.NombreFichero.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) < 0 Then
                            NombreFicheroTemporal &= "_" & re.NombreFichero
                        End If
                        Dim RutaFicheroTemporal = Comun.RutaTemporal & NombreFicheroTemporal & ".pdf"
                        'Compruebo si el fichero temporal está abierto
                        Try
                            ' A file that cannot be deleted is reported as open in another
                            ' application, which stops the process before stamping.
                            If IO.File.Exists(RutaFicheroTemporal) Then IO.File.Delete(RutaFicheroTemporal)
                        Catch
                            Throw New Exception("El fichero ya está abierto por una aplicación.")
                        End Try

                        ' Both calls pass the literal "*Pendiente*" as the number text. The second
                        ' is for an annulling record and also passes the annulled record's
                        ' FechaEntrada and NumeroRegistro, so that reference appears on the stamp.
                        If re.idRegistroAlQueAnula Is Nothing Then

                            Sellador.Sellador.SellaRegistro(False, RutaFicheroOriginal, RutaFicheroTemporal, "ENTRADA", re.organos.Codigo,
                                                             bbdd.AhoraMysql(bd), "*Pendiente*", Nothing, "", 15, 15,
                                                             CType(re.PosicionSello, Sellador.Sellador.Esquinas), "", "", Nothing, "", "")
                        Else
                            Sellador.Sellador.SellaRegistro(False, RutaFicheroOriginal, RutaFicheroTemporal, "ENTRADA", re.organos.Codigo,
                                                             bbdd.AhoraMysql(bd), "*Pendiente*", re.RegistroAlQueAnula.FechaEntrada, re.RegistroAlQueAnula.NumeroRegistro, 15, 15,
                                                             CType(re.PosicionSello, Sellador.Sellador.Esquinas), "", "", Nothing, "", "")
                        End If

                        Process.Start(RutaFicheroTemporal)


                        If DXMessageBox.Show("¿Desea guardar el documento para su Registro y envío a los destinatarios?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                            DXSplashScreen.Show(Of SplashScreenJalberen)(WindowStartupLocation.CenterScreen, Nothing, SplashScreenClosingMode.Default)
                            DXSplashScreen.SetState("Enviando fichero al servidor ...")

                            ' The upload goes to ENTRADA/<id>.pdf, the same path that
                            ' VisualizaDocumentoOriginal uses for records without NumeroRegistro.
                            Dim rutaFTP = "ENTRADA/" & re.idRegistroEntrada.ToString & ".pdf"
                            ' The value returned by EnviaFicheroFTP is stored as
                            ' SHA256FicheroPendienteFirma, which VisualizaDocumentoRegistrado
                            ' checks. Setting FechaPreparacion keeps this handler from asking
                            ' again after later saves, and earlier error data is cleared.
                            re.SHA256FicheroPendienteFirma = Comun.EnviaFicheroFTP(bd, RutaFicheroOriginal, rutaFTP)
                            re.FechaPreparacion = bbdd.AhoraMysql(bd)
                            re.FechaError = Nothing
                            re.ErrorEnRegistro = ""
                            re.idUsuarioRegistro = Utilidades.idusuario
                            bd.SaveChanges()

                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors are only shown and not rethrown, so a failed upload does not undo the
                ' save that has already happened; the Finally also closes the splash after a
                ' normal run.
                If DXSplashScreen.IsActive Then DXSplashScreen.Close()
                DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
            End Try
        Finally
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
        End Try
    End Sub

    ''' <summary>
    ''' idAccion matches the ids of the list built in EstableceOrigenDatosAuxiliares.
    ''' </summary>
    Private Sub apCL_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        Try
            Dim re = DirectCast(apCL.DataContext, registroentrada)
            Select Case idAccion
                Case 1
                    VisualizaDocumentoRegistrado(bd, re)
                Case 2
                    VisualizaDocumentoOriginal(bd, re)

                Case 3 ' Anulación con otro registro
                    ' Annulment requires a saved record that is both prepared and registered and
                    ' that has not already been replaced by a correcting record.
                    If apCL.Estado = EstadosCablin.Nuevo OrElse re.FechaPreparacion Is Nothing OrElse re.FechaRegistro Is Nothing Then
                        DXMessageBox.Show("No se puede realizar esta accion en un registro nuevo o aún no registrados", "Atención")
                        Return
                    End If
                    If re.idRegistroCorregido IsNot Nothing Then
                        DXMessageBox.Show("El registro ya fue anulado", "Atención")
                        Return
                    End If


                    Dim mb = DXMessageBox.Show("Esta acción no se podrá deshacer. ¿Desea continuar?", "Atención", MessageBoxButton.YesNo)
                    If mb <> MessageBoxResult.Yes Then Return

                    ' The replacement copies FechaDocumento, Ubicacion, Contenido and organ, and
                    ' points back through idRegistroAlQueAnula. The first SaveChanges gives
                    ' re_nuevo its key, which is then written into re.idRegistroCorregido.
                    Dim re_nuevo = New registroentrada() With {.FechaAnulacion = Nothing, .FechaDocumento = re.FechaDocumento, .FechaRegistro = Nothing,
                                                                   .FechaEntrada = bbdd.AhoraMysql(bd),
                                                                   .FechaPreparacion = Nothing,
                                                                   .FechaUltimaModificacion = bbdd.AhoraMysql(bd),
                                                    .idRegistroAlQueAnula = re.idRegistroEntrada, .idRegistroCorregido = Nothing,
                                                    .SHA256FicheroPendienteFirma = "", .SHA256RegistroAnterior = "",
                                                    .Ubicacion = re.Ubicacion, .Contenido = re.Contenido,
                                                    .idOrgano = re.idOrgano}

                    bd.AddToregistroentrada(re_nuevo)
                    bd.SaveChanges()

                    re.idRegistroCorregido = re_nuevo.idRegistroEntrada
                    re.FechaAnulacion = bbdd.AhoraMysql(bd)
                    ' Remitentes and destinatarios are copied without correo or seen data. The
                    ' second SaveChanges stores them together with the annulment fields of the old
                    ' record.
                    For Each remitente In re.remitentesregistroentrada
                        Dim rem_nuevo As New remitentesregistroentrada
                        rem_nuevo.idComunicante = remitente.idComunicante
                        rem_nuevo.idDepartamentoOPersona = remitente.idDepartamentoOPersona
                        rem_nuevo.Telefono = remitente.Telefono
                        rem_nuevo.Email = remitente.Email
                        re_nuevo.remitentesregistroentrada.Add(rem_nuevo)

                    Next
                    For Each des In re.destinatariosregent
                        Dim des_nuevo As New destinatariosregent
                        des_nuevo.idPersona = des.idPersona
                        des_nuevo.CorreoElectronico = des.CorreoElectronico
                        re_nuevo.destinatariosregent.Add(des_nuevo)
                    Next


                    bd.SaveChanges()

                    ' The current view is refreshed to show the annulment, and the new record
                    ' opens in its own tab.
                    apCL.RefrescaUC(False, False)
                    Dim uccl = New ucRegistroEntrada()
                    Dim vp = DirectCast(Window.GetWindow(Me), dxwInicio)
                    AbrirUcCL(uccl, vp.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, re_nuevo.idRegistroEntrada, True)

            End Select
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        End Try
    End Sub
    ''' <summary>
    ''' Downloads and opens the original PDF. A registered number "X_Y-Z" maps to folder "Y" (text
    ''' after the last "_", before the first "-"), giving ENTRADA/Y/X_Y-Z.pdf, or "_R.pdf" when
    ''' registered before the organ's FechaInicioRegistro. FechaRegistro is read with Value, so it
    ''' must be set whenever NumeroRegistro is.
    ''' </summary>
    Friend Shared Sub VisualizaDocumentoOriginal(ByVal bd As gestioncacoaEntities, ByVal ra As registroentrada)
        Try

            Dim RutaFTP, NombreFicheroTemporal, RutaFicheroTemporal As String
            If ra.NumeroRegistro IsNot Nothing Then

                If ra.FechaRegistro.Value < ra.organos.FechaInicioRegistro Then
                    RutaFTP = "ENTRADA/" & ra.NumeroRegistro.Split({"_"c}).Last.Split({"-"c}).First & "/" & ra.NumeroRegistro & "_R.pdf"

                Else
                    RutaFTP = "ENTRADA/" & ra.NumeroRegistro.Split({"_"c}).Last.Split({"-"c}).First & "/" & ra.NumeroRegistro & ".pdf"

                End If

            Else
                RutaFTP = "ENTRADA/" & ra.idRegistroEntrada & ".pdf"
            End If
            ' The local name is the FTP file name plus "_" and NombreFichero, with ".pdf" added
            ' only when missing. For example, ENTRADA/120.pdf with "carta.pdf" gives
            ' "120_carta.pdf", and with "carta" it also gives "120_carta.pdf".
            NombreFicheroTemporal = Path.GetFileNameWithoutExtension(RutaFTP.Split({"/"c}).Last)
            If ra.NombreFichero.NothingAVacio <> "" Then NombreFicheroTemporal &= "_" & ra.NombreFichero
            RutaFicheroTemporal = RutaTemporal & NombreFicheroTemporal & If(NombreFicheroTemporal.ToLower.EndsWith(".pdf"), "", ".pdf")

            'Compruebo si el fichero temporal está abierto
            Try
                If IO.File.Exists(RutaFicheroTemporal) Then IO.File.Delete(RutaFicheroTemporal)
            Catch
                Throw New Exception("El fichero ya está abierto por una aplicación.")
            End Try

            Dim ServidorFTP = Utilidades.ConfiguraFTP(bd)
            ' The file is downloaded with no verification and opened through its shell
            ' association; every error is shown in a message box and not rethrown.
            ftp.DescargaFichero(RutaFicheroTemporal, RutaFTP, ServidorFTP, Nothing, FluentFTP.FtpVerify.None)

            Process.Start(RutaFicheroTemporal)
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")
        End Try

    End Sub
    ''' <summary>
    ''' Opens the registered "_R.pdf". Without an uploaded-file hash it is refused, unless the
    ''' record was registered before the organ's FechaInicioRegistro; an unregistered record is
    ''' always refused, because the path depends on NumeroRegistro.
    ''' </summary>
    Friend Shared Sub VisualizaDocumentoRegistrado(ByVal bd As gestioncacoaEntities, ByVal ra As registroentrada)
        Try

            Dim RutaFTP, NombreFicheroTemporal, RutaFicheroTemporal As String
            If ra.SHA256FicheroPendienteFirma.NothingAVacio = "" AndAlso (ra.FechaRegistro Is Nothing OrElse ra.FechaRegistro >= ra.organos.FechaInicioRegistro) Then
                Throw New Exception("Aún no se ha añadido ningún fichero al registro")
            End If
            If ra.FechaRegistro IsNot Nothing Then
                RutaFTP = "ENTRADA/" & ra.NumeroRegistro.Split({"_"c}).Last.Split({"-"c}).First & "/" & ra.NumeroRegistro & "_R.pdf"
            Else
                Throw New Exception("El documento aún no se ha registrado.")
            End If
            NombreFicheroTemporal = Path.GetFileNameWithoutExtension(RutaFTP.Split({"/"c}).Last)
            If ra.NombreFichero.NothingAVacio <> "" Then NombreFicheroTemporal &= "_" & ra.NombreFichero
            RutaFicheroTemporal = RutaTemporal & NombreFicheroTemporal & If(NombreFicheroTemporal.ToLower.EndsWith(".pdf"), "", ".pdf")

            'Compruebo si el fichero temporal está abierto
            Try
                If IO.File.Exists(RutaFicheroTemporal) Then IO.File.Delete(RutaFicheroTemporal)
            Catch
                Throw New Exception("El fichero ya está abierto por una aplicación.")
            End Try

            Dim ServidorFTP = Utilidades.ConfiguraFTP(bd)
            ftp.DescargaFichero(RutaFicheroTemporal, RutaFTP, ServidorFTP, Nothing, FluentFTP.FtpVerify.None)

            Process.Start(RutaFicheroTemporal)
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")
        End Try

    End Sub

    ''' <summary>
    ''' Opens "_R.pdf" whenever NumeroRegistro is set, with no date or hash checks, and otherwise
    ''' the uploaded ENTRADA/&lt;id&gt;.pdf.
    ''' </summary>
    Friend Shared Sub VisualizaDocumento(ByVal bd As gestioncacoaEntities, ByVal ra As registroentrada)
        Try

            Dim RutaFTP As String
            If ra.NumeroRegistro IsNot Nothing Then
                RutaFTP = "ENTRADA/" & ra.NumeroRegistro.Split({"_"c}).Last.Split({"-"c}).First & "/" & ra.NumeroRegistro & "_R.pdf"
            Else
                RutaFTP = "ENTRADA/" & ra.idRegistroEntrada & ".pdf"
            End If
            Dim NombreFicheroTemporal = Path.GetFileNameWithoutExtension(RutaFTP.Split({"/"c}).Last)
            If ra.NombreFichero.NothingAVacio <> "" Then NombreFicheroTemporal &= "_" & ra.NombreFichero
            Dim RutaFicheroTemporal = RutaTemporal & NombreFicheroTemporal & If(NombreFicheroTemporal.ToLower.EndsWith(".pdf"), "", ".pdf")


            'Compruebo si el fichero temporal está abierto
            Try
                If IO.File.Exists(RutaFicheroTemporal) Then IO.File.Delete(RutaFicheroTemporal)
            Catch
                Throw New Exception("El fichero ya está abierto por una aplicación.")
            End Try

            Dim ServidorFTP = Utilidades.ConfiguraFTP(bd)
            ftp.DescargaFichero(RutaFicheroTemporal, RutaFTP, ServidorFTP, Nothing, FluentFTP.FtpVerify.None)

            Process.Start(RutaFicheroTemporal)
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")
        End Try

    End Sub

    Private Sub hlRegistroCorregido_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' The hyperlink's Tag must hold the target record id as an Integer; that record opens in a
        ' new tab with the same extra parameters as this one.
        Dim idRe = DirectCast(sender.tag, Integer)

        Dim uccl = New ucRegistroEntrada()
        Dim vp = DirectCast(Window.GetWindow(Me), dxwInicio)
        AbrirUcCL(uccl, vp.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, idRe, True)


    End Sub

    Private Sub hlRegistroAnulado_Click(sender As Object, e As Windows.RoutedEventArgs)
        ' Same as the corrected-record link, but for the record this one annuls.
        Dim idRe = DirectCast(sender.tag, Integer)

        Dim uccl = New ucRegistroEntrada()
        Dim vp = DirectCast(Window.GetWindow(Me), dxwInicio)
        AbrirUcCL(uccl, vp.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, idRe, True)


    End Sub
    ''' <summary>
    ''' A historic snapshot becomes read-only as soon as it enters Editar, and creating a new record
    ''' from an edit view is disabled.
    ''' </summary>
    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo
            Case EstadosCablin.Editar
                If idLog IsNot Nothing Then apCL.EstableceSoloLectura()
                apCL.ContenedorCL.btNuevo.IsEnabled = False
        End Select
    End Sub
    ''' <summary>
    ''' Builds the destinatarios grid from two lists joined together: the persons already on the
    ''' record and the active persons of the record's organ marked as ReceptorRegistroEntrada.
    ''' Persons already on the record are then selected, and AntesGuardar saves from that selection.
    ''' Nothing happens while the organ is empty.
    ''' </summary>
    Private Sub EstableceReceptoresRE(re As registroentrada, EliminarAnteriores As Boolean)
        If re.idOrgano_Nulable IsNot Nothing Then


            ' Clearing drops unsaved rows (idDestinatario 0) from the collection and marks saved
            ' ones for deletion. The selection is reset too, so afterwards no row gets
            ' preselected.
            If EliminarAnteriores Then
                For ri = re.destinatariosregent.Count - 1 To 0 Step -1
                    Dim d = re.destinatariosregent(ri)
                    If re.destinatariosregent(ri).idDestinatario = 0 Then
                        re.destinatariosregent.Remove(d)
                    Else
                        bd.destinatariosregent.DeleteObject(d)
                    End If

                Next

                gcDestinatarios.ElementosSeleccionados = New DevExpress.Xpf.Core.ObservableCollectionCore(Of Object)
            End If


            Dim ListaDestinatarios As New List(Of DestinatarioRE)
            Dim destinatarios = re.destinatariosregent.ToList()
            Dim IdsDestinatarios = (From x In destinatarios
                                    Select x.idPersona).ToList
            Dim destinatariosActuales As List(Of bdBELTERIA.personas)
            ' In snapshot mode persons are fetched from bd by id; otherwise they come through each
            ' destinatario's personas navigation.
            If idLog IsNot Nothing Then

                destinatariosActuales = (From x In bd.personas
                                         Where IdsDestinatarios.Contains(x.idPersona)).ToList()
            Else
                destinatariosActuales = (From x In destinatarios
                                         Select x.personas).ToList
            End If


            Dim destinatariosDepartamento = (From x In bd.personas
                                             Where x.ReceptorRegistroEntrada _
                                         And x.idOrgano = re.idOrgano _
                                         And x.FechaBaja Is Nothing).ToList()

            ' Union compares by reference. Persons loaded through the same bd context resolve to
            ' one instance per row, so someone in both lists appears once.
            Dim ObtenerDestinatarios = destinatariosActuales.Union(destinatariosDepartamento).ToList

            For Each d In ObtenerDestinatarios

                Dim dl = New DestinatarioRE()
                With dl
                    .idPersona = d.idPersona
                    .ApellidosNombre = d.ApellidosNombre
                    .CorreoElectronico = d.CorreoElectronico
                    If destinatarios.Any(Function(x) x.idPersona = d.idPersona) Then
                        Dim dsDestinatario = destinatarios.First(Function(x) x.idPersona = d.idPersona)
                        ' When a destinatario already has a correo, the grid shows the address and
                        ' send date stored on that correo instead of the person's current email.
                        If dsDestinatario.idCorreo IsNot Nothing Then
                            .idCorreo = dsDestinatario.idCorreo
                            If idLog IsNot Nothing Then
                                Dim c = (From x As correos In bd.correos
                                         Where x.idCorreo = dsDestinatario.idCorreo).First
                                .CorreoElectronico = c.Destinatario
                                .FechaEnvio = c.FechaEnvio
                            Else
                                .CorreoElectronico = dsDestinatario.correos.Destinatario
                                .FechaEnvio = dsDestinatario.correos.FechaEnvio
                            End If
                        End If
                    End If


                End With
                ListaDestinatarios.Add(dl)
            Next


            gcDestinatarios.ItemsSource = ListaDestinatarios

            ' i follows ObtenerDestinatarios, which has the same order as ListaDestinatarios, so
            ' GetRowHandleByListIndex(i) finds the matching grid row.
            Dim i = 0
            For Each d In ObtenerDestinatarios
                If destinatarios.Any(Function(x) x.idPersona = d.idPersona) Then
                    Dim rhSeleccionado = gcDestinatarios.GetRowHandleByListIndex(i)
                    gcDestinatarios.SelectItem(rhSeleccionado)
                End If
                i += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Applies a register type's recipients, but only when the type has an organ: it sets that
    ''' organ, clears the current destinatarios and selection, and lists the type's persons plus the
    ''' organ receivers with the type's persons preselected. A type without an organ leaves
    ''' recipients untouched.
    ''' </summary>
    Private Sub EstableceReceptoresTRE(Tre As tiposregistroentrada)


        Dim re = DirectCast(apCL.DataContext, registroentrada)
        If Tre.idOrgano IsNot Nothing Then
            re.idOrgano = Tre.idOrgano.Value

            For ri = re.destinatariosregent.Count - 1 To 0 Step -1
                Dim d = re.destinatariosregent(ri)
                If re.destinatariosregent(ri).idDestinatario = 0 Then
                    re.destinatariosregent.Remove(d)
                Else
                    bd.destinatariosregent.DeleteObject(d)
                End If

            Next
            gcDestinatarios.ElementosSeleccionados = New DevExpress.Xpf.Core.ObservableCollectionCore(Of Object)

            Dim ListaDestinatarios As New List(Of DestinatarioRE)
            Dim DestinatariosTiposRegistro = Tre.destinatariostiporegent.ToList()
            Dim IdsDestinatariosTiposRegistro = (From x In DestinatariosTiposRegistro
                                                 Select x.idPersona).ToList
            Dim DestinatariosTipoRegistroActuales As List(Of bdBELTERIA.personas)
            If idLog IsNot Nothing Then

                DestinatariosTipoRegistroActuales = (From x In bd.personas
                                                  Where IdsDestinatariosTiposRegistro.Contains(x.idPersona)).ToList()
            Else
                DestinatariosTipoRegistroActuales = (From x In DestinatariosTiposRegistro
                                                     Select x.personas).ToList
            End If

            Dim DestinatariosDepartamento = (From x In bd.personas
                                          Where x.ReceptorRegistroEntrada _
                                                    And x.idOrgano = re.idOrgano _
                                                    And x.FechaBaja Is Nothing).ToList()

            Dim ObtenerDestinatarios = DestinatariosTipoRegistroActuales.Union(DestinatariosDepartamento).ToList

            For Each d In ObtenerDestinatarios

                Dim dl = New DestinatarioRE()
                With dl
                    .idPersona = d.idPersona
                    .ApellidosNombre = d.ApellidosNombre
                    .CorreoElectronico = d.CorreoElectronico
                End With


                ListaDestinatarios.Add(dl)
            Next

            gcDestinatarios.ItemsSource = ListaDestinatarios

            Dim i = 0
            For Each d In ObtenerDestinatarios
                If DestinatariosTiposRegistro.Any(Function(x) x.idPersona = d.idPersona) Then
                    Dim rhSeleccionado = gcDestinatarios.GetRowHandleByListIndex(i)
                    gcDestinatarios.SelectItem(rhSeleccionado)
                End If
                i += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' A type change copies Ubicacion and Contenido only into blank fields, replaces every
    ''' remitente with the type's remitentes, and recomputes recipients. An organ change rebuilds
    ''' recipients from scratch; errors are only shown.
    ''' </summary>
    Private Sub apCL_CampoActualizado(sender As Object, e As Windows.Data.DataTransferEventArgs) Handles apCL.CampoActualizado
        Try
            Dim re = DirectCast(apCL.DataContext, registroentrada)
            Dim dt = DirectCast(sender.parent, tsWPF.tsLayoutItem)
            Dim NombreCampo = dt.PropiedadesTS.NombreCampo.ToLower
            Select Case NombreCampo
                Case "idtiporegistroentrada"
                    ' First throws when the selected type is not found; the Catch below shows that
                    ' as an error.
                    Dim tre = (From x In bd.tiposregistroentrada Where x.idTipoRegistroEntrada = re.idTipoRegistroEntrada).First

                    If re.Ubicacion.NothingAVacio = "" Then
                        re.Ubicacion = tre.Ubicacion
                    End If
                    If re.Contenido.NothingAVacio = "" Then
                        re.Contenido = tre.Contenido
                    End If
                    'Borro los remitentes
                    For rri = re.remitentesregistroentrada.Count - 1 To 0 Step -1
                        If re.remitentesregistroentrada(rri).idRemitente = 0 Then
                            re.remitentesregistroentrada.Remove(re.remitentesregistroentrada(rri))
                        Else
                            bd.remitentesregistroentrada.DeleteObject(re.remitentesregistroentrada(rri))
                        End If

                    Next

                    For Each reR In tre.remitentestiposregistroentrada
                        Dim r = New remitentesregistroentrada()
                        With r
                            .idComunicante = reR.idComunicante
                            .idDepartamentoOPersona = reR.idDepartamentoOPersona
                            .Telefono = reR.entidades.Telefono1.NothingAVacio
                            .Email = reR.entidades.Email.NothingAVacio
                        End With
                        re.remitentesregistroentrada.Add(r)

                    Next

                    If tre.idOrgano IsNot Nothing Then
                        re.idOrgano = tre.idOrgano.Value
                    End If

                    'Deduzco los destinatarios
                    EstableceReceptoresTRE(tre)

                Case "idorgano_nulable"
                    EstableceReceptoresRE(re, True)
            End Select
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error apcl_CampoActualizado")
        End Try

    End Sub


    ''' <summary>
    ''' Validates two fields. FechaDocumento cannot be later than the server clock. NombreFichero
    ''' cannot contain invalid file-name characters, which DespuesGuardar would otherwise drop from
    ''' the temp file name.
    ''' </summary>
    Private Sub apCL_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ErrorValidacion As tsWPF.ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Try

            Dim ps = DirectCast(sender.parent.propiedadests, tsWPF.PropiedadesTS)
            If ps IsNot Nothing Then
                Dim ce = DirectCast(apCL.DataContext, registroentrada)


                Select Case ps.NombreCampo.ToLower
                    Case "fechadocumento"
                        If e.Value IsNot Nothing Then
                            If CDate(e.Value) > bbdd.AhoraMysql(bd) Then
                                Dim msg = "La fecha del documento no puede ser posterior a hoy."
                                Dim e1 As New tsWPF.ErrorValidacion(Nothing, sender, msg, Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                                e.IsValid = False
                                ErrorValidacion = e1
                            End If
                        End If
                    Case "nombrefichero"
                        If e.Value IsNot Nothing AndAlso e.Value.ToString.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) >= 0 Then
                            Dim e1 As New tsWPF.ErrorValidacion(Nothing, sender, "Nombre de fichero no válido.", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                            e.IsValid = False
                            ErrorValidacion = e1
                        End If
                End Select
            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
            ' Any failure while validating also marks the value invalid, so it is not accepted.
            e.IsValid = False
        End Try
    End Sub

    ''' <summary>
    ''' With no current row a new remitente is added. The chosen entity, its phone and its email are
    ''' set and any department is cleared; CommitEditing and RefreshData make the grid show these
    ''' changes made in code.
    ''' </summary>
    Private Sub btBuscarEntidad_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim ws = New dxwSeleccionaEntidad(bd, Ents)
        Dim re = DirectCast(apCL.DataContext, registroentrada)
        Dim remitente = DirectCast(gcRemitentes.CurrentItem, remitentesregistroentrada)
        If ws.ShowDialog Then
            If remitente Is Nothing Then
                remitente = New remitentesregistroentrada()
                re.remitentesregistroentrada.Add(remitente)
            End If

            remitente.idComunicante = ws.Ent.idEntidad
            remitente.entidades = ws.Ent
            remitente.Telefono = remitente.entidades.Telefono1.NothingAVacio
            remitente.Email = remitente.entidades.Email.NothingAVacio
            remitente.idDepartamentoOPersona = Nothing
            remitente.componentesentidades = Nothing
            Dim tv = CType(gcRemitentes.View, TableView)
            tv.CommitEditing()
            gcRemitentes.RefreshData()

        End If
    End Sub

    ''' <summary>
    ''' Clears only the department or person of the current remitente; the entity and its contact
    ''' data stay.
    ''' </summary>
    Private Sub btEliminaDepartamento_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim remitente = DirectCast(gcRemitentes.CurrentItem, remitentesregistroentrada)
        If remitente IsNot Nothing Then
            remitente.idDepartamentoOPersona = Nothing
            remitente.componentesentidades = Nothing

            Dim tv = CType(gcRemitentes.View, TableView)
            tv.CommitEditing()
            gcRemitentes.RefreshData()

        End If

    End Sub

    Private Sub btBuscaDepartamento_Click(sender As Object, e As Windows.RoutedEventArgs)
        Dim re = DirectCast(apCL.DataContext, registroentrada)
        Dim ws = New dxwSeleccionaEntidad(bd, Ents)
        Dim remitente = DirectCast(gcRemitentes.CurrentItem, remitentesregistroentrada)
        If remitente IsNot Nothing Then
            ' The department or person picker is limited to the current remitente's entity, and
            ' the chosen component is then loaded from bd by its id.
            Dim ws1 As New dxwSeleccionaDepartamentooPersona(bd, remitente.idComunicante)
            If ws1.ShowDialog Then

                Dim ce = (From x In bd.componentesentidades
                          Where x.idComponente = ws1.idComponente).First
                remitente.idDepartamentoOPersona = ce.idComponente
                remitente.componentesentidades = ce
                Dim tv = CType(gcRemitentes.View, TableView)
                tv.CommitEditing()
                gcRemitentes.RefreshData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Editing the entity cell resets department, phone and email. AntesGuardar later refills a
    ''' blank phone or email from the new entity.
    ''' </summary>
    Private Sub tvRemitentes_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tvRemitentes.CellValueChanged
        Dim nombrecampo = e.Column.FieldName.ToLower
        Select Case nombrecampo
            Case "idcomunicante"
                Dim remitente = DirectCast(e.Row, remitentesregistroentrada)
                remitente.idDepartamentoOPersona = Nothing
                remitente.componentesentidades = Nothing
                remitente.Telefono = ""
                remitente.Email = ""
        End Select
    End Sub


    Private Sub tvRemitentes_ValidateRow(sender As Object, e As GridRowValidationEventArgs) Handles tvRemitentes.ValidateRow
        Dim remitente = DirectCast(e.Row, remitentesregistroentrada)
        If remitente IsNot Nothing Then
            ' An empty email is allowed; a non-empty one must pass EsEmailValido, or the row is
            ' rejected and a message is also shown.
            If remitente.Email.NothingAVacio <> "" AndAlso remitente.Email.EsEmailValido = False Then
                DXMessageBox.Show("La dirección de correo es incorrecta", "Error")
                e.SetError("La dirección de correo es incorrecta")
                e.IsValid = False
            End If
        End If
    End Sub


End Class
