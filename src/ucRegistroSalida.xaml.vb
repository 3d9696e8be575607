' Edits one outgoing register record (registrosalida) inside an ApCabLin host, which raises the
' apCL events handled here and calls the IApCabLin members at the end. ObtieneContexto creates the
' shared context bd. ObtieneDataContext then loads the record in one of three ways: a new record,
' a stored one, or a read-only snapshot rebuilt from serialized logs when idLog is set. Validators
' are shown as RemitenteRS rows in gcValidadores, where the selected rows stand for the record's
' validators, and AntesGuardar writes that selection back. Recipient rows in gcdestinatarios feed
' DestinatarioCorreoTmp through EstableCorreosDestinatarios. Saving logs the prior stored state
' first; afterwards it creates or drops the pending email and can stamp and upload a PDF.
Imports System.Windows
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Data.Entity
Imports System.Windows.Controls.Primitives
Imports PKICOAS
Imports System.Linq.Dynamic
Imports System.Linq.Expressions
Imports Sellador
Imports tsWPF
Imports tsl5.Extensiones
Imports tsl5.bbdd
Imports bdBELTERIA
Imports bdBELTERIA.Utilidades
Imports bdBELTERIA.gestioncacoaEntities
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Editors

''' <summary>
''' Almost every member reads apCL.DataContext as a registrosalida and queries through bd, so
''' EstableceApCabLin and ObtieneContexto must have run before any handler or grid event fires.
''' </summary>
Public Class ucRegistroSalida
    Implements IApCabLin

    ''' <summary>
    ''' The one context for this control; entities added, deleted or changed through it are
    ''' persisted together by its SaveChanges calls.
    ''' </summary>
    Private bd As bdBELTERIA.gestioncacoaEntities
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to the host's events; it is assigned
    ''' in EstableceApCabLin.
    ''' </summary>
    WithEvents apCL As ApCabLin
    ''' <summary>
    ''' When set, the control shows a history snapshot: ObtieneDataContext deserializes it from
    ''' logs, the edit state becomes read-only, the tab title gets a prefix, and validator persons
    ''' are looked up in bd by id.
    ''' </summary>
    Friend idLog As Integer?

    ''' <summary>
    ''' Reacts to a link cell in the log grid: only the idlog column does anything, opening a second
    ''' instance of this control for the current log row.
    ''' </summary>
    Private Sub apCL_Enlazar(Celda As EditGridCellData, ByVal Defecto As Boolean) Handles apCL.Enlazar
        Select Case Celda.Column.FieldName.ToLower
            Case "idlog"
                Dim fila As logs = gcLogs.CurrentItem
                Dim id = fila.idLog
                Dim uc = New ucRegistroSalida With {.idLog = fila.idLog}
                ' DirectCast throws if the hosting window is not a dxwInicio, since its grupodoc
                ' is needed to place the new tab.
                Dim win = DirectCast(Window.GetWindow(Me), dxwInicio)
                ' The new control gets idLog before it is opened, so its ObtieneDataContext takes
                ' the history path; the log id is also passed as the index value and tagged in
                ' OtrosParametros as "idap=LOG-" plus the id.
                Comun.AbrirUcCL(uc, win.grupodoc, , apCL.dcfg, apCL.dcn, , apCL.dsc, "idap=LOG-" & id.ToString, fila.idLog, True)

        End Select

    End Sub


    ''' <summary>
    ''' Rebuilds the validator grid after a register type is chosen: existing validators are
    ''' dropped, and the list becomes the type's persons plus the active signers of the record's
    ''' organ. Only the type's persons are preselected, and the recipient email list is then
    ''' recomputed. Nothing happens when the type has no organ.
    ''' </summary>
    Private Sub EstableceRemitentesTRS(ByVal Tre As tiposregistrosalida)
        Dim re = DirectCast(apCL.DataContext, registrosalida)

        If Tre.idOrgano IsNot Nothing Then
            ' Runs backwards because removing an item shifts the later indices. A row with key 0
            ' has not been stored yet, so it is only taken out of the collection; stored rows are
            ' marked for deletion in bd instead.
            For n = re.validadoresregistrosalida.Count - 1 To 0 Step -1
                Dim vre = re.validadoresregistrosalida(n)
                If re.validadoresregistrosalida(n).idValidador = 0 Then
                    re.validadoresregistrosalida.Remove(vre)
                Else
                    bd.validadoresregistrosalida.DeleteObject(vre)
                End If
            Next
            ' Clears the grid selection so that the reselection loop below starts from nothing.
            gcValidadores.ElementosSeleccionados = New DevExpress.Xpf.Core.ObservableCollectionCore(Of Object)
            Dim validadores As New List(Of bdBELTERIA.personas)
            Dim ValidadoresTipo = Tre.validadorestiposregistrosalida.ToList
            Dim idsPersonas = (From x In ValidadoresTipo Select x.firmantesregistro.idPersona).ToList
            Dim personas As List(Of bdBELTERIA.personas)
            ' In history mode the persons are fetched from bd by id; otherwise they are reached
            ' through each type validator's firmantesregistro navigation.
            If idLog IsNot Nothing Then
                personas = (From x In bd.personas Where idsPersonas.Contains(x.idPersona)).ToList
            Else
                personas = (From x In ValidadoresTipo Select per = x.firmantesregistro.personas).ToList
            End If
            ' Persons of the record's organ who have at least one signer row without FechaBaja;
            ' unlike EstableceRemitentesRS, the person's own FechaBaja is not checked here.
            Dim personasNecesarias = (From x In bd.personas Where x.firmantesregistro.Any(Function(y) y.FechaBaja Is Nothing) And x.idOrgano = re.idOrgano).ToList
            ' Union drops repeats by object equality, so a person found by both queries appears
            ' once when both lists hold the same tracked instance.
            validadores = personas.Union(personasNecesarias).ToList
            Dim ListaValidadores As New List(Of RemitenteRS)
            For Each val As bdBELTERIA.personas In validadores
                Dim det As New RemitenteRS
                With det
                    .idPersona = val.idPersona
                    .ApellidosNombre = val.ApellidosNombre
                    ' Matches on the person behind each validator's signer row; a match supplies
                    ' the validation date and, when an email is linked, its send date.
                    Dim vali = re.validadoresregistrosalida.FirstOrDefault(Function(x) x.firmantesregistro.idPersona = val.idPersona)
                    If Not vali Is Nothing Then
                        .FechaValidacion = vali.FechaValidacion
                        If Not vali.correos Is Nothing Then
                            .FechaEnvioCorreoAviso = vali.correos.FechaEnvio
                        End If
                    End If
                End With
                ListaValidadores.Add(det)
            Next
            gcValidadores.ItemsSource = ListaValidadores
            ' rowHandle counts list positions, and ListaValidadores was built in the same order as
            ' validadores, so position n maps to grid row n. For example, with validadores [A, B,
            ' C] and only B in the type, position 1 is selected.
            Dim rowHandle = 0
            ' Emptied before EstableCorreosDestinatarios rebuilds it from the recipient rows.
            re.DestinatarioCorreoTmp = ""
            For Each persona In validadores

                If ValidadoresTipo.Any(Function(x) x.firmantesregistro.idPersona = persona.idPersona) Then
                    Dim SelRow = gcValidadores.GetRowHandleByListIndex(rowHandle)
                    gcValidadores.SelectItem(SelRow)
                End If
                rowHandle += 1
            Next
            EstableCorreosDestinatarios()
        End If
    End Sub

    ''' <summary>
    ''' Si es false el reg tiene pref. el registro
    ''' </summary>
    Private Sub EstableceRemitentesRS(ByVal re As registrosalida, ByVal EliminarAnteriores As Boolean)
        ' Builds the validator grid from the record's current validators plus the active signers
        ' of its organ, and preselects the current ones. ObtieneDataContext passes False to keep
        ' the stored validators; an organ change passes True, which first removes them all.
        Try
            ' Nothing is built while the record has no organ in idOrgano_Nulable.
            If re.idOrgano_Nulable IsNot Nothing Then
                If EliminarAnteriores Then
                    ' Backwards for the same index reason as in EstableceRemitentesTRS; rows with
                    ' key 0 are detached, and stored ones are marked for deletion.
                    For n = re.validadoresregistrosalida.Count - 1 To 0 Step -1
                        Dim vre = re.validadoresregistrosalida(n)
                        If re.validadoresregistrosalida(n).idValidador = 0 Then
                            re.validadoresregistrosalida.Remove(vre)
                        Else
                            bd.validadoresregistrosalida.DeleteObject(vre)
                        End If
                    Next
                    gcValidadores.ElementosSeleccionados = New DevExpress.Xpf.Core.ObservableCollectionCore(Of Object)()
                End If
                Dim PersonasAnteriores = (From x In re.validadoresregistrosalida).ToList
                For Each ra In PersonasAnteriores
                    ' Validators that were just added or deserialized may lack the navigation
                    ' object, so it is loaded by idFirmante; First throws if no such signer
                    ' exists.
                    If ra.firmantesregistro Is Nothing Then ra.firmantesregistro = (From x In bd.firmantesregistro Where x.idFirmante = ra.idFirmante).First
                Next

                ' Needs firmantesregistro on every entry, which the loop above ensures.
                Dim idsPersonas = (From x In PersonasAnteriores Select x.firmantesregistro.idPersona).ToList
                Dim personas As List(Of bdBELTERIA.personas)
                If idLog IsNot Nothing Then
                    personas = (From x In bd.personas Where idsPersonas.Contains(x.idPersona)).ToList
                Else
                    personas = (From x In PersonasAnteriores Select per = x.firmantesregistro.personas).ToList
                End If
                ' Stricter than the type version: both the person and one of their signer rows
                ' must lack FechaBaja, and the person must belong to the record's organ.
                Dim personasNecesarias = (From x In bd.personas Where x.FechaBaja Is Nothing AndAlso x.firmantesregistro.Any(Function(y) y.idPersona = x.idPersona And y.FechaBaja Is Nothing) And x.idOrgano = re.idOrgano).ToList

                Dim validadores = personas.Union(personasNecesarias).ToList
                Dim ListaValidadores As New List(Of RemitenteRS)
                For Each val As bdBELTERIA.personas In validadores
                    Dim det As New RemitenteRS
                    With det
                        .idPersona = val.idPersona
                        .ApellidosNombre = val.ApellidosNombre
                        ' Only the validation date is copied here; the email send date is left
                        ' empty.
                        If re.validadoresregistrosalida.Any(Function(x) x.firmantesregistro.idPersona = val.idPersona) Then .FechaValidacion = re.validadoresregistrosalida.First(Function(x) x.firmantesregistro.idPersona = val.idPersona).FechaValidacion
                    End With
                    ListaValidadores.Add(det)
                Next
                gcValidadores.ItemsSource = ListaValidadores

                Dim rowHandle = 0
                ' The same position-to-row mapping as in EstableceRemitentesTRS, selecting every
                ' person who already was a validator.
                For Each persona In validadores
                    If PersonasAnteriores.Any(Function(x) x.firmantesregistro.idPersona = persona.idPersona) Then
                        Dim SelRow = gcValidadores.GetRowHandleByListIndex(rowHandle)
                        gcValidadores.SelectItem(SelRow)
                    End If
                    rowHandle += 1
                Next
            End If
        Catch ex As Exception
            ' The message is kept and the original exception becomes the inner exception.
            Throw New Exception(ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Per-field validation. The field name comes from the PropiedadesTS of the editor's parent,
    ''' reached late-bound through sender.parent; a rejection sets e.IsValid to False and hands back
    ''' an ErrorValidacion.
    ''' </summary>
    Private Sub apCL_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ErrorValidacion As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Try

            Dim pts As PropiedadesTS = sender.parent.propiedadests
            If Not pts Is Nothing Then

                Dim re = DirectCast(apCL.DataContext, registrosalida)
                Select Case pts.NombreCampo.ToLower
                    Case "fechadocumento"
                        If Not e.Value Is Nothing Then
                            ' Only dates after the value from AhoraMysql(bd) are rejected; today
                            ' and earlier pass.
                            If CDate(e.Value) > AhoraMysql(bd) Then
                                Dim errorval = New ErrorValidacion(Nothing, sender, "La fecha del documento no puede ser posterior a hoy.", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                                e.IsValid = False
                                ErrorValidacion = errorval
                            End If
                        End If
                    Case "destinatariocorreotmp"
                        If Not e.Value.ToString = "" And Not (e.Value.ToString.Contains("@") And e.Value.ToString.Contains(".")) Then
                            Dim errorval = New ErrorValidacion(Nothing, sender, "Correo Electrónico no válido.", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                            e.IsValid = False
                            ErrorValidacion = errorval
                        End If
                    Case "nombrefichero"
                        If Not e.Value Is Nothing Then
                            ' IndexOfAny returns -1 when no invalid character is present, so any
                            ' other result rejects the name.
                            If Not e.Value.ToString.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) < 0 Then
                                Dim errorval = New ErrorValidacion(Nothing, sender, "Nombre de fichero no válido.", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                                e.IsValid = False
                                ErrorValidacion = errorval
                            End If
                        End If

                End Select

            End If
        Catch ex As Exception
            ' Any exception during validation is shown and also marks the value as invalid.
            DXMessageBox.Show(ex.Message, "Error")
            e.IsValid = False
        End Try
    End Sub
    ''' <summary>
    ''' Shared so other code can open a record's PDF with its own context. It picks the FTP path
    ''' from the record's state, downloads the file into the temp folder and opens it with its file
    ''' association.
    ''' </summary>
    Friend Shared Sub VisualizaDocumento(bd As bdBELTERIA.gestioncacoaEntities, ra As registrosalida)
        Try
            Dim rutaFTP, NombreArchivo, RutaCompletaLocal As String
            ' Fails when no file hash is stored, unless the record was registered before its
            ' organ's FechaInicioRegistro; OrElse stops the date comparison from running when
            ' FechaRegistro is Nothing.
            If ra.SHA256FicheroPendienteFirma.NothingAVacio = "" AndAlso (ra.FechaRegistro Is Nothing OrElse ra.FechaRegistro >= ra.organos.FechaInicioRegistro) Then
                Throw New System.Exception("Aún no se ha añadido ningún fichero al registro")
            Else
                If Not ra.FechaRegistro Is Nothing Then
                    ' For a registered record the folder is the text after the last "_" up to the
                    ' first "-" of NumeroRegistro. For example, "X_7-15" gives
                    ' "SALIDA/7/X_7-15_R.pdf".
                    rutaFTP = "SALIDA/" + ra.NumeroRegistro.Split("_").Last().Split("-")(0) + "/" + ra.NumeroRegistro + "_R.pdf"
                Else
                    If Not ra.FechaPreparacion Is Nothing Then
                        ' A prepared but unregistered record is read from SALIDA/<id>.pdf, the
                        ' same path DespuesGuardar uploads to.
                        rutaFTP = "SALIDA/" + ra.idRegistroSalida.ToString + ".pdf"
                    Else
                        Throw New TSException("El registro aún no se ha preparado", "ERROR_COMUN.REGISTRO_NO_PREPARADO")
                    End If
                End If
                ' The base name is the FTP file name without its extension, for example "42" or
                ' "X_7-15_R".
                NombreArchivo = System.IO.Path.GetFileNameWithoutExtension(rutaFTP.Split("/").Last)
                ' NombreFichero is appended after an underscore; ".pdf" is added below only when
                ' the name does not already end with it. For example, id 42 and "carta" give
                ' "42_carta.pdf".
                If Not ra.NombreFichero.NothingAVacio = "" Then NombreArchivo = NombreArchivo & "_" & ra.NombreFichero
                RutaCompletaLocal = Comun.RutaTemporal & NombreArchivo & If(NombreArchivo.ToLower.EndsWith(".pdf"), "", ".pdf")
                Try
                    ' Removes an older copy first; a failed delete is taken to mean the file is
                    ' open elsewhere and becomes an ERROR_COMUN exception.
                    If IO.File.Exists(RutaCompletaLocal) Then IO.File.Delete(RutaCompletaLocal)
                Catch ex As Exception
                    Throw New TSException("El fichero ya está abierto por una aplicación.", "ERROR_COMUN.FICHERO_ABIERTO")
                End Try


                Dim cnFTP = ConfiguraFTP(bd)
                tsFluentFTP.ftp.DescargaFichero(RutaCompletaLocal, rutaFTP, cnFTP)
                Process.Start(RutaCompletaLocal)


            End If
        Catch ex As Exception
            ' ERROR_COMUN exceptions are expected and are only shown; every other exception is
            ' also reported through ErrorNoControlado.
            If Not TSException.Es(ex, "ERROR_COMUN.*") Then Comun.ErrorNoControlado("VisualizaDocumento", ex)

            DXMessageBox.Show(ex.Message, "Atención")
        End Try
    End Sub

    ''' <summary>
    ''' In the edit state, history views become read-only, New is always off, and Delete is enabled
    ''' only while the record has no NumeroRegistro, matching the rule in apCL_AntesEliminar.
    ''' </summary>
    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo
            Case EstadosCablin.Edicion
                Dim re As registrosalida = apCL.DataContext
                If idLog IsNot Nothing Then apCL.EstableceSoloLectura()
                apCL.ContenedorCL.btNuevo.IsEnabled = False
                apCL.ContenedorCL.btEliminar.IsEnabled = re.NumeroRegistro.NothingAVacio = ""
        End Select
    End Sub

#Region "Controles"

    ''' <summary>
    ''' Opens the record whose id is in the hyperlink's Tag in a new tab, passing the current
    ''' OtrosParametros.
    ''' </summary>
    Private Sub hlRegistroCorregido_Click(sender As Object, e As RoutedEventArgs)
        Dim id As Integer = sender.tag
        Dim uc As New ucRegistroSalida
        Dim win = DirectCast(Window.GetWindow(Me), dxwInicio)
        Comun.AbrirUcCL(uc, win.grupodoc, , apCL.dcfg, apCL.dcn, , apCL.dsc, apCL.OtrosParametros, id, True)

    End Sub
    ''' <summary>
    ''' Same as hlRegistroCorregido_Click; only the bound hyperlink differs.
    ''' </summary>
    Private Sub hlRegistroAnulado_Click(sender As Object, e As RoutedEventArgs)
        Dim id As Integer = sender.tag
        Dim uc As New ucRegistroSalida
        Dim win = DirectCast(Window.GetWindow(Me), dxwInicio)
        Comun.AbrirUcCL(uc, win.grupodoc, , apCL.dcfg, apCL.dcn, , apCL.dsc, apCL.OtrosParametros, id, True)

    End Sub

    ''' <summary>
    ''' Blocks editing a validator row once that validator has a validation date, or once the whole
    ''' record has been validated.
    ''' </summary>
    Private Sub tv_ShowingEditor(sender As Object, e As ShowingEditorEventArgs) Handles tvValidadores.ShowingEditor
        Dim re As registrosalida = apCL.DataContext
        Dim row As RemitenteRS = gcValidadores.GetRow(e.RowHandle)
        If row.FechaValidacion IsNot Nothing OrElse re.FechaValidacion IsNot Nothing Then
            e.Cancel = True
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Lets the user choose an entity from Ents for the current recipient row, or for a new row
    ''' when none is current.
    ''' </summary>
    Private Sub btBuscarEntidad_Click(sender As Object, e As RoutedEventArgs)
        Dim dlg = New dxwSeleccionaEntidad(bd, Ents)
        Dim re As registrosalida = apCL.DataContext
        Dim des As destinatariosregistrosalida = gcdestinatarios.CurrentItem

        If dlg.ShowDialog Then
            If des Is Nothing Then
                des = New destinatariosregistrosalida
                re.destinatariosregistrosalida.Add(des)
            End If
            des.idComunicante = dlg.Ent.idEntidad
            des.entidades = dlg.Ent
            ' The department or person belongs to the previous entity, so it is cleared whenever
            ' the entity changes.
            des.idDepartamentoOPersona = Nothing
            des.componentesentidades = Nothing
            Dim tv As TableView = gcdestinatarios.View
            ' The edit is committed and the data refreshed before the email list is rebuilt, so
            ' the grid and DestinatarioCorreoTmp agree.
            tv.CommitEditing()
            gcdestinatarios.RefreshData()
            EstableCorreosDestinatarios()

        End If

    End Sub

    ''' <summary>
    ''' Removes only the department or person from the current recipient, so the entity's own email
    ''' is used again.
    ''' </summary>
    Private Sub btEliminaDepartamento_Click(sender As Object, e As RoutedEventArgs)
        Dim des As destinatariosregistrosalida = gcdestinatarios.CurrentItem
        If Not des Is Nothing Then
            des.idDepartamentoOPersona = Nothing
            des.componentesentidades = Nothing
            Dim tv As TableView = gcdestinatarios.View
            tv.CommitEditing()
            gcdestinatarios.RefreshData()
            EstableCorreosDestinatarios()
        End If

    End Sub

    ''' <summary>
    ''' Needs a current recipient row; the dialog lists only the components of that row's entity.
    ''' </summary>
    Private Sub btBuscaDepartamento_Click(sender As Object, e As RoutedEventArgs)
        Dim re As registrosalida = apCL.DataContext
        Dim dlg = New dxwSeleccionaEntidad(bd, Ents)
        Dim des As destinatariosregistrosalida = gcdestinatarios.CurrentItem

        If Not des Is Nothing Then
            Dim dlgP As New dxwSeleccionaDepartamentooPersona(bd, des.idComunicante)
            If dlgP.ShowDialog Then
                ' The chosen component is loaded from bd, and both the key and the navigation
                ' object are set so that the grid can show it.
                Dim ce = (From x In bd.componentesentidades Where x.idComponente = dlgP.idComponente).First
                des.idDepartamentoOPersona = ce.idComponente
                des.componentesentidades = ce
                Dim tv As TableView = gcdestinatarios.View
                tv.CommitEditing()
                gcdestinatarios.RefreshData()
                EstableCorreosDestinatarios()
            End If
        End If

    End Sub

    ''' <summary>
    ''' An entity picked in the grid cell also clears the department or person, the same rule the
    ''' buttons keep.
    ''' </summary>
    Private Sub tvDestinatarios_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tvDestinatarios.CellValueChanged
        Select Case e.Column.FieldName.ToLower
            Case "idcomunicante"
                Dim des As destinatariosregistrosalida = e.Row
                des.idDepartamentoOPersona = Nothing
                des.componentesentidades = Nothing
        End Select
    End Sub

    Private Sub gcdestinatarios_DespuesEliminar(gc As tsWPF.tsGridControl) Handles gcdestinatarios.DespuesEliminar
        EstableCorreosDestinatarios()
    End Sub

    ''' <summary>
    ''' Keeps DestinatarioCorreoTmp in step after a recipient row is edited, as DespuesEliminar does
    ''' after a deletion.
    ''' </summary>
    Private Sub tvDestinatarios_RowUpdated(sender As Object, e As RowEventArgs)
        EstableCorreosDestinatarios()
    End Sub

    ''' <summary>
    ''' Active entities, loaded in EstableceOrigenDatosAuxiliares and shared by the recipient combo
    ''' and both selection dialogs.
    ''' </summary>
    Dim Ents As List(Of entidades)

    ''' <summary>
    ''' Rebuilds DestinatarioCorreoTmp from the recipient rows. Each row adds its department or
    ''' person's email when one is set, otherwise its entity's email, and repeats are skipped. First
    ''' requires every row to point to an existing entity and component.
    ''' </summary>
    Private Sub EstableCorreosDestinatarios()
        Dim re As registrosalida = apCL.DataContext
        Dim Emails = ""
        For Each des In re.destinatariosregistrosalida
            Dim ent = (From x In bd.entidades Where x.idEntidad = des.idComunicante).First
            If des.idDepartamentoOPersona IsNot Nothing Then
                Dim Ce = (From x In bd.componentesentidades Where x.idComponente = des.idDepartamentoOPersona).First
                If Ce.CorreoElectronico.NothingAVacio <> "" Then
                    ' Wrapping both sides in semicolons matches whole addresses only. For example,
                    ' with "a@x;b@y;" already built, ";a@x;b@y;" contains ";b@y;", so b@y is
                    ' skipped, while "xb@y" would not be mistaken for it.
                    If Not (";" & Emails).Contains(";" & Ce.CorreoElectronico & ";") Then Emails &= Ce.CorreoElectronico & ";"

                Else
                    If des.entidades.Email.NothingAVacio <> "" Then
                        If Not (";" & Emails).Contains(";" & ent.Email & ";") Then Emails &= ent.Email & ";"
                    End If
                End If
            Else
                If des.entidades IsNot Nothing Then
                    If des.entidades.Email.NothingAVacio <> "" Then
                        If Not (";" & Emails).Contains(";" & ent.Email & ";") Then Emails &= ent.Email & ";"
                    End If
                End If
            End If
        Next
        ' The trailing separator is trimmed; with no addresses the result is an empty string.
        re.DestinatarioCorreoTmp = Emails.TrimEnd(";")
    End Sub

#End Region

    ''' <summary>
    ''' Cancels deletion of a record that already has a NumeroRegistro, returning the message and
    ''' its title in the Hashtable.
    ''' </summary>
    Private Sub apCL_AntesEliminar(ByVal sender As Object, ByVal e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesEliminar
        Dim re As registrosalida = apCL.DataContext
        If re.NumeroRegistro.NothingAVacio <> "" Then
            Dim m As New Hashtable
            m.Add("No se puede eliminar un registro de salida ya registrado", "Registro ya Numerado")
            MensajesError = m
            Cancelar = True
        End If
    End Sub

#Region "Campos Ayuda"
    ''' <summary>
    ''' Fills in the standard notification body, but only while no email is linked to the record.
    ''' </summary>
    Private Sub ceRequiereAR_Checked(sender As Object, e As RoutedEventArgs)
        Dim re As registrosalida = apCL.DataContext
        If re.idCorreo Is Nothing Then
            re.CuerpoCorreoTmp = "Estimado/a, " & vbCrLf & vbCrLf & "Siguiendo indicaciones de la Secretaria de esta corporación, mediante el presente adjunto se remite el siguiente enlace para la descarga de notificación de la resolución […] También puede acceder a la misma mediante el portal web de la corporación con acceso desde 'Sede Electrónica -> Acceso a sede electrónica -> Notificaciones'. " & vbCrLf & vbCrLf & "En virtud de lo dispuesto en los artículos 41.5 y 43 de la Ley 39/2015, se dispone de un plazo de diez días naturales desde la puesta a disposición de la notificación efectuada para poder acceder a ella. Transcurrido dicho plazo sin que haya tenido acceso a la notificación se entenderá que ha sido rechazada y por tanto practicada, con los correspondientes efectos legales."
        End If
    End Sub

    ''' <summary>
    ''' Clears the body only if it still matches the text set in ceRequiereAR_Checked exactly, so
    ''' that user edits survive. Both strings must stay identical.
    ''' </summary>
    Private Sub ceRequiereAR_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim re As registrosalida = apCL.DataContext
        If re.idCorreo Is Nothing Then
            If re.CuerpoCorreoTmp = "Estimado/a, " & vbCrLf & vbCrLf & "Siguiendo indicaciones de la Secretaria de esta corporación, mediante el presente adjunto se remite el siguiente enlace para la descarga de notificación de la resolución […] También puede acceder a la misma mediante el portal web de la corporación con acceso desde 'Sede Electrónica -> Acceso a sede electrónica -> Notificaciones'. " & vbCrLf & vbCrLf & "En virtud de lo dispuesto en los artículos 41.5 y 43 de la Ley 39/2015, se dispone de un plazo de diez días naturales desde la puesta a disposición de la notificación efectuada para poder acceder a ella. Transcurrido dicho plazo sin que haya tenido acceso a la notificación se entenderá que ha sido rechazada y por tanto practicada, con los correspondientes efectos legales." Then
                re.CuerpoCorreoTmp = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the stored receipt file's bytes into the temp folder and opens it. A missing file row
    ''' makes First throw, and the message is shown.
    ''' </summary>
    Private Sub hlAcuseD_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim re = DirectCast(apCL.DataContext, registrosalida)
            If re.idFicheroAcuseRecibo IsNot Nothing Then
                Dim f = (From x In bd.ficheros Where x.idFichero = re.idFicheroAcuseRecibo).First
                Dim RutaCompletaLocal As String = Comun.RutaTemporal & f.NombreFichero
                Try
                    If IO.File.Exists(RutaCompletaLocal) Then IO.File.Delete(RutaCompletaLocal)
                Catch ex As Exception
                    Throw New Exception("El fichero ya está abierto por una aplicación.")
                End Try
                IO.File.WriteAllBytes(RutaCompletaLocal, f.Fichero)
                Process.Start(RutaCompletaLocal)

            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")

        End Try

    End Sub
    ''' <summary>
    ''' Same flow as hlAcuseD_Click, for the file referenced by idJustificanteNoDescarga.
    ''' </summary>
    Private Sub hlAcuseND_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim re = DirectCast(apCL.DataContext, registrosalida)
            If re.idJustificanteNoDescarga IsNot Nothing Then
                Dim f = (From x In bd.ficheros Where x.idFichero = re.idJustificanteNoDescarga).First
                Dim RutaCompletaLocal As String = Comun.RutaTemporal & f.NombreFichero
                Try
                    If IO.File.Exists(RutaCompletaLocal) Then IO.File.Delete(RutaCompletaLocal)
                Catch ex As Exception
                    Throw New Exception("El fichero ya está abierto por una aplicación.")
                End Try
                IO.File.WriteAllBytes(RutaCompletaLocal, f.Fichero)
                Process.Start(RutaCompletaLocal)

            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")

        End Try

    End Sub

    ''' <summary>
    ''' Opens the linked email in its own view; nothing happens while no such email is linked.
    ''' </summary>
    Private Sub hlCorreoND_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim re = DirectCast(apCL.DataContext, registrosalida)
            If re.idCorreoAvisoNoDescarga IsNot Nothing Then
                Dim uc As New ucCorreo(re.idCorreoAvisoNoDescarga)

                Comun.Abrirtsuc(uc, "")
            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Atención")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Reacts after a bound field has been written to the record. The field name comes from the
    ''' PropiedadesTS of the layout item that is the sender's parent.
    ''' </summary>
    Private Sub apCL_CampoActualizado(sender As Object, e As System.Windows.Data.DataTransferEventArgs) Handles apCL.CampoActualizado

        Try

            Dim re = DirectCast(apCL.DataContext, registrosalida)
            Dim ts As tsWPF.tsLayoutItem = sender.parent
            Dim pts As PropiedadesTS = ts.PropiedadesTS
            Select Case pts.NombreCampo.ToLower
                Case "idtiporegistrosalida"
                    ' A new register type copies its template fields into the record, replaces the
                    ' recipients with the type's recipients, and then rebuilds the validators.
                    ' That rebuild also recomputes the emails, which is why the recipients are
                    ' replaced first.
                    If re.idTipoRegistroSalida IsNot Nothing Then

                        Dim tre As tiposregistrosalida = (From x In bd.tiposregistrosalida Where x.idTipoRegistroSalida = re.idTipoRegistroSalida).First

                        re.Ubicacion = tre.Ubicacion
                        re.Contenido = tre.Contenido
                        re.AsuntoCorreoTmp = tre.Asunto
                        re.CuerpoCorreoTmp = tre.Cuerpo
                        ' idOrgano_Nulable follows the type even when the type has no organ;
                        ' idOrgano and organos change only when it has one.
                        re.idOrgano_Nulable = tre.idOrgano

                        If tre.idOrgano IsNot Nothing Then
                            re.idOrgano = tre.idOrgano
                            re.organos = (From x In bd.organos Where x.idOrgano = tre.idOrgano).First
                        End If
                        ' Backwards for the index reason; unsaved rows with key 0 are detached and
                        ' stored ones are marked for deletion.
                        For n = re.destinatariosregistrosalida.Count - 1 To 0 Step -1
                            If re.destinatariosregistrosalida(n).idDestinatario = 0 Then
                                re.destinatariosregistrosalida.Remove(re.destinatariosregistrosalida(n))
                            Else
                                bd.destinatariosregistrosalida.DeleteObject(re.destinatariosregistrosalida(n))
                            End If

                        Next
                        For Each des In tre.destinatariostiposregistrosalida
                            Dim nue As New destinatariosregistrosalida With {
                                .idComunicante = des.idComunicante,
                                .idDepartamentoOPersona = des.idDepartamentoOPersona}
                            re.destinatariosregistrosalida.Add(nue)

                        Next

                        EstableceRemitentesTRS(tre)
                    End If
                Case "idorgano_nulable"
                    ' An organ change drops all current validators and lists the signers of the
                    ' new organ.
                    EstableceRemitentesRS(re, True)

            End Select
        Catch ex As Exception
            Comun.ErrorNoControladoApCL(apCL, ex)
            DXMessageBox.Show(ex.Message, "Error apcl_CampoActualizado")
        End Try
    End Sub

#Region "IApCabLin"

    ''' <summary>
    ''' Stores the host; the WithEvents handlers above bind to it from this point.
    ''' </summary>
    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub


    Public ReadOnly Property Titulo() As String Implements IApCabLin.Titulo
        Get
            Return "Registro de Salida"
        End Get
    End Property

    Public ReadOnly Property CampoIndice() As String Implements IApCabLin.CampoIndice
        Get
            Return "idRegistroSalida"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase() As String Implements IApCabLin.NombreTablaBase
        Get
            Return "registrosalida"
        End Get
    End Property


    ''' <summary>
    ''' Creates a fresh context each time it is called and keeps it in bd, which every other member
    ''' then uses.
    ''' </summary>
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        Me.bd = bdBELTERIA.Utilidades.NuevaConexion()
        Return bd
    End Function

    ''' <summary>
    ''' Permissions come from the "AP.ADMINISTRATIVOS" entry for the session user.
    ''' </summary>
    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        Dim permi As Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", apCL.dsc.idUsuario)

        Return permi
    End Function

    ''' <summary>
    ''' Examples: history log 5 of unnumbered record 42 gives "Histórico nº 5 id: 42"; without a
    ''' log, numbered record "X_7-15" gives " X_7-15" with a leading space.
    ''' </summary>
    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim ReS As registrosalida = apCL.DataContext
        Dim Titulo = ""
        If idLog IsNot Nothing Then Titulo = "Histórico nº " & idLog.ToString
        If ReS.NumeroRegistro.NothingAVacio = "" Then
            Return Titulo & " id: " & ReS.idRegistroSalida.ToString

        Else
            Return Titulo & " " & ReS.NumeroRegistro

        End If
    End Function

    ''' <summary>
    ''' Fills the combos. Register types must be active or already chosen, and must have no organ or
    ''' the record's organ. The organ list is narrowed to idOrgano when it has a value.
    ''' </summary>
    Public Sub EstableceOrigenDatosAuxiliares(Optional ByVal BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        Dim RS As registrosalida = apCL.DataContext
        Ents = (From x In bd.entidades Where x.FechaBaja Is Nothing).ToList

        cbDestinatario.ItemsSource = Ents

        cbTipo.ItemsSource = (From x In bd.tiposregistrosalida Where (x.FechaBaja Is Nothing OrElse x.idTipoRegistroSalida = RS.idTipoRegistroSalida) And (x.idOrgano Is Nothing OrElse x.idOrgano = RS.idOrgano))
        cbPosicion.ItemsSource = tsl5.DescripcionValor.EnumADescripcionValor(GetType(Comun.Esquinas))
        ' All organs are loaded into memory with ToList before the filter runs.
        cbOrgano.ItemsSource = bd.organos.ToList.Where(Function(x) idOrgano Is Nothing OrElse x.idOrgano = idOrgano).ToList
    End Sub

    ''' <summary>
    ''' Returns the record to bind. A history snapshot is built when idLog is set; otherwise the
    ''' record is a new one with defaults or an existing one checked against idOrgano. Actions 1 and
    ''' 2 are always offered; action 3 is added only for a stored record that has not been annulled.
    ''' </summary>
    Public Function ObtieneDataContext(ByVal ValorCampoIndice As Object, Optional ByVal BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Try
            Dim fila As registrosalida
            Dim Acciones As New List(Of tsWPF.Accion)
            Acciones.Add(New tsWPF.Accion With {.idAccion = 1, .Descripcion = "VISUALIZAR DOCUMENTO PDF"})
            Acciones.Add(New tsWPF.Accion With {.idAccion = 2, .Descripcion = "CAMBIAR EL DOCUMENTO ADJUNTO (SI NO HA SIDO VALIDADO AÚN)"})

            If Not idLog Is Nothing Then
                Try
                    ' Rebuilds the snapshot from the main log, then attaches the email, validators
                    ' and recipients from the child logs. AntesGuardar writes those child logs
                    ' with this log's id in idRelacionado.
                    Dim lo = (From x In bd.logs Where x.idLog = idLog).First
                    fila = tsl5.Utilidades.deserializar(lo.LogXML, GetType(registrosalida))

                    If fila.idCorreo IsNot Nothing Then
                        If bd.logs.Any(Function(x) x.id = fila.idRegistroSalida And x.idRelacionado = lo.idLog And x.Aplicacion = "CORREO") Then
                            Dim lc = (From x In bd.logs Where x.id = fila.idRegistroSalida And x.idRelacionado = lo.idLog And x.Aplicacion = "CORREO").First
                            fila.correos = tsl5.Utilidades.deserializar(lc.LogXML, GetType(correos))
                        End If
                    End If

                    If bd.logs.Any(Function(x) x.idRelacionado = lo.idLog And x.Aplicacion = "VALIDADORESREGISTROSALIDA") Then

                        Dim lv = (From x In bd.logs Where x.idRelacionado = lo.idLog And x.Aplicacion = "VALIDADORESREGISTROSALIDA").First
                        Dim Validadores = tsl5.Utilidades.deserializar(lv.LogXML, GetType(List(Of validadoresregistrosalida)))

                        ' The deserialized lists are copied into EntityCollection instances
                        ' because the navigation properties are typed that way.
                        Dim valre As New EntityCollection(Of validadoresregistrosalida)
                        For Each va As validadoresregistrosalida In Validadores

                            valre.Add(va)
                        Next
                        fila.validadoresregistrosalida = valre


                    End If
                    If bd.logs.Any(Function(x) x.idRelacionado = lo.idLog And x.Aplicacion = "DESTINATARIOSRS") Then

                        Dim lv = (From x In bd.logs Where x.idRelacionado = lo.idLog And x.Aplicacion = "DESTINATARIOSRS").First
                        Dim ListaDestinatarios = tsl5.Utilidades.deserializar(lv.LogXML, GetType(List(Of destinatariosregistrosalida)))

                        Dim des As New EntityCollection(Of destinatariosregistrosalida)
                        For Each va As destinatariosregistrosalida In ListaDestinatarios
                            des.Add(va)
                        Next
                        fila.destinatariosregistrosalida = des

                    End If
                Catch ex As Exception
                    ' Any failure while rebuilding the snapshot becomes one generic message.
                    Throw New Exception("No ha sido posible mostrar el registro del cambio.")
                End Try

            Else
                If ValorCampoIndice Is Nothing Then
                    ' Defaults for a new record: stamp in the upper-left corner, document and
                    ' creation dates from AhoraMysql, no verification code, and idOrgano or else
                    ' the first organ.
                    fila = New registrosalida
                    fila.PosicionSello = Comun.Esquinas.SUPERIOR_IZQUIERDA
                    fila.FechaDocumento = AhoraMysql(bd)
                    fila.FechaCreacion = fila.FechaDocumento
                    fila.IncluirCodigoVerificacion = False
                    fila.idOrgano = If(idOrgano Is Nothing, bd.organos.First.idOrgano, idOrgano)
                    fila.organos = (From x In bd.organos Where x.idOrgano = fila.idOrgano).First
                Else
                    Dim idRegistro As Integer = CInt(ValorCampoIndice)
                    fila = (From r In bd.registrosalida Where r.idRegistroSalida = idRegistro).First
                    ' A restricted user (idOrgano set) may open only records of that organ.
                    If idOrgano Is Nothing OrElse fila.idOrgano = idOrgano Then

                    Else
                        Throw New Exception("No tiene permisos para consultar el registro")
                    End If
                    If fila.FechaAnulacion Is Nothing Then
                        Acciones.Add(New tsWPF.Accion With {.idAccion = 3, .Descripcion = "ANULAR REGISTRO ACTUAL CON UN REGISTRO NUEVO"})
                    End If

                End If

                ' The log grid and the action selector are set only outside history mode, and
                ' action 1 is preselected.
                gcLogs.ItemsSource = (From x In bd.logs Where x.id = fila.idRegistroSalida And x.Aplicacion = "REGISTROSALIDA")
                apCL.ContenedorCL.cbAcciones.ItemsSource = Acciones
                apCL.ContenedorCL.beAcciones.EditValue = Acciones.First.idAccion
            End If


            gcdestinatarios.ItemsSource = fila.destinatariosregistrosalida

            ' False keeps the stored validators and only preselects them.
            EstableceRemitentesRS(fila, False)

            Return fila
        Catch ex As Exception

            Throw New Exception(ex.Message, ex)
        End Try
    End Function

    ''' <summary>
    ''' Checks run in order before saving, and the first failure cancels with its message. After
    ''' that, the grid selection is written back to the validators, audit fields are set, and in the
    ''' edit state the stored state before this save is logged.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Try
            Dim re = DirectCast(apCL.DataContext, registrosalida)
            ' A record already downloaded without web access cannot be marked as needing a
            ' certificate-based receipt.
            If re.FechaDescarga.HasValue AndAlso re.idAccesoWeb Is Nothing AndAlso re.RequiereAcuseReciboConCert Then
                Throw New TSException("Se ha marcado como que requiere acuse de recibo con certificado, pero ya ha sido descargado.", "ERROR_SIMPLE.DATOS_OBLIGATORIOS")
            End If

            ' Lists longer than 512 characters are rejected before the format check.
            If re.DestinatarioCorreoTmp <> "" AndAlso re.DestinatarioCorreoTmp.Length > 512 Then
                Throw New TSException("La lista de correo de destinatarios es demasiado larga", "ERROR_SIMPLE.EMAILS_INVÁLIDOS")
            End If

            If re.DestinatarioCorreoTmp <> "" AndAlso Not re.DestinatarioCorreoTmp.EsListaEmailsValida Then
                Throw New TSException("La dirección de correo de destinatario es inválido", "ERROR_SIMPLE.EMAILS_INVÁLIDOS")
            End If
            If re.CopiaOcultaTmp <> "" AndAlso Not re.CopiaOcultaTmp.EsListaEmailsValida Then
                Throw New TSException("La dirección de correo de Copia Oculta es inválido", "ERROR_SIMPLE.EMAILS_INVÁLIDOS")
            End If

            If re.AsuntoCorreoTmp & re.CuerpoCorreoTmp & re.DestinatarioCorreoTmp <> "" AndAlso (re.AsuntoCorreoTmp = "" Or re.CuerpoCorreoTmp = "" Or re.DestinatarioCorreoTmp = "") Then
                Throw New TSException("El Destinatario, Asunto y Cuerpo del Correo Electónico son obligatorios", "ERROR_SIMPLE.DATOS_OBLIGATORIOS")
            End If

            ' An unregistered record without any email data needs the user's confirmation;
            ' answering No cancels.
            If re.FechaRegistro Is Nothing And re.DestinatarioCorreoTmp = "" And re.CuerpoCorreoTmp.NothingAVacio = "" And re.AsuntoCorreoTmp.NothingAVacio = "" Then
                Cancelar = DXMessageBox.Show("¿Está seguro de no querer enviar un correo electrónico de este Registro?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.No
            End If
            If Cancelar = False Then


                Dim validadores As List(Of RemitenteRS) = gcValidadores.ElementosSeleccionados.Cast(Of RemitenteRS).ToList

                ' Backwards loop; every validator whose person is no longer selected is marked for
                ' deletion.
                For n = re.validadoresregistrosalida.Count - 1 To 0 Step -1
                    If Not validadores.Any(Function(x) x.idPersona = re.validadoresregistrosalida(n).firmantesregistro.idPersona) Then
                        bd.validadoresregistrosalida.DeleteObject(re.validadoresregistrosalida(n))
                    End If
                Next
                If validadores.Count = 0 Then
                    ' With nothing selected the user must confirm; answering No cancels.
                    Cancelar = DXMessageBox.Show("Atención. No ha seleccionado ningún validador para este registro de salida. Si continúa será registrado con la firma del Presidiente. ¿Desea Continuar?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.No
                End If
                ' Adds a validator for each selected person who is not yet one, using the first
                ' signer row found for that person.
                For Each val As RemitenteRS In validadores
                    If Not re.validadoresregistrosalida.Any(Function(x) x.firmantesregistro IsNot Nothing AndAlso x.firmantesregistro.idPersona = val.idPersona) Then
                        Dim vali As New validadoresregistrosalida
                        vali.idFirmante = (From x In bd.firmantesregistro Where x.idPersona = val.idPersona).First.idFirmante
                        re.validadoresregistrosalida.Add(vali)
                    End If
                Next

            End If
            If Cancelar = False Then
                re.usuarios = (From x In bd.usuarios Where x.idUsuario = dsc.idUsuario).First
                re.idUsuarioModificador = idusuario
                re.ipUsuarioModificador = bd.ip
                If apCL.Estado = EstadosCablin.Edicion Then
                    ' A second context reads the record as it is stored, so the log holds the
                    ' state before this save rather than the pending edits in bd. The main log id
                    ' links the validator, recipient and email logs that ObtieneDataContext reads
                    ' back.
                    Using bd2 = bdBELTERIA.Utilidades.NuevaConexion
                        Dim re2 = (From x In bd2.registrosalida Where x.idRegistroSalida = re.idRegistroSalida).First
                        Dim idLogNuevo = bdBELTERIA.logs.GeneraLog(bd2, "REGISTROSALIDA", re2.idRegistroSalida, , "REGISTRO_COMPLETO", tsl5.Utilidades.Serializar(re2))
                        bdBELTERIA.logs.GeneraLog(bd2, "VALIDADORESREGISTROSALIDA", re2.idRegistroSalida, idLogNuevo, "REGISTRO_COMPLETO", tsl5.Utilidades.Serializar(re2.validadoresregistrosalida.ToList))
                        bdBELTERIA.logs.GeneraLog(bd2, "DESTINATARIOSRS", re2.idRegistroSalida, idLogNuevo, "REGISTRO_COMPLETO", tsl5.Utilidades.Serializar(re2.destinatariosregistrosalida.ToList))
                        If re2.idCorreo IsNot Nothing Then
                            bdBELTERIA.logs.GeneraLog(bd2, "CORREO", re2.idRegistroSalida, idLogNuevo, "REGISTRO_COMPLETO", tsl5.Utilidades.Serializar(re2.correos))
                        End If
                    End Using

                    ' Refreshes the history grid so that the new log appears.
                    gcLogs.ItemsSource = (From x In bd.logs Where x.id = re.idRegistroSalida And x.Aplicacion = "REGISTROSALIDA")
                End If

            End If
        Catch ex As TSException
            ' ERROR_SIMPLE exceptions are validation messages and are only returned; every other
            ' exception is also reported.
            If Not TSException.Es(ex, "ERROR_SIMPLE.*") Then Comun.ErrorNoControladoApCL(apCL, ex)
            Cancelar = True
            MensajesError = New Hashtable
            MensajesError.Add("Almacenar-Excepcion", ex.Message)
        Catch ex As Exception
            Comun.ErrorNoControladoApCL(apCL, ex)
            Cancelar = True
            MensajesError = New Hashtable
            MensajesError.Add("Almacenar-Excepcion", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' After a save it syncs the pending email with the subject and, when no file hash is stored
    ''' yet, runs the PDF preparation. That preparation stamps a chosen PDF, shows it, and on
    ''' confirmation uploads it and records the hash and FechaPreparacion.
    ''' </summary>
    Private Sub apCL_DespuesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, Cancelar As Boolean) Handles apCL.DespuesGuardar
        Try
            Dim re = DirectCast(apCL.DataContext, registrosalida)
            ' A subject with no email creates one, sending from the organ's mail account; an
            ' unsent email whose subject was cleared is deleted. Each case saves at once.
            If re.correos Is Nothing AndAlso re.AsuntoCorreoTmp <> "" Then

                Dim remite = (From x In bd.organos Where x.idOrgano = re.idOrgano).First.cuentascorreo.Remitente

                Dim co As New correos
                With co
                    .Destinatario = re.DestinatarioCorreoTmp

                    .CopiaOculta = re.CopiaOcultaTmp
                    .Cuerpo = re.CuerpoCorreoTmp
                    .Asunto = re.AsuntoCorreoTmp
                    .Remitente = remite
                    .FechaCreacion = Now
                End With
                re.correos = co
                bd.SaveChanges()
            ElseIf re.correos IsNot Nothing AndAlso re.correos.FechaEnvio Is Nothing And re.AsuntoCorreoTmp = "" Then
                'Borra el correo que no ha sido enviado

                bd.correos.DeleteObject(re.correos)
                bd.SaveChanges()
            End If
            If re.SHA256FicheroPendienteFirma.NothingAVacio = "" Then
                DXMessageBox.Show("Seleccione ahora el fichero pdf para registrar", "Atención")
                Dim opend = New Microsoft.Win32.OpenFileDialog
                With opend
                    .CheckPathExists = True
                    .Filter = "Documento pdf|*.pdf"
                End With
                If opend.ShowDialog Then

                    Dim fichero = opend.FileName
                    Dim ND = re.idRegistroSalida.ToString

                    ' NombreFichero is added to the temp name only when it holds no invalid
                    ' file-name characters.
                    If Not re.NombreFichero.NothingAVacio = "" AndAlso Not re.NombreFichero.IndexOfAny(System.IO.Path.GetInvalidFileNameChars) >= 0 Then ND &= "_" & re.NombreFichero

                    Dim Destino = Comun.RutaTemporal & ND & ".pdf"
                    Try
                        If IO.File.Exists(Destino) Then IO.File.Delete(Destino)
                    Catch ex As Exception
                        Throw New TSException("El fichero ya está abierto por una aplicación.", "ERROR_SIMPLE.FICHERO_ABIERTO")
                    End Try

                    Dim LeyendaComplGauss1 = "Este documento incorpora firma electrónica conforme a la Ley 59/2003, de 19 de diciembre, de firma electrónica."
                    Dim LeyendaCertificadoGauss As String = "Firmado el " & Now.ToString("dd-MM-yyyy") & " por:"
                    Dim LeyendaUrlCodigo As String = ""
                    If re.IncluirCodigoVerificacion Then LeyendaUrlCodigo = "Verificación del documento en: https://ventanilla.example/VerificaDocumento.aspx" & " Código Verificación:" & "*Pendiente*"

                    Dim LeyendaPie As String = "Corporación Profesional de Ejemplo. Calle Mayor, 1 - 1ª Planta  -  00000 Ciudad  -  Tel 900 000 000    www.corporacion.example"
                    ' One entry per validator in order of ApellidosNombre, shaped as
                    ' "name|cargo|CERT_ID". The certificate is the unexpired one with the latest
                    ' expiry, or a no-certificate marker when none exists; those people are also
                    ' listed in a warning.
                    Dim Firmantes(re.validadoresregistrosalida.Count - 1) As String
                    Dim n = 0
                    Dim NoFirmantes As String = ""
                    For Each vre In re.validadoresregistrosalida.OrderBy(Function(x) x.firmantesregistro.ApellidosNombre).ToList()
                        Dim cer = (From x In vre.firmantesregistro.personas.certificados Where x.Fecha_Caducidad > Now Order By x.Fecha_Caducidad Descending).FirstOrDefault

                        If cer IsNot Nothing Then
                            Dim CERT_ID As String = cer.CERT_ID

                            Firmantes(n) = vre.firmantesregistro.personas.ApellidosNombre & "|" & vre.firmantesregistro.Cargo & "|" & CERT_ID
                        Else
                            NoFirmantes &= vre.firmantesregistro.personas.ApellidosNombre & vbNewLine
                            Firmantes(n) = vre.firmantesregistro.personas.ApellidosNombre & "|" & vre.firmantesregistro.Cargo & "|" & "** SIN CERTIFICADO **"

                        End If
                        n += 1

                    Next
                    If NoFirmantes <> "" Then DXMessageBox.Show("Atención. los siguientes firmantes del registro no tiene certificado en vigor: " & vbNewLine & NoFirmantes, "Atención")

                    ' For an annulling record the stamp also carries the annulled record's date
                    ' and number; otherwise Nothing and an empty number are passed.
                    If re.idRegistroAlQueAnula IsNot Nothing Then
                        Sellador.Sellador.SellaRegistro(True, fichero, Destino, "SALIDA", re.organos.Codigo, AhoraMysql(bd), "*Pendiente*", re.RegistroAlQueAnula.FechaRegistro, re.RegistroAlQueAnula.NumeroRegistro, 50, 43, re.PosicionSello, LeyendaComplGauss1, LeyendaCertificadoGauss, Firmantes, LeyendaPie, LeyendaUrlCodigo)

                    Else
                        Sellador.Sellador.SellaRegistro(True, fichero, Destino, "SALIDA", re.organos.Codigo, AhoraMysql(bd), "*Pendiente*", Nothing, "", 50, 43, re.PosicionSello, LeyendaComplGauss1, LeyendaCertificadoGauss, Firmantes, LeyendaPie, LeyendaUrlCodigo)

                    End If

                    Process.Start(Destino)
                    ' Uploads to SALIDA/<id>.pdf, the path VisualizaDocumento reads for prepared
                    ' records; the stored hash is what later skips this step and allows viewing.
                    If DXMessageBox.Show("¿Desea guardar el documento para su Registro y firma?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        DXSplashScreen.Show(Of SplashScreenJalberen)(WindowStartupLocation.CenterScreen)
                        DXSplashScreen.SetState("Enviando fichero al servidor ...")
                        Dim rutaFTP = "SALIDA/" + re.idRegistroSalida.ToString + ".pdf"
                        re.SHA256FicheroPendienteFirma = Comun.EnviaFicheroFTP(bd, fichero, rutaFTP)
                        re.FechaPreparacion = AhoraMysql(bd)
                        re.FechaError = Nothing
                        re.ErrorEnRegistro = ""
                        bd.SaveChanges()

                    End If

                End If

            End If
            ' Reloads the control so that the saved values and state show.
            apCL.RefrescaUC(False, False)
        Catch ex As TSException
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
            If Not TSException.Es(ex, "ERROR_SIMPLE.*") Then Comun.ErrorNoControladoApCL(apCL, ex)
            DXMessageBox.Show(ex.Message, "Error")

        Catch ex As Exception
            Comun.ErrorNoControladoApCL(apCL, ex)
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
            DXMessageBox.Show(ex.Message, "Error")

        Finally
            ' Closes the splash on every path, including after the upload.
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the action chosen in the selector; the ids match those built in ObtieneDataContext.
    ''' </summary>
    Private Sub apCL_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion
        Try
            Dim re As registrosalida = apCL.DataContext
            Select Case idAccion
                Case 1
                    VisualizaDocumento(bd, re)
                Case 2
                    If re.FechaValidacion IsNot Nothing Then
                        DXMessageBox.Show("No es posible realizar esta opción si el registro ya ha sido validado", "Atención")
                        Exit Select
                    Else
                        ' Clearing the hash and FechaPreparacion and then saving makes
                        ' DespuesGuardar ask for a new PDF.
                        re.FechaPreparacion = Nothing
                        'Guarda el registro
                        re.SHA256FicheroPendienteFirma = ""
                        apCL.Guardar(, , False)
                    End If

                Case 3
                    ' Annulment needs a stored, registered record that has not already been
                    ' annulled.
                    If apCL.Estado = EstadosCablin.Nuevo OrElse re.FechaRegistro Is Nothing Then
                        DXMessageBox.Show("No se puede realizar esta accion en un registro nuevo o aún no registrados", "Atención")
                        Exit Select
                    End If
                    If re.idRegistroCorregido IsNot Nothing Then
                        DXMessageBox.Show("El registro ya fue anulado", "Atención")
                        Exit Select
                    End If
                    If DXMessageBox.Show("Esta acción no se podrá deshacer. ¿Desea continuar?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                        ' The replacement copies the content, organ, type, validators (by
                        ' idFirmante) and recipients. A copy of the email has no send date, so it
                        ' stays pending.
                        Dim res = New registrosalida
                        res.FechaAnulacion = Nothing
                        res.FechaDocumento = re.FechaDocumento

                        Dim Fec = AhoraMysql(bd)
                        res.FechaDocumento = re.FechaDocumento
                        res.FechaUltimaModificacion = Fec
                        res.FechaCreacion = Fec
                        res.idOrgano = re.idOrgano
                        res.idRegistroAlQueAnula = re.idRegistroSalida
                        res.idRegistroCorregido = Nothing
                        res.SHA256FicheroPendienteFirma = ""
                        res.SHA256RegistroAnterior = ""
                        res.Ubicacion = re.Ubicacion
                        res.Contenido = re.Contenido
                        res.idTipoRegistroSalida = re.idTipoRegistroSalida
                        res.DepartamentoOPersona = re.DepartamentoOPersona
                        If re.correos IsNot Nothing Then
                            Dim CorreoAnulado = New correos
                            With CorreoAnulado
                                .Asunto = re.correos.Asunto
                                .Cuerpo = re.correos.Cuerpo
                                .Destinatario = re.correos.Destinatario
                            End With
                            res.correos = CorreoAnulado
                        End If

                        For Each val As validadoresregistrosalida In re.validadoresregistrosalida
                            Dim vali As New validadoresregistrosalida
                            vali.idFirmante = val.idFirmante
                            res.validadoresregistrosalida.Add(vali)

                        Next
                        For Each des In re.destinatariosregistrosalida
                            Dim nue As New destinatariosregistrosalida
                            nue.idComunicante = des.idComunicante
                            nue.idDepartamentoOPersona = des.idDepartamentoOPersona

                            res.destinatariosregistrosalida.Add(nue)
                        Next
                        bd.AddToregistrosalida(res)

                        ' The first save gives the new record its id; only then can the old record
                        ' point to it and get FechaAnulacion in the second save.
                        bd.SaveChanges()
                        re.idRegistroCorregido = res.idRegistroSalida
                        re.FechaAnulacion = Fec
                        bd.SaveChanges()


                        apCL.RefrescaUC(False, False)
                        Dim uc As New ucRegistroSalida
                        Dim win = DirectCast(Window.GetWindow(Me), dxwInicio)
                        ' Opens the new record in its own tab so it can be prepared.
                        Comun.AbrirUcCL(uc, win.grupodoc, , apCL.dcfg, apCL.dcn, , apCL.dsc, apCL.OtrosParametros, res.idRegistroSalida, True)

                    End If

            End Select
        Catch ex As Exception
            Comun.ErrorNoControladoApCL(apCL, ex)
            DXMessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

#End Region

End Class
