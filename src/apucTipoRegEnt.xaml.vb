' A WPF user control that edits one tiposregistroentrada record inside an ApCabLin host through
' the IApCabLin interface. The entity context kept in bd is created by ObtieneContexto, and the
' permission, lookup and data-context methods read it, so it must run before they do. The
' recipients grid lists the organ's active signers together with the record's stored recipients,
' with the stored ones preselected. Before saving, that selection is reconciled into
' destinatariostiporegent. The senders grid is filled through selection dialogs, and a sender's
' department or person is cleared whenever its entity changes.
Imports System.Windows
Imports tsWPF
Imports bdBELTERIA
Imports System.Data.Entity
Imports DevExpress.Xpf.Grid

Public Class ucTipoRegEnt
    Implements IApCabLin

    ''' <summary>
    ''' Entity context shared by every method here; it is Nothing until ObtieneContexto assigns it.
    ''' </summary>
    Private bd As gestioncacoaEntities
    ''' <summary>
    ''' Host control. WithEvents lets the Handles clauses below receive its events, and its
    ''' DataContext holds the record being edited.
    ''' </summary>
    WithEvents apCL As ApCabLin
    Dim Ents As List(Of entidades)


    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Tipo Registro de entrada "
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idTipoRegistroEntrada"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "tiposregistroentrada"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    ''' <summary>
    ''' The dcn argument is ignored, and each call replaces bd with a new context.
    ''' </summary>
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        ' Whatever the shared routine grants, deletion is always switched off for this screen.
        Dim Permisos As Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", apCL.dsc.idUsuario)
        Permisos.Eliminar = False
        Return Permisos
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim registro As tiposregistroentrada = apCL.DataContext
        Return registro.Descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares

        cbOrgano.ItemsSource = bd.organos.ToList
        ' Only entities with no FechaBaja are offered, ordered by RazonSocial.
        Me.cbRemitente.ItemsSource = bd.entidades.Where(Function(x) x.FechaBaja Is Nothing).OrderBy(Function(x) x.RazonSocial).ToList

    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim registro As tiposregistroentrada
        Dim idTipoRegistro As Integer
        ' Nothing means a new record, stamped with today's date. Otherwise First throws when no
        ' row has that key.
        If ValorCampoIndice Is Nothing Then
            registro = New tiposregistroentrada
            registro.FechaAlta = Now.Date
        Else
            idTipoRegistro = ValorCampoIndice
            registro = bd.tiposregistroentrada.First(Function(x) x.idTipoRegistroEntrada = idTipoRegistro)
        End If

        ' EliminarAnteriores is False here, so the stored recipients are kept and shown as
        ' selected.
        EstableceReceptoresTRE(registro, False)


        gcRemitentes.ItemsSource = registro.remitentestiposregistroentrada

        Return registro

    End Function

    ''' <summary>
    ''' Rebuilds the recipients grid for the record's organ. When idOrgano is Nothing it does
    ''' nothing, and the grid keeps its previous source.
    ''' </summary>
    Private Sub EstableceReceptoresTRE(re As tiposregistroentrada, EliminarAnteriores As Boolean)
        If re.idOrgano IsNot Nothing Then
            If EliminarAnteriores Then
                ' The loop runs backwards because each removal shrinks the collection. A row whose
                ' idDestinatario is 0 was never saved, so it is only detached; saved rows are
                ' marked for deletion in the context.
                For i As Integer = re.destinatariostiporegent.Count - 1 To 0 Step -1
                    Dim de As destinatariostiporegent = re.destinatariostiporegent.ElementAtOrDefault(i)
                    If re.destinatariostiporegent.ElementAtOrDefault(i).idDestinatario = 0 Then
                        re.destinatariostiporegent.Remove(de)
                    Else
                        bd.destinatariostiporegent.DeleteObject(de)
                    End If
                Next
                ' Clears the selection so picks made for the previous organ do not carry over.
                gcDestinatarios.ElementosSeleccionados = New DevExpress.Xpf.Core.ObservableCollectionCore(Of Object)
            End If

            Dim PersonasOrgano As List(Of personas)
            Dim PersonasConsulta As List(Of personas)
            Dim ListadoCompleto As List(Of personas)

            ' A person qualifies when they belong to the organ and have at least one
            ' firmantesregistro row without FechaBaja.
            PersonasOrgano = bd.personas.Where(Function(x) x.firmantesregistro.Any(Function(y) y.FechaBaja Is Nothing) And x.idOrgano = re.idOrgano).ToList

            Dim lista As New List(Of DestinatarioRE)

            Dim des As List(Of destinatariostiporegent)
            des = re.destinatariostiporegent.ToList

            PersonasConsulta = (From r In des Select r.personas).ToList()
            ' Stored recipients come first, then organ members not already present. The context
            ' returns one object per key, so a duplicate appears once. Example: stored A, B and
            ' organ B, C give A, B, C.
            ListadoCompleto = PersonasConsulta.Union(PersonasOrgano).ToList()
            For Each rec In ListadoCompleto
                Dim drre As New DestinatarioRE

                With drre
                    .idPersona = rec.idPersona
                    .ApellidosNombre = rec.ApellidosNombre
                    .CorreoElectronico = rec.CorreoElectronico
                End With
                lista.Add(drre)
            Next


            Me.gcDestinatarios.ItemsSource = lista


            ' indice follows ListadoCompleto, which is in the same order as lista. Each list
            ' position therefore maps to a grid row, and rows of stored recipients are selected.
            ' In the example, A and B are selected and C is not.
            Dim indice As Integer = 0
            For Each per In ListadoCompleto
                If des.Any(Function(x) x.idPersona = per.idPersona) Then
                    Dim rowHandle = gcDestinatarios.GetRowHandleByListIndex(indice)
                    gcDestinatarios.SelectItem(rowHandle)
                End If
                indice += 1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Reconciles the selected grid rows with destinatariostiporegent before the host saves. Any
    ''' exception cancels the save and reports its message under the key Almacenar-Excepcion.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Try

            Dim re As tiposregistroentrada = apCL.DataContext

            Dim LstDest As New List(Of DestinatarioRE)
            ' With no selection, LstDest stays empty, so every stored recipient is deleted below.
            If gcDestinatarios.ElementosSeleccionados IsNot Nothing Then
                LstDest = gcDestinatarios.ElementosSeleccionados.Cast(Of DestinatarioRE)().ToList

            End If
            ' The loop runs backwards because deleting an entity also removes it from the record's
            ' navigation collection.
            For i As Integer = re.destinatariostiporegent.Count - 1 To 0 Step -1
                If Not LstDest.Any(Function(x) x.idPersona = re.destinatariostiporegent.ElementAtOrDefault(i).idPersona) Then
                    bd.destinatariostiporegent.DeleteObject(re.destinatariostiporegent.ElementAtOrDefault(i))
                End If
            Next

            ' Only persons not yet present get a new row, so saving twice does not duplicate
            ' recipients.
            For Each pers In LstDest
                If Not re.destinatariostiporegent.Any(Function(x) x.idPersona = pers.idPersona) Then
                    Dim dtre As New destinatariostiporegent
                    dtre.idPersona = pers.idPersona
                    re.destinatariostiporegent.Add(dtre)
                End If
            Next

        Catch ex As Exception
            Cancelar = True
            MensajesError = New Hashtable
            MensajesError.Add("Almacenar-Excepcion", ex.Message)
        End Try
    End Sub

    Private Sub apCL_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles apCL.EjecutarAccion

    End Sub

    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo

            Case EstadosCablin.Alta

        End Select

    End Sub

    ''' <summary>
    ''' Clears the department or person of the current sender row. CommitEditing pushes the change
    ''' into the grid.
    ''' </summary>
    Private Sub btEliminaDepartamento_Click(sender As Object, e As RoutedEventArgs)
        Dim dre As remitentestiposregistroentrada = gcRemitentes.CurrentItem
        If dre IsNot Nothing Then
            dre.idDepartamentoOPersona = Nothing
            dre.componentesentidades = Nothing
            Dim tv As TableView = gcRemitentes.View
            tv.CommitEditing()
        End If
    End Sub

    Private Sub btBuscaDepartamento_Click(sender As Object, e As RoutedEventArgs)
        Dim re As tiposregistroentrada = apCL.DataContext
        Dim wdsel As New dxwSeleccionaEntidad(bd, Ents)
        Dim dre As remitentestiposregistroentrada = gcRemitentes.CurrentItem
        If dre IsNot Nothing Then


            Dim tvSel As New TableView
            ' The dialog lists the components of the current row's entity. The chosen component is
            ' then loaded from bd so that both the key and the navigation property can be set.
            Dim wSelDepPer As New dxwSeleccionaDepartamentooPersona(bd, dre.idComunicante)

            If wSelDepPer.ShowDialog = True Then
                Dim ComponenteSelec As componentesentidades = bd.componentesentidades.First(Function(x) x.idComponente = wSelDepPer.idComponente)
                dre.idDepartamentoOPersona = ComponenteSelec.idComponente
                dre.componentesentidades = ComponenteSelec
                Dim tv As TableView = gcRemitentes.View
                tv.CommitEditing()

            End If
        End If
    End Sub

    Private Sub btBuscarEntidad_Click(sender As Object, e As RoutedEventArgs)
        Dim EntSel As New dxwSeleccionaEntidad(bd, Ents)

        Dim re As tiposregistroentrada = apCL.DataContext
        Dim dre As remitentestiposregistroentrada = gcRemitentes.CurrentItem

        If EntSel.ShowDialog = True Then

            ' With no current row, a new sender row is created and attached to the record before
            ' the entity is assigned.
            If dre Is Nothing Then
                dre = New remitentestiposregistroentrada
                re.remitentestiposregistroentrada.Add(dre)
            End If

            dre.idComunicante = EntSel.Ent.idEntidad
            dre.entidades = EntSel.Ent
            ' The previous department or person belonged to the old entity, so it is cleared.
            dre.idDepartamentoOPersona = Nothing
            dre.componentesentidades = Nothing
            Dim tv As TableView = gcRemitentes.View
            tv.CommitEditing()
        End If
    End Sub



    ''' <summary>
    ''' Applies the same rule when the entity column is edited directly in the grid: the row's
    ''' department or person is cleared.
    ''' </summary>
    Private Sub tvRemitentes_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tvRemitentes.CellValueChanged
        Dim NombreColumna As String = e.Column.FieldName.ToLower
        Select Case NombreColumna
            Case "idcomunicante"
                Dim dre As remitentestiposregistroentrada = e.Row
                dre.idDepartamentoOPersona = Nothing
                dre.componentesentidades = Nothing
        End Select
    End Sub

    Private Sub apCL_CampoActualizado(sender As Object, e As System.Windows.Data.DataTransferEventArgs) Handles apCL.CampoActualizado

        Try
            Dim re As tiposregistroentrada = apCL.DataContext
            ' Assumes the sender's parent is a tsLayoutItem, whose field name selects the
            ' reaction.
            Dim cmpts As tsWPF.tsLayoutItem = sender.parent
            Dim NombreCampo As String = cmpts.PropiedadesTS.NombreCampo.ToLower
            Select Case NombreCampo
                Case "idorgano"
                    ' Changing the organ rebuilds the recipients list and discards the previous
                    ' recipients.
                    EstableceReceptoresTRE(re, True)
            End Select
        Catch ex As Exception
            ' Errors are shown in a message box instead of propagating to the host.
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error apcl_CampoActualizado")
        End Try

    End Sub
End Class
