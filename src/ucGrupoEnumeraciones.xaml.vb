' Edits one group of enumerations together with its enumeraciones lines through ApCabLin.
' ObtieneContexto creates bd, which ObtieneDataContext and ObtienePermisos read, so it must run
' first. ObtieneDataContext either builds a new group or loads one by idGrupoEnumeracion. It then
' binds the lines grid to that group's enumeraciones collection, so grid edits land in the group's
' own entities. While lines are edited, codes are made to start with the group's code, and before
' each save the group is marked as not hidden.
Imports bdBELTERIA
Imports System.Data.Objects
Imports tsWPF
Imports tsl5.Datos
Imports DevExpress.Xpf.Grid

Partial Public Class ucGrupoEnumeraciones : Implements IApCabLin

    Private bd As gestioncacoaEntities

    Private WithEvents apCL As ApCabLin

    ''' <summary>
    ''' Reads the group through the lines grid's DataContext, not apCL.DataContext, and clears
    ''' Oculto so every saved group ends up visible.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Dim g = CType(gcEnumeraciones.DataContext, gruposenumeraciones)
        g.Oculto = False
    End Sub

    Private Sub apCL_EstadoCambiado(EstadoAnterior As EstadosCablin, EstadoNuevo As EstadosCablin) Handles apCL.EstadoCambiado
        Select Case EstadoNuevo
            Case EstadosCablin.Editando
        End Select
    End Sub

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Grupo Enumeraciones"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idGrupoEnumeracion"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "gruposenumeraciones"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(ByVal dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto

        bd = Utilidades.NuevaConexion(False, False, "", Nothing)

        Return bd
    End Function


    Private Sub tvEnumeraciones_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles tvEnumeraciones.CellValueChanged

            ' ToLower makes the field-name match case-insensitive.
            Select Case e.Column.FieldName.ToLower
                Case "codigo"

                    Dim g = CType(apCL.DataContext, gruposenumeraciones)


                ' A null value converts to Nothing, which VB compares equal to an empty string, so
                ' blank codes, or any code in a group with no Grupo, are left as typed.
                If CStr(e.Value) <> "" AndAlso g.Grupo <> "" Then

                    ' Example: with Grupo "PAIS", typing "ES" becomes "PAIS.ES", while "PAIS.ES"
                    ' already carries the prefix and is kept unchanged.
                    If Not e.Value.ToString.StartsWith(g.Grupo + ".") Then
                        Dim l = CType(e.Row, enumeraciones)
                        l.Codigo = g.Grupo + "." & e.Value
                    End If
                End If
        End Select

    End Sub

    Public Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ENUMERACIONES", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim g = CType(apCL.DataContext, gruposenumeraciones)
        ' The tab title is Grupo and Descripcion joined by a single space.
        Return g.Grupo + " " + g.Descripcion
    End Function

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
    End Sub

    Public Function ObtieneDataContext(ByVal ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim g As gruposenumeraciones

        If ValorCampoIndice Is Nothing Then
            g = New gruposenumeraciones()

        Else
            Dim id As Integer = CType(ValorCampoIndice, Integer)

            ' First throws if no row has this id, so the caller must pass an existing key.
            g =
                (From e In bd.gruposenumeraciones
                 Where e.idGrupoEnumeracion = id
                ).First
        End If

        gcEnumeraciones.ItemsSource = g.enumeraciones

        Return g
    End Function

End Class
