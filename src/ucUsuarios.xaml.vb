Imports tsl5.tsFecha
Imports tsWPF
Imports bdBELTERIA
Imports DevExpress.Xpf.Grid
Imports System.Data.Objects.DataClasses
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors
Imports System.Windows
Imports System.Windows.Markup

''' <summary>
''' Lists every user in a grid under the ApLineas list framework and opens the single-user editor
''' ucUsuario either for the selected row or for a new record. ObtieneContexto creates the bd
''' context that EstableceDataContext and ObtienePermisos later query, so it must run first. Opening
''' a row passes that row's idUsuario as the editor's index value, while Nuevo passes Nothing, which
''' makes ucUsuario.ObtieneDataContext build a fresh usuarios entity. Deletion from the list is
''' always disabled, whatever the group permissions say.
''' </summary>
Public Class ucUsuarios
    Implements IApLineas
    Dim bd As gestioncacoaEntities

    Private WithEvents ApLineas As ApLineas

    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' CurrentItem is read late-bound, so the grid's current row must expose idUsuario.
        Dim idUsuario As Integer = gc.CurrentItem.idUsuario
        Dim u As New ucUsuario
        ' The host window is expected to be a dxwInicio, whose grupodoc receives the new editor
        ' tab.
        Dim w As dxwInicio = Window.GetWindow(Me)
        Comun.AbrirUcCL(u, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc,
        ApLineas.OtrosParametros, idUsuario, True)
    End Sub

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Usuarios"
        End Get
    End Property

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            Dim lista = (From u In bd.usuarios
                              Select u).ToList
            ' The same list is returned through the ByRef parameter and bound to the grid, so both
            ' refer to one collection.
            DataContext = lista
            gc.ItemsSource = lista
        Catch ex As Exception
            ' Query failures are shown to the user instead of propagating, leaving the grid
            ' unchanged.
            MsgBox(ex.Message)
        End Try

    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "usuarios"
        End Get
    End Property


    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim uc As New ucUsuario
        Dim w As dxwInicio = Window.GetWindow(Me)
        Comun.AbrirUcCL(uc, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc,
        ApLineas.OtrosParametros, Nothing, True)

    End Sub

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        Dim p As Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", ApLineas.dsc.idUsuario)
        ' Whatever the group grants, users can't be deleted from this list view.
        p.Eliminar = False
        Return p
    End Function


    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idUsuario"
    End Function

End Class
