' A WPF user control for viewing and editing one entidades record (titled "Comunicante") inside
' the ApCabLin header/line framework, with grids listing the entry and exit registers linked to
' it. The host hands over its ApCabLin with EstableceApCabLin and obtains a context from
' ObtieneContexto, which is the only place bd is set. Every later query reads bd, so that call
' must come first. ObtieneDataContext loads or creates the entity and fills the register grids,
' and EstableceOrigenDatosAuxiliares fills the combo lists. Events raised by apCL drive
' validation, the delete and save checks, and opening a register from a grid, while the date
' editors re-run the register queries.
Imports System.Data.Objects
Imports System.Windows
Imports DevExpress.Xpf.Core
Imports tsWPF
Imports tsl5.Extensiones

Class ucEntidad
    Implements IApCabLin
    ''' <summary>
    ''' Entity Framework context shared by every query, the permission check and the lookups in this
    ''' control; it is replaced on each call to ObtieneContexto.
    ''' </summary>
    Private bd As bdBELTERIA.gestioncacoaEntities
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below attach to whichever ApCabLin is
    ''' assigned; its DataContext holds the entidades being edited.
    ''' </summary>
    Private WithEvents apCL As ApCabLin
    Private _TipoEntidad As String
    Public Sub New(TipoEntidad As String)
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        Me._TipoEntidad = TipoEntidad

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub
    ''' <summary>
    ''' Fixed metadata for the host: this title, the key column "idEntidad" and the base table
    ''' "entidades".
    ''' </summary>
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Comunicante"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idEntidad"
        End Get
    End Property
    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "entidades"
        End Get
    End Property
    ''' <summary>
    ''' Assigning the field here attaches every apCL handler in this class, so no apCL event reaches
    ''' this control before this call.
    ''' </summary>
    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub

    ''' <summary>
    ''' Builds a fresh context through NuevaConexion on every call and stores it in bd before
    ''' returning it to the host.
    ''' </summary>
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto

        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)

        Return bd
    End Function
    ''' <summary>
    ''' Reads permissions for the "AP.ADMINISTRATIVOS" key and the current user through bd, so it
    ''' needs ObtieneContexto to have run.
    ''' </summary>
    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", bdBELTERIA.Utilidades.idusuario)
    End Function
    ''' <summary>
    ''' The tab shows the RazonSocial of the entity currently in apCL.DataContext.
    ''' </summary>
    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        Return ent.RazonSocial
    End Function
    ''' <summary>
    ''' Deletion is refused while the entity has any entry or any exit register, with the message
    ''' under key "1". Otherwise any earlier error stored under "1" is removed and deletion goes
    ''' ahead.
    ''' </summary>
    Private Sub apCL_AntesEliminar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesEliminar
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        If ent.registrosentrada.Any Or ent.registrossalida.Any Then
            Cancelar = True
            MensajesError = New Hashtable
            MensajesError.Add("1", "No se puede eliminar esta entidad si pertenece a algún documento o a algún registro de entrada/salida")
        Else
            Me.apCL.ErroresValidacion.EliminaError("1")
            Cancelar = False
        End If
    End Sub
    ''' <summary>
    ''' Save is cancelled only for a new record whose CIF is not empty after NothingAVacio and
    ''' already belongs to a stored entity. In every other case Cancelar is left as the host passed
    ''' it.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        If ent.CIF.NothingAVacio <> "" Then
            ' With And rather than AndAlso, both operands are evaluated, so the database query
            ' runs even when the record is not new.
            If (Me.apCL.Estado = EstadosCablin.Nuevo) And bd.entidades.Any(Function(x) x.CIF = ent.CIF) Then
                Cancelar = True
                MensajesError = New Hashtable
                ' A second query fetches the existing entity so that its RazonSocial can appear in
                ' the message.
                MensajesError.Add("1", "Ya existe una entidad con ese mismo cif (" & bd.entidades.First(Function(x) x.CIF = ent.CIF).RazonSocial & ")")
            End If
        End If

    End Sub
    Private Sub apCL_Cargado() Handles apCL.Cargado

    End Sub
    ''' <summary>
    ''' Dispatches on the lowercased grid name and column name. The "verdocumento" column shows the
    ''' document of the current row, and any other column opens that register in its own control
    ''' through AbrirUcCL, passing its id and the connection and configuration data taken from apCL.
    ''' </summary>
    Private Sub apCL_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
        Select Case Celda.View.DataControl.Name.ToLower
            Case "gcregistrosentrada"
                Select Case Celda.Column.FieldName.ToLower
                    Case "verdocumento"
                        Dim Reg As bdBELTERIA.registroentrada = Me.gcRegistrosEntrada.CurrentItem
                        ucRegistroEntrada.VisualizaDocumento(bd, Reg)
                    Case Else
                        Dim Reg As bdBELTERIA.registroentrada = Me.gcRegistrosEntrada.CurrentItem
                        Dim uc As New ucRegistroEntrada
                        ' The hosting window is cast to dxwInicio to reach its grupodoc, where the
                        ' new control is opened.
                        Dim dwi As dxwInicio = Window.GetWindow(Me)
                        AbrirUcCL(uc, dwi.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, Reg.idRegistroEntrada, True)
                End Select
            Case "gcregistrossalida"
                Select Case Celda.Column.FieldName.ToLower
                    Case "verdocumento"
                        Dim Reg As bdBELTERIA.registrosalida = Me.gcRegistrosSalida.CurrentItem
                        ucRegistroSalida.VisualizaDocumento(bd, Reg)
                    Case Else
                        Dim Reg As bdBELTERIA.registrosalida = Me.gcRegistrosSalida.CurrentItem
                        Dim uc As New ucRegistroSalida
                        Dim dwi As dxwInicio = Window.GetWindow(Me)
                        AbrirUcCL(uc, dwi.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, Reg.idRegistroSalida, True)
                End Select

        End Select
    End Sub
    ''' <summary>
    ''' The field name comes from the PropiedadesTS of the editor's parent, reached late-bound
    ''' through sender. Any exception in this handler, including the deliberate one below, is shown
    ''' in a message box and marks the value invalid.
    ''' </summary>
    Private Sub ucEntidad_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Try
            Dim pts As tsWPF.PropiedadesTS = sender.Parent.propiedadests
            If pts IsNot Nothing Then
                Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
                Select Case pts.NombreCampo.ToLower
                    Case "codigopostal"
                        If e.Value IsNot Nothing Then
                            Dim cp As String = e.Value.ToString
                            ' The query is deferred, so Count and First below each send it to the
                            ' database again.
                            Dim mcp = From c In bd.codigospostales Where c.CodigoPostal = cp Select c.municipios
                            If mcp.Count = 0 Then

                                ' When the exact code has no match, its first three characters
                                ' plus "00" are tried instead. For example, "28013" becomes
                                ' "28000". A code of two characters or fewer is queried again
                                ' unchanged.
                                If cp.Length > 2 Then
                                    cp = cp.Substring(0, 3) & "00"
                                End If
                                mcp = From c In bd.codigospostales Where c.CodigoPostal = cp Select c.municipios
                            End If
                            ' Town and province are taken from the first matching municipality
                            ' only.
                            If mcp.Count > 0 Then
                                ent.Poblacion = mcp.First.Nombre
                                ent.Provincia = mcp.First.provincias.Nombre
                            End If
                        End If
                    Case "poblacion"
                        If e.Value IsNot Nothing Then
                            Dim poblacion As String = e.Value.ToString
                            ' Exact name match; when several municipalities share the name, the
                            ' first one decides the province.
                            Dim m = From p In bd.municipios Where p.Nombre = poblacion
                            If m.Count > 0 Then
                                ent.Provincia = m.First.provincias.Nombre
                            End If
                        End If
                    Case "cif"
                        ' The previous cif error is cleared before the new value is checked.
                        Me.apCL.ErroresValidacion.EliminaError("cif")
                        If e.Value IsNot Nothing Then
                            ' CalculoLetraCif returns the CIF to store. If it differs from the
                            ' uppercased input, both the entity and the editor's value, through
                            ' ValorOriginalCambiado, receive the corrected text.
                            Dim cif As String = tsl5.Utilidades.CalculoLetraCif(CStr(e.Value))
                            If cif <> e.Value.ToString.ToUpper Then
                                ent.CIF = cif
                                ValorOriginalCambiado = cif
                            End If
                            ' For a new record whose CIF already exists, Yes reloads the control
                            ' with the stored entity in Consulta state. No throws, and the Catch
                            ' below rejects the value.
                            If Me.apCL.Estado = EstadosCablin.Nuevo Then
                                If bd.entidades.Any(Function(x) x.CIF = cif) Then
                                    Dim entExistente As bdBELTERIA.entidades = bd.entidades.First(Function(x) x.CIF = cif)

                                    If DXMessageBox.Show("Ya existen datos de la persona/sociedad con este cif. ¿Desea Recuperar dichos datos?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                                        Me.apCL.EstableceDataContext(entExistente.idEntidad, False)

                                        Me.apCL.Estado = EstadosCablin.Consulta
                                    Else
                                        Throw New Exception("Ya existe una persona/sociedad con el mismo cif")
                                    End If
                                End If
                            End If
                        End If

                    ' Same letter correction as for cif, but with no duplicate check.
                    Case "cifrepresentante"
                        Me.apCL.ErroresValidacion.EliminaError("cifrepresentante")
                        If e.Value IsNot Nothing Then
                            Dim cifrepresentante As String = tsl5.Utilidades.CalculoLetraCif(CStr(e.Value))
                            If cifrepresentante <> e.Value.ToString.ToUpper Then
                                ent.CIFRepresentante = cifrepresentante
                                ValorOriginalCambiado = cifrepresentante
                            End If

                        End If
                End Select
            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
            e.IsValid = False
        End Try
    End Sub
    ''' <summary>
    ''' The domicile types are the enumeraciones of group "TD". Towns are projected to code, name
    ''' and province name and materialized at once with ToList.
    ''' </summary>
    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        Me.cbTipoDomicilio.ItemsSource = From t In bd.enumeraciones Where t.gruposenumeraciones.Grupo = "TD"

        Me.cbPoblacion.ItemsSource = (From m In bd.municipios Select m, provincia = m.provincias.Nombre Select m.CodigoMunicipio, m.Nombre, provincia).ToList

    End Sub
    ''' <summary>
    ''' A Nothing key gives a new, unsaved entity. Any other key is converted with CInt and loaded
    ''' by idEntidad. When BackGround is set, a load failure removes this control's panel from
    ''' grupodoc instead of rethrowing. Errors that leave the method are rewrapped with the same
    ''' message.
    ''' </summary>
    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim ent As bdBELTERIA.entidades = Nothing
        Try
            If ValorCampoIndice Is Nothing Then
                ent = New bdBELTERIA.entidades
            Else
                Try
                    Dim id As Integer = CInt(ValorCampoIndice)
                    ' First throws when no row has this id. The outer Catch rethrows that error.
                    ent = (From r In bd.entidades Where r.idEntidad = id).First
                Catch ex As Exception
                    If BackGround Then
                        Comun.dwi.grupodoc.Items.Remove(Me.apCL.DocPanel)
                    Else
                        Throw
                    End If
                End Try

            End If

            ' The components grid, both register grids and the control's DataContext are all bound
            ' to the same entity, so its bindings show the loaded or new record.
            Me.gcComponentes.ItemsSource = ent.componentesentidades

            EstableceRE(ent)
            EstableceRS(ent)
            Me.DataContext = ent
            Me.gcComponentes.ItemsSource = ent.componentesentidades
            Return ent
        Catch ex As Exception
            Throw New Exception(ex.Message, ex)
        End Try
    End Function
    Private Sub EstableceRE(Ent As bdBELTERIA.entidades)
        ' Only registers of the current organ are listed. The end bound is the day after the
        ' final date, exclusive, so a range from day 1 to day 10 includes the whole of day 10.
        Dim l = From x In bd.remitentesregistroentrada Where x.idComunicante = Ent.idEntidad And x.registroentrada.idOrgano = bdBELTERIA.Utilidades.idOrgano Order By x.registroentrada.FechaEntrada Select x.registroentrada
        ' The start date is inclusive. For example, a start of day 5 at midnight keeps every entry
        ' dated from day 5 onward.
        If Me.deFechaInicioEntrada.EditValue IsNot Nothing Then
            Dim finicio As Date = Me.deFechaInicioEntrada.EditValue
            l = l.Where(Function(x) x.FechaEntrada >= finicio And x.idOrgano = bdBELTERIA.Utilidades.idOrgano).OrderBy(Function(x) x.FechaEntrada)
        End If
        If Me.deFechaFinalEntrada.EditValue IsNot Nothing Then
            Dim fin As Date = CDate(Me.deFechaFinalEntrada.EditValue).AddDays(1)
            l = l.Where(Function(x) x.FechaEntrada < fin And x.idOrgano = bdBELTERIA.Utilidades.idOrgano).OrderBy(Function(x) x.FechaEntrada)
        End If
        ' ToList runs the query once, so the grid holds a fixed list until a date editor changes
        ' and this method runs again.
        Me.gcRegistrosEntrada.ItemsSource = l.ToList
    End Sub
    Private Sub EstableceRS(Ent As bdBELTERIA.entidades)
        ' Exit registers are filtered and ordered by FechaCreacion, not by an exit date. The final
        ' day is included here as well.
        Dim l = From x In bd.destinatariosregistrosalida Where x.idComunicante = Ent.idEntidad And x.registrosalida.idOrgano = bdBELTERIA.Utilidades.idOrgano Order By x.registrosalida.FechaCreacion Select x.registrosalida
        If Me.deFechaInicioSalida.EditValue IsNot Nothing Then
            Dim finicio As Date = Me.deFechaInicioSalida.EditValue
            l = l.Where(Function(x) x.FechaCreacion >= finicio And x.idOrgano = bdBELTERIA.Utilidades.idOrgano).OrderBy(Function(x) x.FechaCreacion)
        End If
        If Me.deFechaFinalSalida.EditValue IsNot Nothing Then
            Dim fin As Date = CDate(Me.deFechaFinalSalida.EditValue).AddDays(1)
            l = l.Where(Function(x) x.FechaCreacion < fin And x.idOrgano = bdBELTERIA.Utilidades.idOrgano).OrderBy(Function(x) x.FechaCreacion)
        End If
        Me.gcRegistrosSalida.ItemsSource = l.ToList
    End Sub

    ''' <summary>
    ''' Each date editor re-queries its own grid for the entity in apCL.DataContext, so apCL must
    ''' already be assigned when a date changes.
    ''' </summary>
    Private Sub deFechaInicioEntrada_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles deFechaInicioEntrada.EditValueChanged
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        EstableceRE(ent)
    End Sub

    Private Sub deFechaFinalEntrada_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles deFechaFinalEntrada.EditValueChanged
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        EstableceRE(ent)
    End Sub

    ''' <summary>
    ''' Changing either exit date re-runs only the exit register query; the entry grid is untouched.
    ''' </summary>
    Private Sub deFechaFinalSalida_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles deFechaFinalSalida.EditValueChanged
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        EstableceRS(ent)
    End Sub

    Private Sub deFechaInicioSalida_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles deFechaInicioSalida.EditValueChanged
        Dim ent As bdBELTERIA.entidades = Me.apCL.DataContext
        EstableceRS(ent)
    End Sub
End Class
