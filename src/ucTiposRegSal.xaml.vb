' Lists every exit record type in a grid, and creation or editing happens in a separate
' ucTipoRegSal editor opened in the main window's document group. The single connection that
' ObtieneBD keeps in bd is shared by loading, permissions and deletion, so that call has to come
' first. Deleting asks for confirmation, saves immediately and refreshes.
Imports bdBELTERIA
Imports tsWPF
Imports DevExpress.Xpf
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports System.Windows
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Docking
Public Class ucTiposRegSal

    ''' <summary>
    ''' Holds the connection from ObtieneBD. Any member that reads bd before that call gets Nothing.
    ''' </summary>
    Dim bd As gestioncacoaEntities
    Dim datacontextestablecido As Boolean

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

    Public Overrides ReadOnly Property idRegistroAplicacionActual As String
        Get
            Return "TiposRegistrosSalida"
        End Get
    End Property

    Public Overrides ReadOnly Property DescripcionRegistro As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property NombreTablaBase As String
        Get
            Return "TiposRegistroSalida"
        End Get
    End Property

    Public Overrides Sub EstableceDataContextSecundarios(Optional Background As Boolean = False)

    End Sub

    Public Overrides Sub EstableceTitulo()
        docpanel.Caption = "Tipos Registros Salida"
    End Sub

    Public Overrides Sub Cargado()
        ContenedorAplicacion.btNuevo.IsVisible = True
        ' Save stays hidden because this list edits nothing itself, and New is the only entry
        ' point for adding records.
        ContenedorAplicacion.btGuardar.IsVisible = False
    End Sub

    Private Sub Nuevo() Handles Me.BotonNuevoPulsado
        Dim uctr As New ucTipoRegSal
        
        Dim dxw As dxwInicio = Window.GetWindow(Me)
        ' Nothing in the id slot means a new record. The Enlazar handler passes
        ' idTipoRegistroSalida there instead.
        Comun.AbrirUcCL(uctr, dxw.grupodoc, Nothing, dcfg, dcn, 0, dsc, OtrosParametros, Nothing, True)
    End Sub

    Public Overrides Function EstableceDCPrincipal(Optional Background As Boolean = False, Optional FuerzaNuevo As Boolean = False, Optional Refrescar As Boolean = False) As tsWPF.Comun.EstadosAplicacion
        Try
            ' The whole table is read into memory once and used as both grid source and
            ' DataContext. New or edited rows appear only after a reload.
            Dim lstData = bd.tiposregistrosalida.ToList
            gc.ItemsSource = lstData
            DataContext = lstData
            Return tsWPF.Comun.EstadosAplicacion.Correcto
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
            ' Only the message is carried into the new exception, so the original exception's type
            ' and stack are not attached.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Overrides Function ObtieneBD() As Object
        bd = Utilidades.NuevaConexion
        Return bd
    End Function

    Public Overrides Function ObtienePermisos() As Permisos
        Dim p As Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", Utilidades.idusuario)
        ' Eliminar is forced off after the shared permission lookup.
        p.Eliminar = False
        Return p
    End Function

    Private Sub ucTiposRegSal_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles Me.Enlazar
        Dim v As tiposregistrosalida = gc.CurrentItem
        Dim nc As String = Celda.Column.FieldName.ToLower
        Dim uctr As New ucTipoRegSal
        
        Dim dxw As dxwInicio = Window.GetWindow(Me)
        ' Only the current row's id decides what the editor loads. The clicked cell's column is
        ' read but does not change the outcome.
        Comun.AbrirUcCL(uctr, dxw.grupodoc, Nothing, dcfg, dcn, 0, dsc, OtrosParametros, v.idTipoRegistroSalida, True)
        End Sub

    Private Sub ucTiposRegSal_AntesEliminar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable, ByRef EliminacionManual As Boolean) Handles Me.AntesEliminar
        If gc.CurrentItem IsNot Nothing Then
            Dim Fila As tiposregistrosalida = gc.CurrentItem

            Dim Seguro = DXMessageBox.Show("¿Está seguro de querer eliminar el el tipo " & Fila.Descripcion & "?", "Atención", MessageBoxButton.YesNo)

            If Seguro = MessageBoxResult.Yes Then
                bd.DeleteObject(Fila)
                bd.SaveChanges()
                RefrescaUC()
            End If
        End If

        ' Cancelar is set on every path, so the deletion performed just above is the only one, and
        ' declining leaves the row untouched.
        Cancelar = True
    End Sub
    

End Class
