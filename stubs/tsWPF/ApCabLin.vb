' Stand-in for the outside framework tsWPF: ApCabLin, the host of a header/detail screen (IApCabLin).
' It opens the screen in a tab with its toolbar, loads its record, hooks its editors and grids, and
' saves or deletes the record through the screen's ObjectContext.
Imports System.Data.Objects
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Grid

Namespace tsWPF

    Public Class ApCabLin
        Implements IAnfitrion

        ''' <summary>Help callback of a screen (the app passes Nothing).</summary>
        Public Delegate Sub Ayuda(Aplicacion As Object)
        ''' <summary>Loads, saves or deletes a grid layout (the app's Comun.Diseño).</summary>
        Public Delegate Function Diseño(bd As ObjectContext, Operacion As OperacionDiseñoEnum, CodigoAplicacion As String, ByRef DescripcionDiseño As String, ByRef TodosUsuarios As Boolean, DiseñoActual As Byte()) As Byte()
        ''' <summary>Receives the errors the host cannot handle.</summary>
        Public Delegate Sub ErrorNoControlado(Aplicacion As ApCabLin, ex As Exception)

        Public Event AntesGuardar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable)
        Public Event DespuesGuardar(sender As Object, e As ItemClickEventArgs, Cancelar As Boolean)
        Public Event AntesEliminar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable)
        Public Event EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer)
        Public Event ImprimirPlantilla(sender As Object, e As ItemClickEventArgs, idPlantilla As Integer)
        Public Event EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin)
        Public Event Cargado()
        Public Event Enlazar(Celda As EditGridCellData, Defecto As Boolean)
        Public Event ValidarControl(sender As Object, e As ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object)
        Public Event CampoActualizado(sender As Object, e As DataTransferEventArgs)

        Public ReadOnly Property uc As IApCabLin
        Public ReadOnly Property ContenedorCL As Contenedor
        Public ReadOnly Property DocPanel As DocumentPanel
        Public ReadOnly Property GrupoDocumentos As DocumentGroup
        Public ReadOnly Property dcfg As tsl5.Datos.DatosConfiguracionCliente
        Public ReadOnly Property dcn As tsl5.Datos.DatosConexionCliente
        Public ReadOnly Property dsc As tsl5.Datos.DatosSesionCliente
        Public ReadOnly Property OtrosParametros As String
        Public ReadOnly Property ErroresValidacion As New ListaErroresValidacion
        ''' <summary>False while a record loads, so that the validations do not run then.</summary>
        Public ReadOnly Property ValidarControles As Boolean
        ''' <summary>The record being edited (what the screen's ObtieneDataContext gave).</summary>
        Public Property DataContext As Object

        Private ctx As ObjectContext
        Private Permisos As Permisos
        Private ValorCampoIndice As Object
        Private ReadOnly TagsApARefrescar As String()
        Private ReadOnly FuncionDiseño As Diseño
        Private ReadOnly FuncionError As ErrorNoControlado
        Private SoloLectura, Cargando As Boolean
        Private ReadOnly Enganchados As New HashSet(Of Object)

        Private _Estado As EstadosCablin
        Public Property Estado As EstadosCablin
            Get
                Return _Estado
            End Get
            Set(value As EstadosCablin)
                Dim anterior = _Estado
                _Estado = value
                If Cargando Then Return
                Botones()
                If anterior <> value Then RaiseEvent EstadoCambiado(anterior, value)
            End Set
        End Property

        Private Sub New(uc As IApCabLin, Grupo As DocumentGroup, Tags As String(), dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String, FuncionDiseño As Diseño, FuncionError As ErrorNoControlado)
            Me.uc = uc : GrupoDocumentos = Grupo : TagsApARefrescar = Tags
            Sesion.Recuerda(dcfg, dcn, dsc)
            Me.dcfg = If(dcfg, Sesion.dcfg) : Me.dcn = If(dcn, Sesion.dcn) : Me.dsc = If(dsc, Sesion.dsc)
            Me.OtrosParametros = If(OtrosParametros, "") : Me.FuncionDiseño = FuncionDiseño : Me.FuncionError = FuncionError
            ContenedorCL = New Contenedor
            With ContenedorCL
                AddHandler .btNuevo.ItemClick, Sub(s, e) Protege(Sub()
                                                                     ctx = uc.ObtieneContexto(Me.dcn)
                                                                     Carga(Nothing, False, True)
                                                                 End Sub)
                AddHandler .btGuardar.ItemClick, Sub(s, e) Guardar(s, e)
                AddHandler .btEliminar.ItemClick, Sub(s, e) Elimina(s, e)
                AddHandler .btRefrescar.ItemClick, Sub(s, e) RefrescaUC()
                AddHandler .btImprimir.ItemClick, Sub(s, e) If .bePlantillas.EditValue IsNot Nothing Then Protege(Sub() RaiseEvent ImprimirPlantilla(s, e, CInt(.bePlantillas.EditValue)))
                AddHandler .btEjecutar.ItemClick, Sub(s, e) If .beAcciones.EditValue IsNot Nothing Then Protege(Sub() RaiseEvent EjecutarAccion(s, e, CInt(.beAcciones.EditValue)))
            End With
        End Sub

        ''' <summary>
        ''' Opens the screen in a tab of DocumentGroup with the record ValorCampoIndice (Nothing: a new one), or
        ''' activates the tab already open for the same screen and record (or IDAP= of OtrosParametros).
        ''' NumeroBD and FuncionAyuda are not used (the screens open their own context; the app passes no help).
        ''' </summary>
        Public Shared Sub AbrirUcCL(Aplicacion As IApCabLin, DocumentGroup As DocumentGroup, Optional TagsApARefrescar As String() = Nothing, Optional dcfg As tsl5.Datos.DatosConfiguracionCliente = Nothing, Optional dcn As tsl5.Datos.DatosConexionCliente = Nothing, Optional NumeroBD As Integer = 0, Optional dsc As tsl5.Datos.DatosSesionCliente = Nothing, Optional OtrosParametros As String = "", Optional ValorCampoIndice As Object = Nothing, Optional SoloUnNuevo As Boolean = True, Optional FuncionAyuda As Ayuda = Nothing, Optional FuncionDiseño As Diseño = Nothing, Optional ErrorNoControlado As ErrorNoControlado = Nothing)
            Dim id = IdPestaña(Aplicacion, OtrosParametros, ValorCampoIndice)
            If (ValorCampoIndice IsNot Nothing OrElse SoloUnNuevo) AndAlso Sesion.ActivaPestaña(DocumentGroup, id) Then Return
            Dim ap As New ApCabLin(Aplicacion, DocumentGroup, TagsApARefrescar, dcfg, dcn, dsc, OtrosParametros, FuncionDiseño, ErrorNoControlado)
            ap.Abre(ValorCampoIndice, id)
        End Sub

        Private Sub Abre(Valor As Object, id As String)
            Try
                _DocPanel = Sesion.NuevaPestaña(GrupoDocumentos, id, uc.Titulo, ContenedorCL, uc, Me)
                uc.EstableceApCabLin(Me)
                ctx = uc.ObtieneContexto(dcn)
                Permisos = If(uc.ObtienePermisos(), New Permisos)
                If Sesion.SinConsulta(Permisos, GrupoDocumentos, DocPanel) Then Return
                Carga(Valor, False, True)
                Sesion.AlCargar(uc, Sub() Protege(Sub()
                                                      Engancha()
                                                      RaiseEvent Cargado()
                                                  End Sub))
            Catch ex As Exception
                Falla(ex)
                Sesion.CierraPestaña(GrupoDocumentos, DocPanel)
            End Try
        End Sub

        ''' <summary>Loads the record with key Valor into DataContext (and the screen's), then its auxiliary data, state and title.</summary>
        Private Sub Carga(Valor As Object, BackGround As Boolean, Auxiliares As Boolean)
            Dim anterior = _Estado
            _ValidarControles = False
            Try
                Cargando = True
                Try
                    ValorCampoIndice = Valor
                    _Estado = If(Valor Is Nothing, EstadosCablin.Nuevo, EstadosCablin.Edicion)
                    Dim dc = uc.ObtieneDataContext(Valor, BackGround), ose As ObjectStateEntry = Nothing
                    ' A record the context already holds unchanged (loaded without a key) is edited, not new.
                    If Valor Is Nothing AndAlso dc IsNot Nothing AndAlso ctx.ObjectStateManager.TryGetObjectStateEntry(dc, ose) AndAlso ose.State = EntityState.Unchanged Then _Estado = EstadosCablin.Edicion
                    If dc Is Nothing AndAlso BackGround Then
                        Sesion.CierraPestaña(GrupoDocumentos, DocPanel)
                        Return
                    End If
                    DataContext = dc
                    CType(uc, FrameworkElement).DataContext = dc
                Finally
                    Cargando = False
                End Try
                Botones()
                RaiseEvent EstadoCambiado(anterior, _Estado)
                If Auxiliares Then uc.EstableceOrigenDatosAuxiliares(BackGround)
                PonTitulo()
                If CType(uc, FrameworkElement).IsLoaded Then Engancha()
            Finally
                _ValidarControles = True
            End Try
        End Sub

        Private Sub PonTitulo()
            If DocPanel Is Nothing Then Return
            Dim t As String
            Try
                t = If(uc.ObtieneTituloPestaña(), "").Trim
            Catch
                t = ""
            End Try
            DocPanel.Caption = If(t = "" OrElse t = uc.Titulo, uc.Titulo, uc.Titulo & ": " & t)
            DocPanel.Tag = IdPestaña(uc, OtrosParametros, ValorCampoIndice)
        End Sub

        Private Shared Function IdPestaña(uc As IApCabLin, OtrosParametros As String, Valor As Object) As String
            Return Sesion.IdPestaña(uc, OtrosParametros, If(Valor Is Nothing, "Nuevo", Valor.ToString))
        End Function

        Private Sub Botones()
            With ContenedorCL
                Dim nuevo = _Estado = EstadosCablin.Nuevo
                .btNuevo.IsEnabled = Permisos IsNot Nothing AndAlso Permisos.Nuevos
                .btGuardar.IsEnabled = Not SoloLectura AndAlso Permisos IsNot Nothing AndAlso If(nuevo, Permisos.Nuevos, Permisos.Modificar)
                .btEliminar.IsEnabled = Not SoloLectura AndAlso Not nuevo AndAlso Not TypeOf DataContext Is IEnumerable AndAlso Permisos IsNot Nothing AndAlso Permisos.Eliminar
                .btImprimir.IsEnabled = Permisos IsNot Nothing AndAlso Permisos.Impresion
                .siEstado.Content = If(SoloLectura, "Solo lectura", If(nuevo, "Nuevo", If(_Estado = EstadosCablin.Edicion, "Edición", "Consulta")))
            End With
        End Sub

        ''' <summary>Loads the record with another key (Nothing: a new one) in this tab.</summary>
        Public Sub EstableceDataContext(ValorCampoIndice As Object, BackGround As Boolean)
            Carga(ValorCampoIndice, BackGround, True)
        End Sub

        ''' <summary>
        ''' Reloads the record (its stored values; a new one in a fresh context, as Nuevo does) and, unless
        ''' SinAuxiliares, the auxiliary data.
        ''' </summary>
        Public Sub RefrescaUC(Optional BackGround As Boolean = False, Optional SinAuxiliares As Boolean = False)
            Protege(Sub()
                        Dim ose As ObjectStateEntry = Nothing
                        If _Estado = EstadosCablin.Nuevo Then
                            ctx = uc.ObtieneContexto(dcn)
                        ElseIf DataContext IsNot Nothing AndAlso ctx IsNot Nothing AndAlso ctx.ObjectStateManager.TryGetObjectStateEntry(DataContext, ose) AndAlso ose.State <> EntityState.Added Then
                            ctx.Refresh(RefreshMode.StoreWins, DataContext)
                        End If
                        Carga(ValorCampoIndice, BackGround, Not SinAuxiliares OrElse _Estado = EstadosCablin.Nuevo)
                    End Sub)
        End Sub

        Private Sub Refresca() Implements IAnfitrion.Refresca
            RefrescaUC(True)
        End Sub

        ''' <summary>Makes the screen read-only: editors, grids and the save/delete buttons.</summary>
        Public Sub EstableceSoloLectura()
            SoloLectura = True
            For Each o In Sesion.Descendientes(CType(uc, DependencyObject))
                If TypeOf o Is BaseEdit Then CType(o, BaseEdit).IsReadOnly = True
                If TypeOf o Is GridControl AndAlso TypeOf CType(o, GridControl).View Is TableView Then CType(CType(o, GridControl).View, TableView).AllowEditing = False
            Next
            Estado = EstadosCablin.Lectura
            Botones()
        End Sub

        ''' <summary>
        ''' Saves the record: AntesGuardar (which may cancel or give messages), the new record added to the set
        ''' NombreTablaBase, SaveChanges, DespuesGuardar, then the state goes to edit and the tabs
        ''' TagsApARefrescar reload. Returns True when it did NOT save. Silencioso: no message box on refusal.
        ''' (p4 is accepted for the callers, which always pass False.)
        ''' </summary>
        Public Function Guardar(Optional sender As Object = Nothing, Optional e As ItemClickEventArgs = Nothing, Optional Silencioso As Boolean = False, Optional p4 As Boolean = False) As Boolean
            Try
                ConfirmaEdicion()
                ErroresValidacion.EliminaErroresAlmacenar()
                Dim cancelar As Boolean, mensajes As Hashtable = Nothing
                RaiseEvent AntesGuardar(sender, e, cancelar, mensajes)
                Dim textos = ErroresValidacion.Mensajes
                If Sesion.Descendientes(CType(uc, DependencyObject)).OfType(Of BaseEdit).Any(Function(x) x.HasValidationError) Then textos.Add("Hay campos con valores no válidos.")
                If mensajes IsNot Nothing Then textos.AddRange(mensajes.Values.Cast(Of Object).Select(Function(x) CStr(x)))
                If cancelar OrElse textos.Count > 0 Then
                    If textos.Count > 0 AndAlso Not Silencioso Then DevExpress.Xpf.Core.DXMessageBox.Show(String.Join(vbCrLf, textos), "No se puede guardar")
                    Return True
                End If
                If DataContext IsNot Nothing AndAlso (_Estado = EstadosCablin.Nuevo OrElse TypeOf DataContext Is IList) Then Sesion.AgregaNuevos(ctx, uc.NombreTablaBase, DataContext)
                ctx.SaveChanges()
                If Not String.IsNullOrEmpty(uc.CampoIndice) AndAlso DataContext IsNot Nothing Then
                    Dim p = DataContext.GetType.GetProperty(uc.CampoIndice, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
                    If p IsNot Nothing Then ValorCampoIndice = p.GetValue(DataContext, Nothing)
                End If
                RaiseEvent DespuesGuardar(sender, e, False)
                If _Estado = EstadosCablin.Nuevo Then Estado = EstadosCablin.Edicion
                PonTitulo()
                Sesion.RefrescaPestañas(GrupoDocumentos, TagsApARefrescar)
                Return False
            Catch ex As Exception
                Falla(ex)
                Return True
            End Try
        End Function

        ''' <summary>Takes the value being typed in the focused editor, and the row being edited in the grids, into the record.</summary>
        Private Sub ConfirmaEdicion()
            For Each o In Sesion.Descendientes(CType(uc, DependencyObject))
                Dim ed = TryCast(o, BaseEdit)
                If ed IsNot Nothing AndAlso ed.IsKeyboardFocusWithin Then
                    Dim be = BindingOperations.GetBindingExpression(ed, BaseEdit.EditValueProperty)
                    If be IsNot Nothing AndAlso be.ParentBinding.Mode <> BindingMode.OneWay AndAlso be.ParentBinding.Mode <> BindingMode.OneTime Then be.UpdateSource()
                    ed.DoValidate()
                End If
                If TypeOf o Is GridControl Then CType(o, GridControl).View?.CommitEditing()
            Next
        End Sub

        ''' <summary>Deletes the record (after AntesEliminar and the user's confirmation) and closes the tab.</summary>
        Private Sub Elimina(sender As Object, e As ItemClickEventArgs)
            Protege(Sub()
                        Dim cancelar As Boolean, mensajes As Hashtable = Nothing
                        RaiseEvent AntesEliminar(sender, e, cancelar, mensajes)
                        If mensajes IsNot Nothing AndAlso mensajes.Count > 0 Then DevExpress.Xpf.Core.DXMessageBox.Show(String.Join(vbCrLf, mensajes.Values.Cast(Of Object)), "No se puede eliminar")
                        If cancelar OrElse (mensajes IsNot Nothing AndAlso mensajes.Count > 0) Then Return
                        If DevExpress.Xpf.Core.DXMessageBox.Show("¿Eliminar " & DocPanel.Caption & "?", "Eliminar", MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Return
                        Dim ose As ObjectStateEntry = Nothing
                        If DataContext IsNot Nothing AndAlso ctx.ObjectStateManager.TryGetObjectStateEntry(DataContext, ose) Then
                            ctx.DeleteObject(DataContext)
                            ctx.SaveChanges()
                        End If
                        Sesion.CierraPestaña(GrupoDocumentos, DocPanel)
                        Sesion.RefrescaPestañas(GrupoDocumentos, TagsApARefrescar)
                    End Sub)
        End Sub

        ''' <summary>Hooks the editors (ValidarControl, CampoActualizado) and grids (Enlazar, layouts) of the screen, once each.</summary>
        Private Sub Engancha()
            For Each o In Sesion.Descendientes(CType(uc, DependencyObject))
                If Not Enganchados.Add(o) Then Continue For
                If TypeOf o Is BaseEdit Then
                    Dim ed = CType(o, BaseEdit)
                    Sesion.NotificaCambios(ed)
                    AddHandler ed.Validate, AddressOf AlValidar
                    AddHandler ed.SourceUpdated, Sub(s, e)
                                                     If e.TargetObject Is ed AndAlso e.Property Is BaseEdit.EditValueProperty AndAlso TypeOf ed.Parent Is tsLayoutItem Then RaiseEvent CampoActualizado(ed, e)
                                                 End Sub
                ElseIf TypeOf o Is GridControl Then
                    Sesion.EnganchaRejilla(CType(o, GridControl), uc.GetType.Name, Function() ctx, FuncionDiseño, Sub(c) RaiseEvent Enlazar(c, False), AddressOf Falla)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Raises ValidarControl for an editor that has field properties (its Parent's PropiedadesTS, or its own),
        ''' then records the error it gives and writes back the value it changed.
        ''' </summary>
        Private Sub AlValidar(sender As Object, e As ValidationEventArgs)
            If Not ValidarControles Then Return
            Dim ed = CType(sender, BaseEdit)
            Dim emisor = Sesion.EmisorValidacion(ed)
            If emisor Is Nothing Then Return
            Try
                ErroresValidacion.EliminaErroresDe(ed)
                Dim ev As ErrorValidacion = Nothing, cambiado As Object = Nothing
                RaiseEvent ValidarControl(emisor, e, ev, cambiado)
                If ev IsNot Nothing Then
                    If ev.Control Is Nothing OrElse ev.Control Is emisor Then ev.Control = ed
                    ErroresValidacion.AgregaError(ev, e)
                End If
                If cambiado IsNot Nothing Then ed.Dispatcher.BeginInvoke(Sub() ed.EditValue = cambiado)
            Catch ex As Exception
                Falla(ex)
            End Try
        End Sub

        Private Sub Protege(a As Action)
            Sesion.Protege(a, FuncionError, Me)
        End Sub

        ''' <summary>An error the screen did not handle: to the ErrorNoControlado callback, and shown.</summary>
        Private Sub Falla(ex As Exception)
            Sesion.Falla(FuncionError, Me, ex)
        End Sub
    End Class

    ''' <summary>The validation errors of a screen (ApCabLin.ErroresValidacion); a screen cannot save while it has any.</summary>
    Public Class ListaErroresValidacion
        Private ReadOnly Errores As New List(Of ErrorValidacion)

        ''' <summary>Adds (or replaces, by Clave) an error and marks e invalid with its message.</summary>
        Public Sub AgregaError(ev As ErrorValidacion, Optional e As ValidationEventArgs = Nothing)
            If ev.Clave IsNot Nothing Then EliminaError(ev.Clave)
            Errores.Add(ev)
            If e IsNot Nothing Then
                e.IsValid = False
                e.ErrorContent = ev.Mensaje
            End If
        End Sub

        Public Sub EliminaError(Clave As String)
            Errores.RemoveAll(Function(x) String.Equals(x.Clave, Clave, StringComparison.OrdinalIgnoreCase))
        End Sub

        ' The errors without key of an editor are dropped when it validates again.
        Friend Sub EliminaErroresDe(Control As Object)
            Errores.RemoveAll(Function(x) x.Clave Is Nothing AndAlso x.Control Is Control)
        End Sub

        ' The errors a screen gives while saving ("Almacenar-..." keys) only hold for that save.
        Friend Sub EliminaErroresAlmacenar()
            Errores.RemoveAll(Function(x) x.Clave IsNot Nothing AndAlso x.Clave.StartsWith("almacenar", StringComparison.OrdinalIgnoreCase))
        End Sub

        Friend Function Mensajes() As List(Of String)
            Return Errores.Select(Function(x) x.Mensaje).ToList
        End Function
    End Class

End Namespace
