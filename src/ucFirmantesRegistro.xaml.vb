' Lists the signature holders stored in firmantesregistro and opens ucFirmanteRegistro, through
' ApLineas and ApCabLin, to add or edit one. The context bd is only created in ObtieneContexto, so
' that call has to come before EstableceDataContext or ObtienePermisos. The grid is filled from
' the same list that is handed back through the ByRef DataContext. The include-bajas checkbox
' reloads it by calling EstableceDataContext again.
Imports System.Windows
Imports System.Data.Objects
Imports System.Linq.Dynamic
Imports bdBELTERIA
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.LayoutControl
Imports DevExpress.Xpf.Editors.Settings
Imports DevExpress.Xpf.Editors
Imports tsWPF
Imports tsl5.Datos


Partial Public Class ucFirmantesRegistro : Implements IApLineas

    ''' <summary>
    ''' Shared by the query in EstableceDataContext and the permission lookup, and replaced on each
    ''' ObtieneContexto call.
    ''' </summary>
    Private bd As gestioncacoaEntities

    'Implementación de las propiedades

    Private WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Firmantes Registro"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "FirmantesRegistro"
        End Get
    End Property

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional ByVal Background As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            ' The default query keeps only rows with no FechaBaja, sorted by ApellidosNombre; a
            ' checked box swaps in the unfiltered query with the same order.
            Dim ls = From e In bd.firmantesregistro Where e.FechaBaja Is Nothing Order By e.ApellidosNombre

            If cbIncluirBajas.IsChecked Then
                ls = From e In bd.firmantesregistro Order By e.ApellidosNombre
            End If

            ' Materialising the query once means the grid and the caller's DataContext hold the
            ' same list instance.
            Dim l = ls.ToList

            DataContext = l

            gc.ItemsSource = l
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim uc = New ucFirmanteRegistro
        Dim w = DirectCast(Window.GetWindow(Me), dxwInicio)

        ' Passing Nothing where Enlazar passes the row id opens the detail control with no record
        ' to load.
        ApCabLin.AbrirUcCL(uc, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing, Nothing, Nothing)

    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneContexto(ByVal dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idFirmante"
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos

        Dim p = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", Utilidades.idusuario)

        ' Deletion is turned off here whatever the AP.ADMINISTRATIVOS permission grants.
        p.Eliminar = False

        Return p

    End Function
    'Capturamos el evento de dobleclic en cualquier celda de la línea (si fuera necesario)

    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' The id comes from the grid's focused row, read late-bound, not from the clicked cell.
        Dim id = CType(gc.CurrentItem.idFirmante, Integer)
        Dim uc = New ucFirmanteRegistro
        Dim w = DirectCast(Window.GetWindow(Me), dxwInicio)

        ApCabLin.AbrirUcCL(uc, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, id, True, Nothing, Nothing, Nothing)

    End Sub

    Private Sub cbIncluirBajas_Cambiado(sender As Object, e As Windows.RoutedEventArgs)
        EstableceDataContext(Nothing)
    End Sub

End Class
