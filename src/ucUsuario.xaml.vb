Imports tsl5.tsFecha
Imports bdBELTERIA
Imports tsl5
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports DevExpress.Xpf.Editors.Validation
Imports DevExpress.Xpf.Grid
Imports tsWPF
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Core

''' <summary>
''' Edits a single user record inside the ApCabLin header/detail framework. The framework gets the
''' Entity context from ObtieneContexto and loads the record with ObtieneDataContext, which also
''' fills the group lookup, while EstableceOrigenDatosAuxiliares fills the theme list. It also
''' raises events before saving and deleting. The password is typed twice into editors that are not
''' bound to the entity: the Validate handlers flag blanks during insertion, and AntesGuardar checks
''' presence and match again before writing a hash to SHA1Passwd. The shared bd field is created
''' only by ObtieneContexto, so the queries and the permission lookup depend on it running first.
''' </summary>
Public Class ucUsuario
    Implements IApCabLin

    Dim bd As gestioncacoaEntities
    Private WithEvents apCL As ApCabLin

#Region "validación"


#End Region

    ''' <summary>
    ''' The password is required only when inserting. When editing, a blank password leaves the
    ''' stored hash unchanged, and a non-blank one must match the repetition. For example, editing
    ''' with "abc" against "abd" sets Cancelar, adds the error and keeps the old hash.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs,
                                  ByRef Cancelar As Boolean, ByRef errores As Hashtable) Handles apCL.AntesGuardar
        Dim u As usuarios = apCL.DataContext
        ' TryCast yields Nothing for a non-string value, and VB's string comparison treats Nothing
        ' as equal to "", so both empty and null count as blank here and below.
        Dim pw As String = TryCast(pbeContraseña.EditValue, String)
        If apCL.Estado = EstadosCablin.Inserccion Then
            If pw = "" Then
                Dim ev As New ErrorValidacion("almacenar-contraseña",
                                              pbeContraseña,
                                              "La contraseña es obligatoria")
                Cancelar = True
                apCL.ErroresValidacion.AgregaError(ev)
            End If
        End If
        If pw <> "" Then
            Dim pwr As String = TryCast(pbeRepeticion.EditValue, String)
            If pw <> pwr Then
                Dim ev As New ErrorValidacion("almacenar-contraseña",
                                              pbeContraseña,
                                              "La contraseña no coincide con la repeticion")
                Cancelar = True
                apCL.ErroresValidacion.AgregaError(ev)
            Else
                ' The fixed prefix is concatenated before hashing, so any login check must use the
                ' same prefix and the same tsl5.crypt.SHA1 call.
                Dim spw As String = tsl5.crypt.SHA1("GarsaNor." + pw)
                u.SHA1Passwd = spw
            End If
        End If
    End Sub


    Private Sub ucUsuario_ValidarControl(sender As Object, e As ValidationEventArgs,
     ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        ' Late-bound lookup of the field metadata through the sender's parent; editors without it
        ' are ignored.
        Dim perprop As PropiedadesTS = sender.parent.propiedadests
        If perprop Is Nothing Then Exit Sub
        Dim c As usuarios = apCL.DataContext
        Select Case perprop.NombreCampo.ToLower
        End Select
    End Sub

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Usuario"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idUsuario"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "usuarios"
        End Get
    End Property

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = Utilidades.NuevaConexion()
        Return bd
    End Function

    Private Sub pbeContraseña_Validate(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs) Handles pbeContraseña.Validate
        ' All checks are skipped when the framework has control validation turned off.
        If apCL.ValidarControles Then
            If apCL.Estado = EstadosCablin.Inserccion Then
                Dim em As usuarios = apCL.DataContext
                ' No blank error is raised while the record has no Nombre, so a freshly opened new
                ' form does not complain immediately.
                If Not em.Nombre Is Nothing Then
                    Dim val As String = TryCast(e.Value, String)
                    If val = "" Then
                        Dim ev As New ErrorValidacion("contraseña",
                                           pbeContraseña,
                                           "La contraseña es obligatoria")
                        apCL.ErroresValidacion.AgregaError(ev, e)
                        e.IsValid = False
                    Else
                        apCL.ErroresValidacion.EliminaError("contraseña")
                    End If
                End If
            Else
                ' Outside insertion the password is optional, so any leftover error under this key
                ' is removed.
                apCL.ErroresValidacion.EliminaError("contraseña")
            End If
        End If

    End Sub

    Private Sub pbeRepeticion_Validate(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs) Handles pbeRepeticion.Validate
        If apCL.ValidarControles Then
            If apCL.Estado = EstadosCablin.Inserccion Then
                Dim em As usuarios = apCL.DataContext
                ' Unlike the password handler, this one clears the repetition error when Nombre is
                ' unset.
                If Not em.Nombre Is Nothing Then
                    Dim val As String = TryCast(e.Value, String)
                    If val = "" Then
                        Dim ev As New ErrorValidacion("repeticion",
                                           pbeRepeticion,
                                           "La repetición es obligatoria")
                        apCL.ErroresValidacion.AgregaError(ev, e)
                        e.IsValid = False
                    Else
                        apCL.ErroresValidacion.EliminaError("repeticion")
                    End If
                Else
                    apCL.ErroresValidacion.EliminaError("repeticion")
                End If

            End If
        End If
    End Sub

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        ' Permissions come from the administrators group for the session's user id and use bd,
        ' which must already be set.
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", apCL.dsc.idUsuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        ' For a new record, Nombre may still be Nothing when the tab title is requested.
        Dim e As usuarios = apCL.DataContext
        Return e.Nombre
    End Function

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        ' Only enumeration rows whose group is "TEMAS" are offered as themes; ToList runs the
        ' query once, now.
        cbTema.ItemsSource = (From en In bd.enumeraciones
                              Where en.gruposenumeraciones.Grupo = "TEMAS").ToList
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim u As usuarios
        Dim grupos As List(Of gruposusuarios)
        ' A Nothing index means a new user; both branches load every group for the leGrupo lookup.
        If ValorCampoIndice Is Nothing Then
            u = New usuarios
            grupos = (From g In bd.gruposusuarios
                      Select g).ToList
        Else
            ' First throws if no user has this id, and CInt fails if the index value can't convert
            ' to Integer.
            u = (From p In bd.usuarios
                 Where p.idUsuario = CInt(ValorCampoIndice)).First
            grupos = (From g In bd.gruposusuarios
                      Select g).ToList
        End If
        leGrupo.ItemsSource = grupos
        Return u
    End Function

    Private Sub apCL_AntesEliminar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesEliminar
        Dim u As usuarios = apCL.DataContext
        ' The logged-in user (dsc.idUsuario) can't delete their own record; the framework is told
        ' to cancel.
        If apCL.dsc.idUsuario = u.idUsuario Then
            DXMessageBox.Show("No puede eliminar el usuario actual", "Atención")
            Cancelar = True
        End If
    End Sub

End Class
