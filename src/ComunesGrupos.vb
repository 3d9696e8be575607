' Two list views, one for groups of enumerations and one for user groups, each fill a grid and
' open a detail form for the chosen row through a shared ApLineas host. The host is handed in by
' EstableceApLin and raises Enlazar, whose handler opens the detail form in the window's grupodoc
' with the row's id, while Nuevo opens the same form with Nothing as the id. ObtieneContexto
' creates the entity context kept in bd, so it has to run before EstableceDataContext and
' ObtienePermisos, which both read bd. ObtieneCampoIndice and NombreTablaBase give the host the
' key column and the table.
Imports System.Data.Objects
Imports System.Windows
Imports DevExpress.Xpf.Grid
Imports tsWPF

Public Class ucGruposEnumeraciones
    Implements IApLineas
    ''' <summary>
    ''' Entity context shared by the grid query and the permission lookup; it stays Nothing until
    ''' ObtieneContexto is called.
    ''' </summary>
    Dim bd As bdBELTERIA.gestioncacoaEntities
    Private WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Grupos de Enumeraciones"
        End Get
    End Property

    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' Both branches open the same detail form and differ only in where the id comes from: the
        ' grid's current item, read late-bound, or the entity behind the edited cell.
        If Defecto Then
            Dim id = CInt(gc.CurrentItem.idGrupoEnumeracion)
            Dim Detalle As New ucGrupoEnumeraciones

            Dim w = CType(Window.GetWindow(Me), dxwInicio)
            ' The id is the last argument that varies here and selects which record the detail
            ' form loads; the fixed 0 and True are the same as in Nuevo.
            AbrirUcCL(Detalle, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, id, True)
        Else

            Dim g As bdBELTERIA.gruposenumeraciones = CType(Celda.RowData.Row, bdBELTERIA.gruposenumeraciones)
            Dim Detalle As New ucGrupoEnumeraciones
            Dim w = CType(Window.GetWindow(Me), dxwInicio)
            AbrirUcCL(Detalle, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, g.idGrupoEnumeracion, True)
        End If

    End Sub

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            ' The query is deferred, so it runs against bd only when the grid enumerates it, and
            ' rows whose Oculto flag is set never appear.
            Dim q = From g In bd.gruposenumeraciones
                    Where g.Oculto = False

            DataContext = q

            gc.ItemsSource = q

        Catch ex As Exception
            ' A failure while building or binding the query is shown in a message box instead of
            ' reaching the host.
            MsgBox(ex.Message)
        End Try

    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "gruposenumeraciones"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim g As New ucGrupoEnumeraciones
        Dim w = CType(Window.GetWindow(Me), dxwInicio)
        AbrirUcCL(g, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True)
    End Sub

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub


    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        ' Each call replaces bd with a new context, so entities loaded earlier belong to the
        ' previous one.
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        ' Permissions come from the AP.ADMINISTRADORES key for the user held in the host's dsc.
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", ApLineas.dsc.idUsuario)

    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idGrupoEnumeracion"
    End Function
End Class

Public Class ucGruposUsuarios
    Implements IApLineas

    Dim bd As bdBELTERIA.gestioncacoaEntities

    Private WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Grupos Usuarios"
        End Get
    End Property

    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar

        ' With Defecto the grid's current row supplies the id; otherwise the row of the edited cell does.
        Dim id = CInt(If(Defecto, gc.CurrentItem, Celda.RowData.Row).idGrupo)
        Dim Detalle As New ucGrupoUsuarios

        Dim w = CType(Window.GetWindow(Me), dxwInicio)
        AbrirUcCL(Detalle, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, id, True)

    End Sub

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            ' Unlike the enumerations list, every user group is shown and none are filtered out.
            Dim q = From g In bd.gruposusuarios
            DataContext = q

            gc.ItemsSource = q

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "gruposusuarios"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim g As New ucGrupoUsuarios
        Dim w = CType(Window.GetWindow(Me), dxwInicio)
        ' Passing Nothing instead of an id makes the detail form create a blank group in its
        ' ObtieneDataContext.
        AbrirUcCL(g, w.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True)
    End Sub

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub


    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        ' Here the user id comes from Utilidades rather than from the host's dsc.
        Dim p = Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", bdBELTERIA.Utilidades.idusuario)
        ' Delete is switched off on this list whatever the permission set allows.
        p.Eliminar = False
        Return p
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idGrupo"
    End Function

End Class
