' Lists incoming-register rows in a grid, filtered by free text, an entry-date range, optionally
' only rows whose recipients include the current person, and optionally words indexed from PDF
' content. ObtieneRegistrosEntradaAsync reads the filter controls and passes them to
' ObtieneRegistrosEntrada, either on a worker thread with the container disabled or on the UI
' thread behind a splash screen, then binds the list to the grid. The bd context is assigned only
' by ObtieneBD and is then shared by the query, the permission lookup and the document viewers.
' Cell links either show a document or open the detail control.
Imports System.Linq.Dynamic
Imports System.Windows
Imports bdBELTERIA
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Grid
Imports System.Data.Objects
Imports tsl5.Extensiones
Imports tsWPF.Utilidades

Public Class ucRegistrosEntrada
    Inherits tsWPF.tsUserControl

    ''' <summary>
    ''' Nothing until ObtieneBD runs; every query in this class goes through it.
    ''' </summary>
    Dim bd As gestioncacoaEntities

    Sub New()
        InitializeComponent()
    End Sub

    Public Overrides ReadOnly Property idRegistroAplicacionActual As String
        Get
            Return "RegistrosEntrada"
        End Get
    End Property

    Public Overrides ReadOnly Property DescripcionRegistro As String
        Get
            Return "Registro Entrada"
        End Get
    End Property

    Public Overrides ReadOnly Property NombreTablaBase As String
        Get
            Return "v_registroentradaextendido"
        End Get
    End Property

    Public Overrides Sub EstableceDataContextSecundarios(Optional Background As Boolean = False)

    End Sub

    Public Overrides Sub EstableceTitulo()
        Me.docpanel.Caption = "Registros Entrada"
    End Sub

    Public Overrides Sub Cargado()
        HabilitarRefresco = True
    End Sub

    Private Sub ucRegistrosEntrada_BotonNuevoPulsado() Handles Me.BotonNuevoPulsado
        Dim uc As New ucRegistroEntrada
        Dim dxw As dxwInicio = Window.GetWindow(Me)

        ' Opens the detail control without a record id, unlike the Enlazar handler, which passes
        ' the selected id.
        Comun.AbrirUcCL(uc, dxw.grupodoc, , Comun.dcfg, Comun.dcn, , Utilidades.dsc, OtrosParametros)
    End Sub



    ''' <summary>
    ''' The two document columns show a file for the current row and return early; any other linked
    ''' column opens the detail control for the selected row.
    ''' </summary>
    Private Sub ucRegistrosEntrada_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles Me.Enlazar

        Select Case Celda.Column.FieldName.ToLower
            Case "verdocumentooriginal"
                Dim r As v_registroentradaextendido = gc.CurrentItem
                ' The grid holds view rows, so the base registroentrada entity is fetched by id
                ' for the viewer; First throws if no entity matches.
                Dim re As registroentrada = bd.registroentrada.First(Function(x) x.idRegistroEntrada = r.idRegistroEntrada)
                ucRegistroEntrada.VisualizaDocumentoOriginal(bd, re)
                Exit Sub
            Case "verdocumentoregistrado"
                Dim r As v_registroentradaextendido = gc.CurrentItem
                Dim re As registroentrada = bd.registroentrada.First(Function(x) x.idRegistroEntrada = r.idRegistroEntrada)
                ucRegistroEntrada.VisualizaDocumentoRegistrado(bd, re)
                Exit Sub
        End Select

        ' Takes the first selected item rather than CurrentItem, so it depends on a selection
        ' existing.
        Dim rid As Integer = gc.SelectedItems(0).idRegistroEntrada
        Dim uc As New ucRegistroEntrada
        Dim dxw As dxwInicio = Window.GetWindow(Me)

        Comun.AbrirUcCL(uc, dxw.grupodoc, Nothing, Comun.dcfg, Comun.dcn, , Utilidades.dsc, OtrosParametros, rid)
    End Sub

    Public Overrides Function EstableceDCPrincipal(Optional Background As Boolean = False, Optional FuerzaNuevo As Boolean = False, Optional Refrescar As Boolean = False) As tsWPF.Comun.EstadosAplicacion
        Try
            ' AndAlso binds tighter than Or: data loads on any refresh, or on a background call
            ' once the grid already has a source.
            If (Background AndAlso Not gc.ItemsSource Is Nothing) Or Refrescar Then

                ' The Async Sub handles its own errors and returns at its first Await, so Normal
                ' is returned before background results arrive.
                ObtieneRegistrosEntradaAsync(Background, Refrescar)

            End If
        Catch ex As Exception
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
            DXMessageBox.Show(ex.Message, "Error")
        End Try

        Return tsWPF.Comun.EstadosAplicacion.Normal
    End Function

    Public Overrides Function ObtieneBD() As Object
        bd = Utilidades.NuevaConexion()
        Return bd
    End Function

    Public Overrides Function ObtienePermisos() As tsWPF.Permisos
        Dim p As tsWPF.Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", Utilidades.dsc.idUsuario)
        ' Deletion is always disabled, whatever the stored permissions allow.
        p.Eliminar = False
        Return p
    End Function

    ''' <summary>
    ''' Builds two queries, rq over the register text fields and rqc over words indexed from PDFs,
    ''' then merges their results; rqc exists only when PDF search is on and text is given.
    ''' </summary>
    Public Function ObtieneRegistrosEntrada(TextoBusqueda As String, FechaInicial As Date?, FechaFinal As Date?, MostrarTodos As Boolean, BuscarEnContenidoPDF As Boolean, Background As Boolean) As List(Of v_registroentradaextendido)

        Dim rq As IQueryable(Of v_registroentradaextendido)
        Dim rqc As IQueryable(Of v_registroentradaextendido) = Nothing

        Dim el As Integer = 0
        ' Empty parameter array for the string predicates applied through System.Linq.Dynamic.
        Dim o(0) As Object
        ' Building the query is tried up to four times in the foreground; the fourth error is
        ' rethrown to the caller, as the first one is in the background. The query itself only
        ' runs at ToList, outside the loop.
        Do
            Try
                If Utilidades.idOrgano.HasValue = True Then
                    rq = bd.v_registroentradaextendido.Where(Function(X) X.idOrgano = Utilidades.idOrgano.Value)
                    If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                        rqc = bd.v_registroentradaextendido.Where(Function(X) X.idOrgano = Utilidades.idOrgano.Value)
                    End If
                Else
                    rq = bd.v_registroentradaextendido
                    If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                        rqc = bd.v_registroentradaextendido
                    End If
                End If

                If TextoBusqueda <> "" Then

                    Dim aCampos() As String = {"Contenido", "NumeroRegistro", "Remitentes", "NombreFichero"}
                    ' The search text becomes a Dynamic LINQ predicate string over these four
                    ' fields.
                    Dim Concat As String = Varias.GeneraExpresionBusqueda(TextoBusqueda,, aCampos)

                    rq = rq.Where(Concat, o)

                End If

                If FechaInicial.HasValue Then
                    rq = rq.Where(Function(x) x.FechaEntrada >= FechaInicial)
                    If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                        rqc = rqc.Where(Function(x) x.FechaEntrada >= FechaInicial)
                    End If
                End If

                If FechaFinal.HasValue Then
                    ' The upper bound is exclusive; the caller adds one day, so an end date of 10
                    ' March yields a bound of 11 March and includes the whole tenth.
                    rq = rq.Where(Function(x) x.FechaEntrada < FechaFinal)
                    If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                        rqc = rqc.Where(Function(x) x.FechaEntrada < FechaFinal)
                    End If
                End If

                If MostrarTodos = False Then
                    ' Wrapping the id in semicolons matches whole entries in the delimited
                    ' recipient list, so id 5 matches ";5;" but not ";15;".
                    Dim id As String = ";" & Utilidades.idPersona.ToString & ";"
                    rq = rq.Where(Function(x) x.Destinatarios.Contains(id))
                    If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                        rqc = rqc.Where(Function(x) x.Destinatarios.Contains(id))
                    End If
                End If

                If BuscarEnContenidoPDF And TextoBusqueda <> "" Then
                    Dim acp(0) As String
                    acp(0) = "Palabra"
                    ' Normalised the way the indexed words are compared: accents replaced, only
                    ' letters and digits kept, lower case.
                    TextoBusqueda = TextoBusqueda.ReemplazarAcentos
                    TextoBusqueda = TextoBusqueda.SoloLetrasYNumeros.ToLower
                    Dim aplicacion As Integer = 0
                    Dim s As String = "Aplicacion=" & aplicacion.ToString & " and (" & Varias.GeneraExpresionBusqueda(TextoBusqueda,,, acp) & ")"
                    ' Matching word rows are joined to the filtered registers on idAplicacion
                    ' equal to idRegistroEntrada, keeping only the register rows.
                    rqc = bd.palabrasenpdf.Where(s, o).Join(rqc, Function(p) p.idAplicacion, Function(r) CType(r.idRegistroEntrada, Integer?), Function(p, r) r)
                End If

                Exit Do

            Catch ex As Exception
                ' Background callers get the first error at once.
                If Background Then Throw
                el += 1
                If el > 3 Then
                    Throw
                End If
            End Try
        Loop

        If Not rq Is Nothing Then
            If Not rqc Is Nothing Then
                ' Both queries run against the database here; Union also removes repeated rows
                ' that compare equal, such as a register matched by several words.
                Dim l1 = rq.ToList()
                Dim l2 = rqc.ToList()
                Return l1.Union(l2).ToList()
            Else
                Return rq.ToList()
            End If
        Else
            Return Nothing
        End If
    End Function

    Private Sub btBuscar_Click(sender As Object, e As System.Windows.RoutedEventArgs)

        ObtieneRegistrosEntradaAsync(False, False)
    End Sub


    Public Async Sub ObtieneRegistrosEntradaAsync(ByVal Background As Boolean, ByVal Refrescar As Boolean)

        Try
            Dim rs As New List(Of v_registroentradaextendido)
            Dim txb As String = ObjetExtensions.ObjetoNothingAVacio(teBusqueda.EditValue)
            Dim fi As Date? = teFechaInicial.EditValue
            Dim ff As Date? = teFechaFinal.EditValue
            ' Adding one day makes the chosen end date inclusive.
            If Not ff Is Nothing Then ff = ff.Value.AddDays(1)
            Dim mt As Boolean? = rbTodos.IsChecked
            Dim bec As Boolean? = ceBuscarEnContenido.IsChecked

            If Background Then
                ContenedorAplicacion.IsEnabled = False
                ' Filter values are read from the controls beforehand, since the worker thread
                ' cannot touch them; the lambda fills rs from that thread.
                Await Task.Run(Sub() rs = ObtieneRegistrosEntrada(txb, fi, ff, mt, bec, Background))
            Else
                If Not DXSplashScreen.IsActive Then DXSplashScreen.Show(Of tsWPF.SplashScreenJalberen)(WindowStartupLocation.CenterScreen)
                DXSplashScreen.SetState("Buscando Registros Entrada ...")
                rs = ObtieneRegistrosEntrada(txb, fi, ff, mt, bec, Background)
            End If

            Me.gc.ItemsSource = rs
            Me.DataContext = rs
        Catch ex As Exception
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
            DXMessageBox.Show(ex.Message, "Error")
        Finally
            ' Runs on both paths, re-enabling the container that the background path disabled.
            ContenedorAplicacion.IsEnabled = True
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
        End Try

    End Sub


End Class
