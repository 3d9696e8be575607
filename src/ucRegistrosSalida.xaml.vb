' Lists outgoing registry records from the `v_registrosalidaextendido` view and lets active
' signatories validate the ones selected. `EstableceDCPrincipal` reads the OPAR parameter into
' `SoloPendientes`. `Cargado` works out `EsValidador` from `bd`, so `ObtieneBD` must have set `bd`
' before it runs. `ObtieneRegistrosSalidaAsync` reads the filter controls and passes their values
' to `ObtieneRegistrosSalida`, which builds the query and fills the grid. Clicking a grid cell
' opens the record, its email or one of its stored files. The validation action writes timestamps
' to the record's validator rows and reloads the list.
Imports System.IO
Imports System.Linq.Dynamic
Imports System.Windows
Imports DevExpress.Xpf.LayoutControl
Imports bdBELTERIA
Imports tsl5.Extensiones
Imports tsWPF

Public Class ucRegistrosSalida
    Inherits tsUserControl
#Region "Inicialización"
    ''' <summary>
    ''' Single context for this control, created by `ObtieneBD`. The queries, the permission lookup
    ''' and the validation save all use it.
    ''' </summary>
    Dim bd As bdBELTERIA.gestioncacoaEntities
    ''' <summary>
    ''' Set from OPAR on each `EstableceDCPrincipal` call. It limits rows to unvalidated records,
    ''' makes the date fields optional and, for validators, enables checkbox selection and the
    ''' validate action.
    ''' </summary>
    Private SoloPendientes As Boolean
    ''' <summary>
    ''' True only for a person with an active signatory row. It also narrows every query to records
    ''' whose `Remitentes` contain that person.
    ''' </summary>
    Private EsValidador As Boolean
    Private DataContextEstablecido As Boolean = False
    Public Sub New()
        Me.InitializeComponent()
    End Sub
    Public Overrides ReadOnly Property idRegistroAplicacionActual As String
        Get
            ' An IDAP tag in the pipe-separated `OtrosParametros` replaces the default
            ' "RegistrosSalida" identifier.
            If Me.OtrosParametros.Contains("IDAP=") Then
                Return Rutinas.Ttagi(Me.OtrosParametros, "IDAP", "|")
            Else
                Return "RegistrosSalida"
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property DescripcionRegistro As String
        Get
            Return ""
        End Get
    End Property
    Public Overrides ReadOnly Property NombreTablaBase As String
        Get
            Return "RegistroSalida"
        End Get
    End Property
    Public Overrides Sub EstableceDataContextSecundarios(Optional Background As Boolean = False)
        ' The validate action exists only in pending mode for a validator, and it is preselected
        ' in the combo.
        If SoloPendientes And EsValidador Then
            Dim al As New List(Of Accion)
            al.Add(New Accion With {.idAccion = 1, .Descripcion = "VALIDAR DOCUMENTOS SELECCIONADOS"})
            Me.ContenedorAplicacion.cbAcciones.ItemsSource = al
            Me.ContenedorAplicacion.beAcciones.EditValue = al.First.idAccion
        End If
    End Sub
    Public Overrides Sub EstableceTitulo()
        If SoloPendientes Then
            Me.docpanel.Caption = "Registros Salida Pendientes"
        Else
            Me.docpanel.Caption = "Registros Salida"
        End If
    End Sub
    Public Overrides Sub Cargado()
        ' A signatory counts as active when it has no `FechaBaja`. Without an `idPersona` the
        ' query is skipped and the result is False.
        EsValidador = If(bdBELTERIA.Utilidades.idPersona.HasValue, bd.firmantesregistro.Any(Function(x) x.idPersona = bdBELTERIA.Utilidades.idPersona.Value And x.FechaBaja.HasValue = False), False)
        ' Only a validator in pending mode gets the checkbox column for picking several records.
        ' All other cases get single selection.
        If SoloPendientes Then
            If EsValidador Then
                Me.tv.ShowCheckBoxSelectorColumn = True
            Else
                Me.tv.ShowCheckBoxSelectorColumn = False
                Me.gc.DeshabilitaSeleccionMultiple()
            End If
            Me.liFechaFinal.PropiedadesTS.Obligatorio = False
            Me.liFechaInicial.PropiedadesTS.Obligatorio = False
        Else
            Me.tv.ShowCheckBoxSelectorColumn = False
            Me.gc.DeshabilitaSeleccionMultiple()
        End If
        ' The list is read-only, so Save and the status item are hidden while New stays visible.
        Me.ContenedorAplicacion.btNuevo.IsVisible = True
        Me.ContenedorAplicacion.btGuardar.IsVisible = False
        Me.ContenedorAplicacion.siEstado.IsVisible = False

    End Sub
    Private Sub Nuevo() Handles Me.BotonNuevoPulsado
        Dim u As New ucRegistroSalida
        Dim dxw As dxwInicio = Window.GetWindow(Me)
        ' Passing Nothing as the record id opens an empty `ucRegistroSalida` for a new record.
        Comun.AbrirUcCL(u, dxw.grupodoc, Nothing, Comun.dcfg, Comun.dcn, 0, bdBELTERIA.Utilidades.dsc, Comun.OtrosParametros, Nothing, True)
    End Sub
    Public Overrides Function EstableceDCPrincipal(Optional Background As Boolean = False, Optional FuerzaNuevo As Boolean = False, Optional Refrescar As Boolean = False) As tsWPF.Comun.EstadosAplicacion
        Try
            ' The match ignores case, since the tag value is upper-cased before looking for
            ' SOLOPENDIENTES.
            SoloPendientes = Rutinas.Ttagi(OtrosParametros, "OPAR", "|").ToUpper.Contains("SOLOPENDIENTES")
            ' The query runs only for a background reload of a grid that is already filled, or for
            ' an explicit refresh. Otherwise the grid stays empty until Buscar is pressed.
            If (Background AndAlso Not gc.ItemsSource Is Nothing) Or Refrescar Then
                ' This Async Sub is not awaited, so `Inicial` is returned while the search may
                ' still be running.
                ObtieneRegistrosSalidaAsync(Background, Refrescar)
            End If
        Catch ex As Exception
            If DevExpress.Xpf.Core.DXSplashScreen.IsActive Then DevExpress.Xpf.Core.DXSplashScreen.Close()
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
        End Try
        Return tsWPF.Comun.EstadosAplicacion.Inicial
    End Function
    Public Overrides Function ObtieneBD() As Object
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function
    Public Overrides Function ObtienePermisos() As Permisos
        Dim p = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", bdBELTERIA.Utilidades.idusuario)
        ' Deleting is turned off here whatever the stored permissions grant.
        p.Eliminar = False
        Return p
    End Function
    Public Function ObtieneRegistrosSalida(TextoBusqueda As String, FechaInicial As Date?, FechaFinal As Date?, BuscarEnContenidoPDF As Boolean, Background As Boolean) As List(Of v_registrosalidaextendido)
        ' Two queries are built side by side. The first gets the text filter on the metadata
        ' columns, and the second can instead be joined to the PDF word index. When PDF search is
        ' on, their results are merged, so a record matches through either path.
        Dim iqRegistrosSalida As IQueryable(Of v_registrosalidaextendido)
        Dim iqRegistrosSalidaIds As IQueryable(Of v_registrosalidaextendido)
        Dim Pasadas As Integer = 0
        Dim p As Object() = New Object(0) {}
        ' Retry loop for building the query. A foreground call retries until the fourth failure,
        ' and a background call rethrows at once. The query runs at the `ToList` calls after the
        ' loop, so errors raised while it executes are not retried.
        While True
            Try
                If bdBELTERIA.Utilidades.idOrgano.HasValue Then
                    iqRegistrosSalida = bd.v_registrosalidaextendido.Where(Function(X) X.idOrgano = bdBELTERIA.Utilidades.idOrgano.Value)
                    iqRegistrosSalidaIds = bd.v_registrosalidaextendido.Where(Function(X) X.idOrgano = bdBELTERIA.Utilidades.idOrgano.Value)
                Else
                    iqRegistrosSalida = bd.v_registrosalidaextendido.AsQueryable
                    iqRegistrosSalidaIds = bd.v_registrosalidaextendido.AsQueryable
                End If
                If TextoBusqueda <> "" Then
                    Dim cs = {"Contenido", "NumeroRegistro", "Destinatarios", "NombreFichero"}
                    ' Builds a Dynamic LINQ condition string over the four columns, with the
                    ' search terms joined by "and".
                    Dim CadenaWhere = tsWPF.Utilidades.Varias.GeneraExpresionBusqueda(TextoBusqueda, Nothing, cs, Nothing, Nothing, "and")
                    iqRegistrosSalida = iqRegistrosSalida.Where(CadenaWhere, p)
                End If
                If FechaInicial.HasValue Then
                    iqRegistrosSalida = iqRegistrosSalida.Where(Function(r) r.FechaCreacion >= FechaInicial)
                    iqRegistrosSalidaIds = iqRegistrosSalidaIds.Where(Function(r) r.FechaCreacion >= FechaInicial)
                End If
                If FechaFinal.HasValue Then
                    ' The upper bound is exclusive. The caller adds one day, so an end date of 10
                    ' March becomes `< 11 March`, which keeps every record from the 10th.
                    iqRegistrosSalida = iqRegistrosSalida.Where(Function(r) r.FechaCreacion < FechaFinal)
                    iqRegistrosSalidaIds = iqRegistrosSalidaIds.Where(Function(r) r.FechaCreacion < FechaFinal)
                End If
                If SoloPendientes Then
                    iqRegistrosSalida = iqRegistrosSalida.Where(Function(x) x.FechaValidacion.HasValue = False)
                    iqRegistrosSalidaIds = iqRegistrosSalidaIds.Where(Function(x) x.FechaValidacion.HasValue = False)
                End If
                If EsValidador Then
                    ' The semicolons make the id match a whole `;`-delimited entry. Id 12 matches
                    ' ";12;" but not ";112;".
                    Dim Validador = ";" & bdBELTERIA.Utilidades.idPersona.ToString & ";"
                    iqRegistrosSalida = iqRegistrosSalida.Where(Function(x) x.Remitentes.Contains(Validador))
                    iqRegistrosSalidaIds = iqRegistrosSalidaIds.Where(Function(x) x.Remitentes.Contains(Validador))
                End If
                If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                    Dim cs = {"Palabra"}
                    ' The search text is normalised by removing accents, keeping only letters and
                    ' digits, and lower-casing before it is matched against `Palabra`.
                    TextoBusqueda = TextoBusqueda.ReemplazarAcentos
                    TextoBusqueda = TextoBusqueda.SoloLetrasYNumeros
                    TextoBusqueda = TextoBusqueda.ToLower
                    Dim idApp As Integer = 1
                    ' Only word rows whose `Aplicacion` equals 1 are searched.
                    Dim CadenaWhere = "Aplicacion=" & idApp.ToString & " and " & "(" & tsWPF.Utilidades.Varias.GeneraExpresionBusqueda(TextoBusqueda, Nothing, Nothing, cs, Nothing, "and") & ")"
                    ' Word rows are joined to records on `idAplicacion = idRegistroSalida`. A
                    ' record whose PDF matches several words can appear more than once here.
                    iqRegistrosSalidaIds = From pal In bd.palabrasenpdf.Where(CadenaWhere, p) Join r In iqRegistrosSalidaIds On pal.idAplicacion Equals r.idRegistroSalida Select r
                End If
                Exit While
            Catch ex As Exception
                If Background Then
                    Throw New Exception(ex.Message, ex)
                Else
                    Pasadas += 1
                    If Pasadas > 3 Then Throw New Exception(ex.Message, ex)
                End If

            End Try
        End While
        ' `Union` merges the metadata matches and the PDF matches, dropping items repeated by
        ' default equality.
        If BuscarEnContenidoPDF And TextoBusqueda <> "" Then Return iqRegistrosSalida.ToList.Union(iqRegistrosSalidaIds.ToList).ToList
        If Not iqRegistrosSalida Is Nothing Then Return iqRegistrosSalida.ToList
        Return Nothing
    End Function
    ''' <summary>
    ''' Validators get the whole query. Everyone else is limited to records whose `idOrgano` is
    ''' among `OrganosAutorizados`. On error it reports through `ErrorNoControladoAp` and returns
    ''' Nothing.
    ''' </summary>
    Public Function ObtieneRegistrosSalida(iqrs As IQueryable(Of registrosalida)) As List(Of registrosalida)
        Try
            If EsValidador Then
                Return iqrs.ToList
            Else
                Dim idsOrganos = bdBELTERIA.Utilidades.OrganosAutorizados.ToArray
                Return iqrs.Where(Function(X) idsOrganos.Contains(X.idOrgano)).ToList
            End If
        Catch ex As Exception
            Comun.ErrorNoControladoAp(Me, ex)
            Return Nothing
        End Try
    End Function
#End Region
#Region "Controles"
    ''' <summary>
    ''' The control values are read on the UI thread before any `Task.Run`, because the query then
    ''' runs off that thread. A background search disables the container and awaits the task. A
    ''' foreground search shows the splash and runs on the UI thread.
    ''' </summary>
    Public Async Sub ObtieneRegistrosSalidaAsync(Background As Boolean, Refrescar As Boolean)
        Try
            Dim s As String = tsl5.Extensiones.ObjetExtensions.ObjetoNothingAVacio(teBusqueda.EditValue)
            Dim fi As Date? = teFechaInicial.EditValue
            Dim ff As Date? = teFechaFinal.EditValue
            ' The chosen end date is moved to the next day to match the exclusive `< FechaFinal`
            ' filter.
            If ff.HasValue Then ff = ff.Value.AddDays(1)
            Dim BuscarEnContenidoPDF As Boolean? = ceBuscarEnContenido.IsChecked
            Dim rsal As New List(Of v_registrosalidaextendido)
            If Background Then
                Me.ContenedorAplicacion.IsEnabled = False
                Await Task.Run(Sub() rsal = ObtieneRegistrosSalida(s, fi, ff, BuscarEnContenidoPDF, Background))
            Else
                If Not DevExpress.Xpf.Core.DXSplashScreen.IsActive Then DevExpress.Xpf.Core.DXSplashScreen.Show(Of SplashScreenJalberen)(WindowStartupLocation.CenterScreen)
                DevExpress.Xpf.Core.DXSplashScreen.SetState("Buscando Registros Salida ...")
                rsal = ObtieneRegistrosSalida(s, fi, ff, BuscarEnContenidoPDF, Background)
            End If
            ' After the Await this code is back on the UI thread, so the grid and `DataContext`
            ' can be set directly.
            gc.ItemsSource = rsal
            Me.DataContext = rsal
        Catch ex As Exception
            If DevExpress.Xpf.Core.DXSplashScreen.IsActive Then DevExpress.Xpf.Core.DXSplashScreen.Close()
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
        Finally
            ' `Finally` re-enables the container and closes the splash on every path, including
            ' errors.
            Me.ContenedorAplicacion.IsEnabled = True
            If DevExpress.Xpf.Core.DXSplashScreen.IsActive Then DevExpress.Xpf.Core.DXSplashScreen.Close()
        End Try
    End Sub
    Private Sub btBuscar_Click(sender As Object, e As RoutedEventArgs)
        ObtieneRegistrosSalidaAsync(False, False)
    End Sub
    ''' <summary>
    ''' A Nothing cell means the whole row was activated, which opens the record. Otherwise the
    ''' column's field name chooses the action.
    ''' </summary>
    Private Sub ucRegistrosSalida_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles Me.Enlazar
        Try
            Dim r As v_registrosalidaextendido = gc.CurrentItem
            If Not r Is Nothing Then
                If Celda Is Nothing Then
                    Dim u As New ucRegistroSalida
                    Dim dxw As dxwInicio = Window.GetWindow(Me)
                    Comun.AbrirUcCL(u, dxw.grupodoc, Nothing, Comun.dcfg, Comun.dcn, 0, bdBELTERIA.Utilidades.dsc, Comun.OtrosParametros, r.idRegistroSalida, True)
                Else
                    Select Case Celda.Column.FieldName.ToLower
                        Case "verdocumento"
                            ' The view row lacks what the viewer needs, so the full
                            ' `registrosalida` entity is loaded by id.
                            Dim RegistroSalidaCompleto = bd.registrosalida.First(Function(x) x.idRegistroSalida = r.idRegistroSalida)
                            ucRegistroSalida.VisualizaDocumento(bd, RegistroSalidaCompleto)
                        Case "idficheroacuserecibo"
                            If r.idFicheroAcuseRecibo.HasValue Then
                                Dim d = bd.ficheros.First(Function(x) x.idFichero = r.idFicheroAcuseRecibo.Value)
                                Dim Ruta = Comun.RutaTemporal & d.NombreFichero
                                ' Any earlier copy of the temporary file is deleted first. A
                                ' failed delete is reported as the file being open in another
                                ' application.
                                Try
                                    If IO.File.Exists(Ruta) Then
                                        IO.File.Delete(Ruta)
                                    End If
                                Catch
                                    Throw New Exception("El fichero ya está abierto por una aplicación.")
                                End Try
                                IO.File.WriteAllBytes(Ruta, d.Fichero)
                                ' The file is opened with the program Windows associates with its
                                ' extension.
                                Process.Start(Ruta)
                            End If
                        Case "idcorreoavisonodescarga"
                            If r.idCorreoAvisoNoDescarga.HasValue Then
                                Dim u As New ucCorreo(r.idCorreoAvisoNoDescarga)
                                ' Opens the email referenced by `idCorreoAvisoNoDescarga`.
                                Comun.Abrirtsuc(u, "")
                            End If
                        Case "idjustificantenodescarga"
                            If r.idJustificanteNoDescarga.HasValue Then
                                Dim d = bd.ficheros.First(Function(x) x.idFichero = r.idJustificanteNoDescarga.Value)
                                Dim Ruta = Comun.RutaTemporal & d.NombreFichero
                                Try
                                    If IO.File.Exists(Ruta) Then
                                        IO.File.Delete(Ruta)
                                    End If
                                Catch
                                    Throw New Exception("El fichero ya está abierto por una aplicación.")
                                End Try
                                IO.File.WriteAllBytes(Ruta, d.Fichero)
                                Process.Start(Ruta)
                            End If
                        Case Else
                            ' Any other column opens the record, as a row activation does.
                            Dim u As New ucRegistroSalida
                            Dim dxw As dxwInicio = Window.GetWindow(Me)
                            Comun.AbrirUcCL(u, dxw.grupodoc, Nothing, Comun.dcfg, Comun.dcn, 0, bdBELTERIA.Utilidades.dsc, Comun.OtrosParametros, r.idRegistroSalida, True)
                    End Select
                End If
            End If
        Catch ex As Exception
            Comun.ErrorNoControladoAp(Me, ex)
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
        End Try

    End Sub
    Private Sub ucRegistrosSalida_EjecutarAccion(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, idAccion As Integer) Handles Me.EjecutarAccion
        ' Selected view rows are mapped to ids, and the matching tracked `registrosalida` entities
        ' are loaded so their validator rows can be changed.
        Dim ids = gc.SelectedItems.Cast(Of v_registrosalidaextendido).Select(Function(x) x.idRegistroSalida).ToList
        Dim l = bd.registrosalida.Where(Function(x) ids.Contains(x.idRegistroSalida)).ToList
        If l.Count > 0 Then
            If DevExpress.Xpf.Core.DXMessageBox.Show("Esta opción no se podrá deshacer ¿Está seguro de validar los registros seleccionados?", "Atención", MessageBoxButton.YesNo) = MessageBoxResult.Yes Then
                For Each rs In l
                    ' `First` needs a validator row for the current person on each selected
                    ' record, and throws if there is none.
                    Dim v = rs.validadoresregistrosalida.First(Function(x) x.firmantesregistro.idPersona = bdBELTERIA.Utilidades.idPersona)
                    ' The timestamp comes from the database server through `AhoraMysql`, and `ip`
                    ' is copied from the context.
                    v.FechaValidacion = tsl5.bbdd.AhoraMysql(bd)
                    v.ip = bd.ip
                Next
                ' One `SaveChanges` commits all the selected validations together. The list is
                ' then reloaded so validated records drop out of pending mode.
                bd.SaveChanges()
                RefrescaUC(False, False)
            End If
        Else
            DevExpress.Xpf.Core.DXMessageBox.Show("Seleccione antes los registros que quiere validar", "Atención")
        End If
    End Sub
#End Region
End Class
