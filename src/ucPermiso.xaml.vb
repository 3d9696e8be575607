' Edits one permission record and its group and user authorization lists inside an ApCabLin
' header/line host. The host passes itself in through EstableceApCabLin and gets the data context
' from ObtieneContexto, which creates the connection kept in bd. The other data methods query
' through bd, so they rely on ObtieneContexto having run first. ObtieneDataContext loads or
' creates the permission and binds its two child collections to the grids, and
' EstableceOrigenDatosAuxiliares fills the group, user and type combo boxes.
Imports System.Data.Entity
Imports bdBELTERIA
Imports tsl5
Imports System.Linq.Expressions
Imports System.Linq
Imports System.Data.Objects
Imports GestionBELTERIA.Utilidades
Imports DevExpress.Xpf.Editors.Settings
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Editors
Imports tsWPF
Imports System.Data.Entity.Core


Public Class ucPermiso : Implements IApCabLin

    Dim bd As gestioncacoaEntities

    Private WithEvents apCL As ApCabLin

    Private Sub ucPermiso_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As tsWPF.ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        ' The properties are read from the parent of the sending editor through late binding, so
        ' they are resolved only at run time; an editor whose parent has none is skipped.
        Dim pts As PropiedadesTS = sender.parent.propiedadests

        If pts IsNot Nothing Then
            Dim permiso As bdBELTERIA.Seguridad.permisos = apCL.DataContext

            ' The field name is lowercased, so case labels match regardless of how the field name
            ' is capitalised.
            Select Case pts.NombreCampo.ToLower

            End Select

        End If
    End Sub

    'propiedades obligatorias para los formularios SelCab/Lin
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Permiso"
        End Get
    End Property
    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            ' This is the key column name, the same one ObtieneDataContext filters on.
            Return "idPermiso"
        End Get
    End Property
    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "permisos"
        End Get
    End Property

#Region " Métodos "

    'establece la referencia al formulario ApCabLin y de su contexto de datos
    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        ' The field is declared WithEvents, so storing the host here is what routes its
        ' ValidarControl events to ucPermiso_ValidarControl.
        apCL = ApCabLin
    End Sub

    'inicializa los valores de una nueva fila del grid de grupos
    Private Sub tvAutorizacionesGrupos_InitNewRow(sender As Object, e As DevExpress.Xpf.Grid.InitNewRowEventArgs) Handles tvAutorizacionesGrupos.InitNewRow
        ' All six flags start False, so a newly added group row grants nothing until its boxes are
        ' ticked.
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirConsultas", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirNuevos", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirModificaciones", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirEliminaciones", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "PermitirImpresiones", False)
        AutorizacionesGruposGridControl.SetCellValue(e.RowHandle, "OtrosPermisos", False)
    End Sub

    'inicializa los valores de una nueva fila del grid de usuarios
    Private Sub tvAutorizacionesUsuarios_InitNewRow(sender As Object, e As DevExpress.Xpf.Grid.InitNewRowEventArgs) Handles tvAutorizacionesUsuarios.InitNewRow
        ' Same defaults as the group grid: a new user row starts with every permission off.
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirConsultas", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirNuevos", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirModificaciones", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirEliminaciones", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "PermitirImpresiones", False)
        AutorizacionesUsuariosGridControl.SetCellValue(e.RowHandle, "OtrosPermisos", False)
    End Sub

    'obtiene permisos del formulario
    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApCabLin.ObtienePermisos
        ' Rights come from the fixed "AP.ADMINISTRADORES" entry for the current user, read through
        ' bd.
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", bdBELTERIA.Utilidades.idusuario)
    End Function

    'obtiene el titulo para la pestaña, según id principal
    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim permiso As bdBELTERIA.Seguridad.permisos = apCL.DataContext
        ' The tab shows the permission code, which is empty for a record that has not been filled
        ' in yet.
        Return permiso.CodigoPermiso
    End Function

    'establece los orígenes de datos cargados sólo una vez
    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        ' Each list is materialized with ToList, so every combo holds a snapshot taken when this
        ' runs. BackGround is not read.
        Dim grupos = (From gru In bd.gruposusuarios Select gru).ToList
        cbGrupo.ItemsSource = grupos

        Dim usuarios = (From usu In bd.usuarios Select usu).ToList
        cbUsuario.ItemsSource = usuarios

        ' Only enumerations whose group is "TIPPER" are offered as permission types.
        Dim tipos = (From e In bd.enumeraciones Where e.gruposenumeraciones.Grupo = "TIPPER").ToList
        cbTipo.ItemsSource = tipos

    End Sub
    'obtiene el DataContext principal, según valor del id principal
    Public Function ObtieneDataContext(ValorCampoIndice As Object,
                                       Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext

        Dim permiso As bdBELTERIA.Seguridad.permisos

        ' Nothing means a new record. The new entity is created here but is not added to bd.
        If ValorCampoIndice Is Nothing Then
            permiso = New bdBELTERIA.Seguridad.permisos
        Else
            Dim idPermiso As Integer = ValorCampoIndice
            ' First throws if no permission has this id, and the Integer conversion fails if the
            ' value is not numeric.
            permiso = (From r In bd.permisos Where r.idPermiso = idPermiso).First
        End If

        ' The grids are bound straight to the entity's navigation collections, so rows added or
        ' edited in a grid change those collections.
        AutorizacionesGruposGridControl.ItemsSource = permiso.autorizacionesgrupos
        AutorizacionesUsuariosGridControl.ItemsSource = permiso.autorizacionesusuarios

        Return permiso
    End Function

    'obtiene los datos de contexto
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        ' Every call replaces bd with a new connection, and dcn is not used.
        bd = bdBELTERIA.Utilidades.NuevaConexion
        Return bd
    End Function

#End Region

End Class
