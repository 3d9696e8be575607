' Detail form for one user group, hosted by ApCabLin, which it receives through EstableceApCabLin
' and whose events it handles. ObtieneContexto creates the context in bd, and ObtieneDataContext,
' EstableceOrigenDatosAuxiliares and ObtienePermisos all read it, so it must come first.
' ObtieneDataContext returns either a new group or the stored group for the given id and shows
' that group's users in a grid, while the menu groups fill the leGrupo lookup. Deleting is refused
' while the group still has users.
Imports System.Data.Objects
Imports tsWPF

Public Class ucGrupoUsuarios
    Implements IApCabLin

#Region "Declaraciones"
    Dim bd As bdBELTERIA.gestioncacoaEntities

    Private WithEvents apCL As ApCabLin

#End Region

    Private Sub ucGrupoUsuarios_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Dim pts As PropiedadesTS = sender.parent.propiedadests

        If Not pts Is Nothing Then
            Dim g As bdBELTERIA.gruposusuarios = apCL.DataContext

            Dim NombreCampo As String = pts.NombreCampo.ToLower()

        End If
    End Sub


    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "GrupoUsuarios"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idGrupo"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "gruposusuarios"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", bdBELTERIA.Utilidades.idusuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        ' The tab title is the group's description, read from the entity the host holds as
        ' DataContext.
        Dim ga As bdBELTERIA.gruposusuarios = apCL.DataContext
        Return ga.descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        ' ToList runs the query once, so the lookup binds to a fixed list of menu groups rather
        ' than to a live query.
        Dim grupos = (From grp In bd.gruposmenus).ToList

        leGrupo.ItemsSource = grupos

    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim ga As bdBELTERIA.gruposusuarios

        ' A Nothing key is how the list view's Nuevo asks for a blank group; any other value is
        ' converted with CInt.
        If ValorCampoIndice Is Nothing Then
            ga = New bdBELTERIA.gruposusuarios
        Else
            Dim id As Integer = CInt(ValorCampoIndice)
            ' First throws if no group has this id, so the key must point to an existing row.
            ga = (From g In bd.gruposusuarios
                 Where g.idGrupo = id).First
        End If

        ' The users grid binds to the loaded or new group's own usuarios collection.
        UsuariosGridControl.ItemsSource = ga.usuarios

        Return ga
    End Function

    Private Sub apCL_AntesEliminar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesEliminar
        Dim g As bdBELTERIA.gruposusuarios = apCL.DataContext
        ' Setting Cancelar tells the host to stop the delete after the warning; a group without
        ' users is left to be deleted.
        If g.usuarios.Any Then
            DevExpress.Xpf.Core.DXMessageBox.Show("No se pueden eliminar un grupo de usuarios si ya hay usuarios de ese grupo", "Atención")
            Cancelar = True
        End If

    End Sub

End Class
