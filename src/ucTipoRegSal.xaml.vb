' A WPF user control edits one tiposregistrosalida record inside an ApCabLin host, and supplies it
' with a title, key field, table name, context, permissions and data. The host must call
' EstableceApCabLin first and then ObtieneContexto, because every later member reads apCL or bd.
' ObtieneDataContext loads or creates the record, binds the recipients grid and fills the signer
' grid for the record's organo. Buttons edit the current recipient row, and a change of idOrgano
' reloads the signers. Before saving, the signers selected in gcValidadores are reconciled into
' the record's validadorestiposregistrosalida.
Imports TSWPF
Imports TSL5
Imports System.Data.Objects
Imports bdBELTERIA
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors
Imports System.Data.Objects.SqlClient
Imports System.Windows

Public Class ucTipoRegSal
    Implements IApCabLin
    ''' <summary>
    ''' Passed to the entity selection dialog opened by btBuscarEntidad_Click.
    ''' </summary>
    Dim Ents As List(Of entidades)

    ''' <summary>
    ''' Set by ObtieneContexto and shared by every query, deletion and dialog in this class, so none
    ''' of them work before that call.
    ''' </summary>
    Dim bd As gestioncacoaEntities
    ''' <summary>
    ''' The host whose events are handled below; its DataContext holds the record being edited.
    ''' </summary>
    Private WithEvents apCL As ApCabLin

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Tipo Registro de Salida"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idTipoRegistroSalida"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "tiposregistrosalida"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    ''' <summary>
    ''' Gestión de evento Enlazar del Ap (formulario)
    ''' </summary>
    Private Sub apCL_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
    End Sub

    ''' <summary>
    ''' Creación del contexto a utilizar en la transacción
    ''' </summary>
    ''' <returns>Contexto a utilizar</returns>
    Public Function ObtieneContexto(dcn As TSL5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        ' Each call replaces bd, so entities loaded before the call belong to the previous
        ' context.
        bd = Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function


    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        Dim p As Permisos

        ' Permissions come from the "AP.ADMINISTRATIVOS" area for the host's current user, and
        ' deletion is then switched off whatever was granted.
        p = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", Me.apCL.dsc.idUsuario)
        p.Eliminar = False
        Return p

    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim tre As tiposregistrosalida

        ' Assumes the DataContext is a tiposregistrosalida; the tab shows its Descripcion.
        tre = Me.apCL.DataContext
        Return tre.Descripcion

    End Function


    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        Dim tre As tiposregistrosalida = Me.apCL.DataContext

        ' Keeps the record's own organo even when it is retired; for example, a record with
        ' retired organo 5 still finds organo 5 in the list and can show it.
        Me.cbOrgano.ItemsSource = Me.bd.organos.Where(Function(x) x.FechaBaja Is Nothing OrElse x.idOrgano = tre.idOrgano).ToList

        ' Only entities with no FechaBaja are offered, sorted by RazonSocial.
        Me.cbDestinatario.ItemsSource = Me.bd.entidades.Where(Function(X) X.FechaBaja Is Nothing).OrderBy(Function(x) x.RazonSocial).ToList
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim tre As tiposregistrosalida


        ' No key means a new record dated today; it is not attached to bd here.
        If ValorCampoIndice Is Nothing Then
            tre = New tiposregistrosalida
            tre.FechaAlta = Now.Date
        Else
            Dim idTipo As Integer = ValorCampoIndice
            ' First throws when no row has this id.
            tre = Me.bd.tiposregistrosalida.First(Function(x) x.idTipoRegistroSalida = idTipo)
        End If
        ' The grid is bound to the record's own collection, so row edits go straight into the
        ' record.
        Me.gcdestinatarios.ItemsSource = tre.destinatariostiposregistrosalida

        EstableceRemitentes(tre)

        Return tre
    End Function


    Private Sub EstableceRemitentes(tre As tiposregistrosalida)
        ' The signers and selection of the record or organo shown before are dropped first.
        Me.gcValidadores.ItemsSource = Nothing
        Me.gcValidadores.SelectedItems.Clear()
        ' Si ha sido seleccionado
        If tre.idOrgano IsNot Nothing Then
            ' Signers are those whose person belongs to the chosen organo; with no organo chosen,
            ' the validators grid stays empty.
            Dim lfirmantes As List(Of firmantesregistro) = Me.bd.firmantesregistro.Where(Function(x) x.personas.idOrgano = tre.idOrgano.Value).ToList
            ' Sorting happens in memory and is deferred, so each Any and First below enumerates
            ' the sorted list again.
            Dim firmantes As IOrderedEnumerable(Of firmantesregistro) = lfirmantes.OrderBy(Function(x) x.ApellidosNombre)

            Me.gcValidadores.ItemsSource = firmantes

            ' Stored validators whose signer is not in this organo's list stay unselected, so
            ' AntesGuardar deletes them on the next save.
            For Each v As validadorestiposregistrosalida In tre.validadorestiposregistrosalida
                If firmantes.Any(Function(x) x.idFirmante = v.idFirmante) Then
                    Me.gcValidadores.SelectedItems.Add(firmantes.First(Function(x) x.idFirmante = v.idFirmante))
                End If
            Next
        End If
    End Sub

    Private Sub tvDestinatarios_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tvDestinatarios.CellValueChanged
        Dim x As destinatariostiposregistrosalida = e.Row
        ' Field names are compared in lower case.
        Select Case e.Column.FieldName.ToLower
            ' A new recipient entity clears the department or person, which belonged to the
            ' previous entity.
            Case "idcomunicante"
                x.idDepartamentoOPersona = Nothing
                x.componentesentidades = Nothing
        End Select
    End Sub


    ''' <summary>
    ''' When no row is current, an accepted selection adds a new recipient row to the record instead
    ''' of changing an existing one.
    ''' </summary>
    Private Sub btBuscarEntidad_Click(sender As Object, e As RoutedEventArgs)
        Dim frm As New dxwSeleccionaEntidad(bd, Ents)
        Dim x As tiposregistrosalida = Me.apCL.DataContext
        Dim d As destinatariostiposregistrosalida = Me.gcdestinatarios.CurrentItem

        If frm.ShowDialog Then
            If d Is Nothing Then
                d = New destinatariostiposregistrosalida
                x.destinatariostiposregistrosalida.Add(d)
            End If
            d.idComunicante = frm.Ent.idEntidad
            d.entidades = frm.Ent
            d.idDepartamentoOPersona = Nothing
            d.componentesentidades = Nothing
            Dim tv As TableView = Me.gcdestinatarios.View
            ' Values set in code are committed and then the grid is refreshed so that the row
            ' shows them.
            tv.CommitEditing()
            Me.gcdestinatarios.RefreshData()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no recipient row is current.
    ''' </summary>
    Private Sub btEliminaDepartamento_Click(sender As Object, e As RoutedEventArgs)
        Dim x As destinatariostiposregistrosalida = Me.gcdestinatarios.CurrentItem
        If x IsNot Nothing Then
            x.idDepartamentoOPersona = Nothing
            x.componentesentidades = Nothing
            Dim tv As TableView = Me.gcdestinatarios.View
            tv.CommitEditing()
            Me.gcdestinatarios.RefreshData()
        End If
    End Sub

    Private Sub btBuscaDepartamento_Click(sender As Object, e As RoutedEventArgs)
        Dim x As tiposregistrosalida = Me.apCL.DataContext
        Dim d As destinatariostiposregistrosalida = Me.gcdestinatarios.CurrentItem

        If d IsNot Nothing Then
            ' The dialog is limited to the components of the row's entity (idComunicante).
            Dim frm As New dxwSeleccionaDepartamentooPersona(bd, d.idComunicante)

            If frm.ShowDialog Then
                ' Both the key and the navigation property are set; First throws if the chosen
                ' component is not in bd.
                d.idDepartamentoOPersona = bd.componentesentidades.First(Function(p) p.idComponente = frm.idComponente).idComponente
                d.componentesentidades = bd.componentesentidades.First(Function(p) p.idComponente = frm.idComponente)
                Dim tv As TableView = Me.gcdestinatarios.View
                tv.CommitEditing()
                Me.gcdestinatarios.RefreshData()

            End If
        End If
    End Sub

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar
        Try
            Dim tr As tiposregistrosalida = Me.apCL.DataContext
            Dim lvalidadores As List(Of firmantesregistro) = Me.gcValidadores.SelectedItems.Cast(Of firmantesregistro).ToList

            ' Walks backwards so that removals by DeleteObject do not shift the indexes still to
            ' visit. Example: with stored signers 1, 2, 3 and selection 1, 4, the validators for 3
            ' and 2 are deleted and a new one for 4 is added.
            For i As Integer = tr.validadorestiposregistrosalida.Count - 1 To 0 Step -1
                Dim v As validadorestiposregistrosalida = tr.validadorestiposregistrosalida(i)
                If Not lvalidadores.Any(Function(x) x.idFirmante = v.idFirmante) Then
                    bd.validadorestiposregistrosalida.DeleteObject(v)
                End If
            Next

            ' Only selected signers without a stored validator are added, so existing rows are not
            ' duplicated.
            For Each fr As firmantesregistro In lvalidadores
                If Not tr.validadorestiposregistrosalida.Any(Function(x) x.idFirmante = fr.idFirmante) Then
                    Dim v As New validadorestiposregistrosalida
                    v.idFirmante = fr.idFirmante
                    tr.validadorestiposregistrosalida.Add(v)
                End If
            Next

        Catch ex As Exception
            ' Any exception cancels the save and reports its message under the key
            ' "Almacenar-Excepcion".
            Cancelar = True
            MensajesError = New Hashtable
            MensajesError.Add("Almacenar-Excepcion", ex.Message)
        End Try
    End Sub

    Private Sub apCL_ValidarControl(sender As Object, e As ValidationEventArgs, ByRef ErrorValidacion As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Try
            ' The late-bound access throws when the sender's parent has no propiedadests, and the
            ' catch below then marks the input invalid.
            Dim cp As PropiedadesTS = sender.parent.propiedadests

            If cp IsNot Nothing Then
                Dim tre As tiposregistrosalida = Me.apCL.DataContext
            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
            e.IsValid = False
        End Try
    End Sub

    ''' <summary>
    ''' After idOrgano changes, EstableceRemitentes reloads the signers for the new organo and
    ''' clears the current selection.
    ''' </summary>
    Private Sub apCL_CampoActualizado(sender As Object, e As System.Windows.Data.DataTransferEventArgs) Handles apCL.CampoActualizado
        Try
            Dim tre As tiposregistrosalida = Me.apCL.DataContext
            Dim tsc As tsLayoutItem

            tsc = sender.parent
            ' The field name comes from the sender's tsLayoutItem parent and is compared in lower
            ' case.
            Select Case tsc.PropiedadesTS.NombreCampo.ToLower
                Case "idorgano"
                    EstableceRemitentes(tre)
                Case Else

            End Select
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error apcl_CampoActualizado")
        End Try
    End Sub
End Class
