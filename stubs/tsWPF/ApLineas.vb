' Stand-in for the outside framework tsWPF: ApLineas, the host of a list screen (IApLineas). It opens
' the screen in a tab with its toolbar, fills its grid, and links a row's double click to the screen.
Imports System.Data.Objects
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Grid

Namespace tsWPF

    Public Class ApLineas
        Implements IAnfitrion

        ''' <summary>Receives the errors the host cannot handle.</summary>
        Public Delegate Sub ErrorNoControlado(Aplicacion As ApLineas, ex As Exception)

        Public Event Cargado()
        Public Event Enlazar(Celda As EditGridCellData, Defecto As Boolean)
        Public Event EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer)

        Public ReadOnly Property uc As IApLineas
        Public ReadOnly Property ContenedorL As New Contenedor
        Public ReadOnly Property dcfg As tsl5.Datos.DatosConfiguracionCliente
        Public ReadOnly Property dcn As tsl5.Datos.DatosConexionCliente
        Public ReadOnly Property dsc As tsl5.Datos.DatosSesionCliente
        Public ReadOnly Property OtrosParametros As String
        Private ctx As ObjectContext
        Private DocPanel As DocumentPanel
        ' The rows shown (what the screen's EstableceDataContext gave).
        Private DataContext As Object
        Private Permisos As Permisos
        Private ReadOnly Grupo As DocumentGroup
        Private ReadOnly EditarEnDobleClick As Boolean
        Private ReadOnly FuncionDiseño As ApCabLin.Diseño
        Private ReadOnly FuncionError As ErrorNoControlado

        Private Sub New(uc As IApLineas, Grupo As DocumentGroup, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String, EditarEnDobleClick As Boolean, FuncionDiseño As ApCabLin.Diseño, FuncionError As ErrorNoControlado)
            Me.uc = uc : Me.Grupo = Grupo : Me.EditarEnDobleClick = EditarEnDobleClick : Me.FuncionDiseño = FuncionDiseño : Me.FuncionError = FuncionError
            Sesion.Recuerda(dcfg, dcn, dsc)
            Me.dcfg = If(dcfg, Sesion.dcfg) : Me.dcn = If(dcn, Sesion.dcn) : Me.dsc = If(dsc, Sesion.dsc)
            Me.OtrosParametros = If(OtrosParametros, "")
            With ContenedorL
                AddHandler .btNuevo.ItemClick, Sub() Protege(AddressOf uc.Nuevo)
                AddHandler .btGuardar.ItemClick, Sub() Protege(Sub() ctx.SaveChanges())
                AddHandler .btEliminar.ItemClick, Sub() Protege(AddressOf Elimina)
                AddHandler .btRefrescar.ItemClick, Sub() Protege(Sub() Carga(False))
                AddHandler .btEjecutar.ItemClick, Sub(s, e) If .beAcciones.EditValue IsNot Nothing Then Protege(Sub() RaiseEvent EjecutarAccion(s, e, CInt(.beAcciones.EditValue)))
                .bePlantillas.IsVisible = False : .btImprimir.IsVisible = False : .siEstado.IsVisible = False
            End With
        End Sub

        ''' <summary>Opens the list screen in a tab of DocumentGroup (or activates the one already open). FuncionAyuda, p11: not used (the app passes Nothing).</summary>
        Public Shared Sub AbrirUcL(uc As IApLineas, DocumentGroup As DocumentGroup, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String, Optional EditarEnDobleClick As Boolean = True, Optional FuncionAyuda As ApCabLin.Ayuda = Nothing, Optional FuncionDiseño As ApCabLin.Diseño = Nothing, Optional ErrorNoControlado As ErrorNoControlado = Nothing, Optional p11 As Object = Nothing)
            Dim id = Sesion.IdPestaña(uc, OtrosParametros)
            If Sesion.ActivaPestaña(DocumentGroup, id) Then Return
            Dim ap As New ApLineas(uc, DocumentGroup, dcfg, dcn, dsc, OtrosParametros, EditarEnDobleClick, FuncionDiseño, ErrorNoControlado)
            ap.Abre(id)
        End Sub

        Private Sub Abre(id As String)
            Try
                DocPanel = Sesion.NuevaPestaña(Grupo, id, uc.Titulo, ContenedorL, uc, Me)
                uc.EstableceApLin(Me)
                ctx = uc.ObtieneContexto(dcn)
                Permisos = If(uc.ObtienePermisos(), New Permisos)
                If Sesion.SinConsulta(Permisos, Grupo, DocPanel) Then Return
                With ContenedorL
                    .btNuevo.IsEnabled = Permisos.Nuevos
                    .btGuardar.IsEnabled = Permisos.Modificar
                    .btEliminar.IsEnabled = Permisos.Eliminar
                End With
                Carga(False)
                Sesion.AlCargar(uc, Sub() Protege(Sub()
                                                      Dim g = uc.ObtieneRejilla()
                                                      If g IsNot Nothing Then Sesion.EnganchaRejilla(g, uc.GetType.Name, Function() ctx, FuncionDiseño, Sub(c) RaiseEvent Enlazar(c, EditarEnDobleClick), AddressOf Falla)
                                                      RaiseEvent Cargado()
                                                  End Sub))
            Catch ex As Exception
                Falla(ex)
                Sesion.CierraPestaña(Grupo, DocPanel)
            End Try
        End Sub

        ''' <summary>
        ''' Fills the list again from a fresh context (the screen sets its grid), so it shows what the database holds
        ''' and its rows belong to the context that saves and deletes them; the current row is kept by its key (ObtieneCampoIndice).
        ''' </summary>
        Private Sub Carga(BackGround As Boolean)
            Dim g = uc.ObtieneRejilla(), campo = uc.ObtieneCampoIndice()
            Dim clave = If(g?.CurrentItem Is Nothing OrElse String.IsNullOrEmpty(campo), Nothing, Valor(g.CurrentItem, campo))
            ctx = uc.ObtieneContexto(dcn)
            uc.EstableceDataContext(DataContext, BackGround)
            If clave Is Nothing OrElse g.ItemsSource Is Nothing Then Return
            g.CurrentItem = CType(g.ItemsSource, IEnumerable).Cast(Of Object).FirstOrDefault(Function(x) Equals(Valor(x, campo), clave))
        End Sub

        Private Shared Function Valor(o As Object, Campo As String) As Object
            Return o.GetType.GetProperty(Campo, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)?.GetValue(o, Nothing)
        End Function

        Private Sub Refresca() Implements IAnfitrion.Refresca
            Protege(Sub() Carga(True))
        End Sub

        ''' <summary>Deletes the current row of the grid, after the user's confirmation.</summary>
        Private Sub Elimina()
            Dim fila = uc.ObtieneRejilla()?.CurrentItem
            If fila Is Nothing OrElse DevExpress.Xpf.Core.DXMessageBox.Show("¿Eliminar el elemento seleccionado?", "Eliminar", MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Return
            ctx.DeleteObject(fila)
            ctx.SaveChanges()
            Carga(False)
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
