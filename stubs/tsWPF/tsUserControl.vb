' Stand-in for the outside framework tsWPF: tsUserControl, the base of the screens that run themselves
' in a tab (lists and read-only applications): the subclass gives its context, permissions, data and
' title; the base class builds the tab with its toolbar and raises the toolbar's events.
Imports System.Data.Objects
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Grid

Namespace tsWPF

    Public Class tsUserControl
        Inherits UserControl
        Implements IAnfitrion

        ''' <summary>Receives the errors the base class cannot handle.</summary>
        Public Delegate Sub ErrorNoControlado(Aplicacion As tsUserControl, ex As Exception)

        Public Event BotonNuevoPulsado()
        Public Event Enlazar(Celda As EditGridCellData, Defecto As Boolean)
        Public Event AntesEliminar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable, ByRef EliminacionManual As Boolean)
        Public Event DespuesGuardar(sender As Object, e As ItemClickEventArgs, OpcionGuardado As Integer)
        Public Event EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer)

        Public ReadOnly Property ContenedorAplicacion As New Contenedor
        Public Property docpanel As DocumentPanel
        Public Property OtrosParametros As String = ""
        ''' <summary>When True, the application reloads in the background each time its tab is shown again.</summary>
        Public Property HabilitarRefresco As Boolean

        Private _dcfg As tsl5.Datos.DatosConfiguracionCliente, _dcn As tsl5.Datos.DatosConexionCliente, _dsc As tsl5.Datos.DatosSesionCliente
        ''' <summary>The session data (those last given to a host when not set).</summary>
        Public Property dcfg As tsl5.Datos.DatosConfiguracionCliente
            Get
                Return If(_dcfg, Sesion.dcfg)
            End Get
            Set(value As tsl5.Datos.DatosConfiguracionCliente)
                _dcfg = value
            End Set
        End Property
        Public Property dcn As tsl5.Datos.DatosConexionCliente
            Get
                Return If(_dcn, Sesion.dcn)
            End Get
            Set(value As tsl5.Datos.DatosConexionCliente)
                _dcn = value
            End Set
        End Property
        Public Property dsc As tsl5.Datos.DatosSesionCliente
            Get
                Return If(_dsc, Sesion.dsc)
            End Get
            Set(value As tsl5.Datos.DatosSesionCliente)
                _dsc = value
            End Set
        End Property

        Private _Estado As Comun.EstadosAplicacion
        Public Property Estado As Comun.EstadosAplicacion
            Get
                Return _Estado
            End Get
            Set(value As Comun.EstadosAplicacion)
                _Estado = value
                ContenedorAplicacion.siEstado.Content = value.ToString
            End Set
        End Property

        Private bd As Object
        Private Grupo As DocumentGroup
        Private FuncionDiseño As ApCabLin.Diseño
        Private FuncionError As ErrorNoControlado

        Public Sub New()
            With ContenedorAplicacion
                AddHandler .btNuevo.ItemClick, Sub() RaiseEvent BotonNuevoPulsado()
                AddHandler .btGuardar.ItemClick, Sub(s, e) Protege(Sub()
                                                                       TryCast(bd, ObjectContext)?.SaveChanges()
                                                                       RaiseEvent DespuesGuardar(s, e, 0)
                                                                   End Sub)
                AddHandler .btEliminar.ItemClick, Sub(s, e) Protege(Sub() Elimina(s, e))
                AddHandler .btRefrescar.ItemClick, Sub() RefrescaUC()
                AddHandler .btEjecutar.ItemClick, Sub(s, e) If .beAcciones.EditValue IsNot Nothing Then Protege(Sub() RaiseEvent EjecutarAccion(s, e, CInt(.beAcciones.EditValue)))
                .bePlantillas.IsVisible = False : .btImprimir.IsVisible = False
            End With
            AddHandler IsVisibleChanged, Sub()
                                             If IsVisible AndAlso HabilitarRefresco AndAlso IsLoaded Then Refresca()
                                         End Sub
        End Sub

        ' What the subclass gives.
        Public Overridable ReadOnly Property idRegistroAplicacionActual As String
            Get
                Return Me.GetType.Name
            End Get
        End Property
        Public Overridable ReadOnly Property DescripcionRegistro As String
            Get
                Return ""
            End Get
        End Property
        Public Overridable ReadOnly Property NombreTablaBase As String
            Get
                Return ""
            End Get
        End Property
        Public Overridable Function ObtieneBD() As Object
            Return Nothing
        End Function
        Public Overridable Function ObtienePermisos() As Permisos
            Return New Permisos With {.Consultar = True}
        End Function
        ''' <summary>Loads the main data; returns the state of the application.</summary>
        Public Overridable Function EstableceDCPrincipal(Optional Background As Boolean = False, Optional FuerzaNuevo As Boolean = False, Optional Refrescar As Boolean = False) As Comun.EstadosAplicacion
            Return Comun.EstadosAplicacion.Normal
        End Function
        Public Overridable Sub EstableceDataContextSecundarios(Optional Background As Boolean = False)
        End Sub
        Public Overridable Sub EstableceTitulo()
        End Sub
        ''' <summary>Called once the application is loaded in its tab.</summary>
        Public Overridable Sub Cargado()
        End Sub

        ''' <summary>
        ''' Opens the application in a new tab of DocumentGroup: its data, toolbar (enabled by its permissions)
        ''' and title; once loaded, its grids get Enlazar on a row's double click and their layouts, then come
        ''' Cargado and the secondary data (which may depend on what Cargado sets). FuncionAyuda, p6, p7: not used
        ''' (the app passes Nothing, Nothing, True).
        ''' </summary>
        Public Sub AbreAplicacionEnPestaña(DocumentGroup As DocumentGroup, FuncionAyuda As ApCabLin.Ayuda, FuncionDiseño As ApCabLin.Diseño, ErrorNoControlado As ErrorNoControlado, OtrosParametros As String, p6 As Object, p7 As Boolean)
            Me.OtrosParametros = If(OtrosParametros, "") : Me.FuncionDiseño = FuncionDiseño : FuncionError = ErrorNoControlado : Grupo = DocumentGroup
            Try
                docpanel = Sesion.NuevaPestaña(DocumentGroup, Nothing, DescripcionRegistro, ContenedorAplicacion, Me, Me)
                bd = ObtieneBD()
                Dim p = If(ObtienePermisos(), New Permisos)
                If Sesion.SinConsulta(p, DocumentGroup, docpanel) Then Return
                With ContenedorAplicacion
                    .btNuevo.IsEnabled = p.Nuevos
                    .btGuardar.IsEnabled = p.Modificar
                    .btEliminar.IsEnabled = p.Eliminar
                End With
                Estado = EstableceDCPrincipal(False, False, False)
                EstableceTitulo()
                If docpanel.Tag Is Nothing Then docpanel.Tag = idRegistroAplicacionActual
                Sesion.AlCargar(Me, Sub() Protege(Sub()
                                                      For Each g In Sesion.Descendientes(Me).OfType(Of GridControl)
                                                          Sesion.EnganchaRejilla(g, Me.GetType.Name, Function() TryCast(bd, ObjectContext), Me.FuncionDiseño, Sub(c) RaiseEvent Enlazar(c, False), AddressOf Falla)
                                                      Next
                                                      Cargado()
                                                      EstableceDataContextSecundarios(False)
                                                  End Sub))
            Catch ex As Exception
                Falla(ex)
                Sesion.CierraPestaña(DocumentGroup, docpanel)
            End Try
        End Sub

        ''' <summary>Activates the tab of the application id (its tag, its idRegistroAplicacionActual or its type); False when none is open.</summary>
        Public Shared Function ActivaPestaña(DocumentGroup As DocumentGroup, IdAplicacion As String) As Boolean
            Dim Igual = Function(a As String) String.Equals(a, IdAplicacion, StringComparison.OrdinalIgnoreCase)
            Return Sesion.Activa(DocumentGroup, Sesion.BuscaPestaña(DocumentGroup, Function(p)
                                                                                       Dim u = TryCast(Sesion.Anfitrion(p), tsUserControl)
                                                                                       Return Igual(TryCast(p.Tag, String)) OrElse (u IsNot Nothing AndAlso (Igual(u.GetType.FullName) OrElse Igual(u.GetType.Name) OrElse Igual(u.idRegistroAplicacionActual)))
                                                                                   End Function))
        End Function

        ''' <summary>Reloads the main data (Refrescar), the secondary data and the title, from a fresh context (ObtieneBD).</summary>
        Public Sub RefrescaUC(Optional Background As Boolean = False, Optional p2 As Boolean = False)
            Protege(Sub()
                        bd = ObtieneBD()
                        Estado = EstableceDCPrincipal(Background, False, True)
                        EstableceDataContextSecundarios(Background)
                        EstableceTitulo()
                    End Sub)
        End Sub

        ''' <summary>A background reload from a fresh context: the subclass reloads only what it already shows.</summary>
        Private Sub Refresca() Implements IAnfitrion.Refresca
            Protege(Sub()
                        bd = ObtieneBD()
                        Estado = EstableceDCPrincipal(True, False, False)
                        EstableceDataContextSecundarios(True)
                    End Sub)
        End Sub

        ''' <summary>AntesEliminar; unless cancelled or done by the subclass, deletes the main record and closes the tab.</summary>
        Private Sub Elimina(sender As Object, e As ItemClickEventArgs)
            Dim cancelar, manual As Boolean, mensajes As Hashtable = Nothing
            RaiseEvent AntesEliminar(sender, e, cancelar, mensajes, manual)
            If mensajes IsNot Nothing AndAlso mensajes.Count > 0 Then DevExpress.Xpf.Core.DXMessageBox.Show(String.Join(vbCrLf, mensajes.Values.Cast(Of Object)), "No se puede eliminar")
            If cancelar OrElse manual OrElse (mensajes IsNot Nothing AndAlso mensajes.Count > 0) Then Return
            Dim ctx = TryCast(bd, ObjectContext), ose As ObjectStateEntry = Nothing
            If ctx Is Nothing OrElse DataContext Is Nothing OrElse Not ctx.ObjectStateManager.TryGetObjectStateEntry(DataContext, ose) Then Return
            If DevExpress.Xpf.Core.DXMessageBox.Show("¿Eliminar " & docpanel.Caption & "?", "Eliminar", MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Return
            ctx.DeleteObject(DataContext)
            ctx.SaveChanges()
            Sesion.CierraPestaña(Grupo, docpanel)
        End Sub

        Private Sub Protege(a As Action)
            Sesion.Protege(a, FuncionError, Me)
        End Sub

        ''' <summary>An error the screen did not handle: to the ErrorNoControlado callback, and shown.</summary>
        Private Sub Falla(ex As Exception)
            Sesion.Falla(FuncionError, Me, ex)
        End Sub
    End Class

End Namespace
