' Lists mail records in a grid hosted by an ApLineas container through the IApLineas interface.
' The host obtains the entity context from ObtieneContexto, which must run before
' EstableceDataContext or ObtienePermisos because both read bd. EstableceDataContext queries the
' records by creation-date range and optional organ. When the container raises Cargado, the date
' editors get default values, and from then on editing them reloads the list. Enlazar opens a
' detail view for the clicked cell.
Imports DevExpress.Xpf.Grid
Imports System.Windows.Media.Animation
Imports System.Linq.Dynamic
Imports DevExpress.Mvvm.UI.Interactivity
Imports DevExpress.Xpf.Grid.Interactivity
Imports DevExpress.Xpf.Editors
Imports DevExpress.XtraExport.Helpers
Imports System.Windows.Threading
Imports System.Data.Objects
Imports tsWPF
Imports tsl5.Datos
Imports bdBELTERIA
Imports DevExpress.Xpf.Core

Public Class uccorreos
    Implements tsWPF.IApLineas

    ''' <summary>
    ''' Entity context assigned by ObtieneContexto and reused by the query and the permission
    ''' lookup.
    ''' </summary>
    Private bd As gestioncacoaEntities
    ''' <summary>
    ''' Stays False until Cargado fires, so the date and filter handlers do not reload the list
    ''' before the container is ready.
    ''' </summary>
    Private PrimeraCarga As Boolean = False
    Sub New()

        ' Llamada necesaria para inicializar el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Public ReadOnly Property Titulo As String Implements tsWPF.IApLineas.Titulo
        Get
            Return "Correos"
        End Get
    End Property

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements tsWPF.IApLineas.EstableceDataContext
        Obtienecorreos()
    End Sub

    Public Sub Obtienecorreos()
        Try
            ' Shows the splash only if none is open. Both the success path and the error path
            ' close it.
            If Not DXSplashScreen.IsActive Then DXSplashScreen.Show(Of SplashScreenJalberen)()
            DXSplashScreen.SetState("Obteniendo correos ...")

            ' Hidden because Nuevo does nothing in this view.
            ApLineas.ContenedorL.btNuevo.IsVisible = False
            ' Include eager-loads the related register rows that Enlazar later reads with First.
            Dim qListado As IQueryable(Of correos) = From x In bd.correos.Include("registrosalida").Include("destinatariosregent.registroentrada")
            If deFechaCreacionInicio.EditValue IsNot Nothing Then
                Dim FechaIni As Date = CDate(deFechaCreacionInicio.EditValue)
                ' Moves the start to midnight so the whole first day is included, e.g. 14:30
                ' becomes 00:00:00 of the same date.
                FechaIni = New Date(FechaIni.Year, FechaIni.Month, FechaIni.Day, 0, 0, 0)
                qListado = qListado.Where(Function(x) x.FechaCreacion >= FechaIni)
            End If
            If deFechaCreacionFinal.EditValue IsNot Nothing Then
                Dim FechaFin As Date = CDate(deFechaCreacionFinal.EditValue)
                ' Moves the end to 23:59:59 of the chosen day so records created on that day are
                ' kept.
                FechaFin = New Date(FechaFin.Year, FechaFin.Month, FechaFin.Day, 23, 59, 59)
                qListado = qListado.Where(Function(x) x.FechaCreacion <= FechaFin)
            End If
            Dim bdoListado As List(Of correos)
            If Utilidades.idOrgano.HasValue Then
                ' The organ filter runs in memory after ToList, so every row in the date range is
                ' loaded first. Rows with no idOrgano are dropped whenever a global organ is set.
                bdoListado = qListado.ToList.Where(Function(x) x.idOrgano.HasValue AndAlso x.idOrgano.Value = Utilidades.idOrgano.Value).ToList
            Else
                bdoListado = qListado.ToList
            End If
            ' The same list instance backs both the control's DataContext and the grid.
            DataContext = bdoListado
            gc.ItemsSource = bdoListado
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
        Catch ex As Exception
            If DXSplashScreen.IsActive Then DXSplashScreen.Close()
            ' Errors are shown to the user and not rethrown, so the grid keeps its previous
            ' contents.
            DXMessageBox.Show(ex.Message, "Error")
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements tsWPF.IApLineas.NombreTablaBase
        Get
            Return "correos"
        End Get
    End Property

    Public Sub Nuevo() Implements tsWPF.IApLineas.Nuevo
    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements tsWPF.IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Private WithEvents ApLineas As ApLineas

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements tsWPF.IApLineas.ObtienePermisos
        ' Permissions come from the administrative area for the current user. Deleting is always
        ' turned off here.
        Dim p As Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", Utilidades.idusuario)
        p.Eliminar = False
        Return p
    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements tsWPF.IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements tsWPF.IApLineas.ObtieneCampoIndice
        Return "idCorreo"
    End Function

    ''' <summary>
    ''' The DataContext passed in is ignored by EstableceDataContext. It simply reruns the query.
    ''' </summary>
    Private Sub cbFiltros_checked(sender As Object, e As RoutedEventArgs)
        If PrimeraCarga Then
            EstableceDataContext(Me.DataContext)
        End If
    End Sub

    Private Sub ApLineas_Cargado() Handles ApLineas.Cargado
        ' Set before the dates so that each of the two assignments below fires EditValueChanged
        ' and reloads the list, ending with a one-month range.
        PrimeraCarga = True
        deFechaCreacionInicio.EditValue = Now.AddMonths(-1)
        deFechaCreacionFinal.EditValue = Now
    End Sub

    Private Sub deFechaCreacionInicio_EditValueChanged(sender As Object, e As EditValueChangedEventArgs) Handles deFechaCreacionInicio.EditValueChanged
        If PrimeraCarga Then
            EstableceDataContext(Me.DataContext)
        End If
    End Sub

    Private Sub deFechaCreacionFinal_EditValueChanged(sender As Object, e As EditValueChangedEventArgs) Handles deFechaCreacionFinal.EditValueChanged
        If PrimeraCarga Then
            EstableceDataContext(Me.DataContext)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the lower-cased field name. For numeroregistro, Tipo picks the entry or exit
    ''' register view, and the first related row supplies the id. Other types do nothing, and an
    ''' empty related collection makes First throw.
    ''' </summary>
    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        Dim ws As dxwInicio = Window.GetWindow(Me)
        Dim Correo As correos = Celda.RowData.Row

        Select Case Celda.Column.FieldName.ToLower
            Case "idcorreo"
                Dim uc As New ucCorreo(Correo.idCorreo)
                Comun.Abrirtsuc(uc, "")
            Case "numeroregistro"
                Select Case Correo.Tipo
                    Case "REGISTRO ENTRADA"
                        Dim uc As New ucRegistroEntrada
                        tsWPF.ApCabLin.AbrirUcCL(uc, ws.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Correo.destinatariosregent.First.idRegistroEntrada, True, Nothing, Nothing, Nothing)
                    Case "REGISTRO SALIDA"
                        Dim uc As New ucRegistroSalida
                        tsWPF.ApCabLin.AbrirUcCL(uc, ws.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Correo.registrosalida.First.idRegistroSalida, True, Nothing, Nothing, Nothing)
                End Select
        End Select

    End Sub

End Class
