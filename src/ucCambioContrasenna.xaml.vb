Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors
Imports tsWPF

''' <summary>
''' Lets the signed-in user change their own password and theme inside the ApCabLin edit frame,
''' which raises the events handled here and calls the interface members. ObtieneContexto opens the
''' context kept in bd, ObtieneDataContext loads the session user's row from it, and
''' EstableceOrigenDatosAuxiliares fills the theme combo from it, so the context must be opened
''' first. Before saving, the three password boxes are checked together and the new SHA1 hash is
''' written onto the entity. After saving, the chosen theme is applied to the running application.
''' The two password boxes also get per-field validation while editing.
''' </summary>
Public Class ucCambioContrasenna
    Implements IApCabLin
    ''' <summary>
    ''' Set by ObtieneContexto and read by the data-loading members, which fail if it is still
    ''' Nothing.
    ''' </summary>
    Private bd As bdBELTERIA.gestioncacoaEntities

    ''' <summary>
    ''' Assigned in EstableceApCabLin; being WithEvents, the Handles clauses below attach only once
    ''' it is set.
    ''' </summary>
    Private WithEvents apCL As ApCabLin

    ''' <summary>
    ''' Runs before ApCabLin saves; Cancelar and errores are ByRef, so setting Cancelar and adding
    ''' errors reports back to the frame and can stop the save.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef errores As System.Collections.Hashtable) Handles apCL.AntesGuardar
        Dim p = DirectCast(apCL.DataContext, bdBELTERIA.usuarios)
        ' TryCast gives Nothing for a non-string value, and VB's string comparison treats Nothing
        ' as equal to "", so an untouched box counts as empty.
        Dim ContraseñaActual As String = TryCast(Me.pbeContraseñaActual.EditValue, String)
        Dim ContraseñaNueva As String = TryCast(Me.pbeContraseña.EditValue, String)
        Dim ContraseñaRepetida As String = TryCast(Me.pbeRepeticion.EditValue, String)
        ' If all three boxes are empty, nothing is checked and SHA1Passwd is untouched, so other
        ' edits such as the theme still save; filling any one box makes all three required.
        If ContraseñaNueva <> "" Or ContraseñaActual <> "" Or ContraseñaRepetida <> "" Then
            'tienen que ser las 3 rellenas
            If Not tsl5.crypt.SHA1("GarsaNor." & ContraseñaActual) = p.SHA1Passwd Then
                ' Reached when the SHA1 of a fixed prefix plus the typed current password differs
                ' from the stored SHA1Passwd; an empty current box is hashed too and fails unless
                ' it matches.
                Dim err As New ErrorValidacion("almacenar-contraseña", Me.pbeContraseñaActual, "La contraseña actual no es correcta", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                ' Each failure sets Cancelar and adds its own error instead of returning, so a
                ' wrong current password and a mismatched new one are reported together.
                Cancelar = True
                apCL.ErroresValidacion.AgregaError(err, Nothing)
            End If
            If ContraseñaNueva <> "" Then
                If ContraseñaNueva <> ContraseñaRepetida Then
                    Dim err As New ErrorValidacion("almacenar-contraseñanueva", Me.pbeContraseña, "La contraseña nueva no coincide con la repeticion", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                    Cancelar = True
                    apCL.ErroresValidacion.AgregaError(err, Nothing)
                Else
                    ' Uses the same prefix as the check above, so on a later change this password
                    ' passes as the current one.
                    Dim nueva = tsl5.crypt.SHA1("GarsaNor." & ContraseñaNueva)
                    ' Only changes the entity; writing it to the database is left to the save that
                    ' follows.
                    p.SHA1Passwd = nueva
                End If
            Else
                Dim err As New ErrorValidacion("almacenar-contraseñanueva", Me.pbeContraseña, "La contraseña nueva es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                Cancelar = True
                apCL.ErroresValidacion.AgregaError(err, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the saved theme at once, without a restart.
    ''' </summary>
    Private Sub apCL_DespuesGuardar(sender As Object, e As ItemClickEventArgs, Cancelar As Boolean) Handles apCL.DespuesGuardar
        Dim p = DirectCast(apCL.DataContext, bdBELTERIA.usuarios)
        ' idTema is nullable; when set, the ValorAlfabetico1 of the related enumeraciones row is
        ' used as the theme name.
        If p.idTema IsNot Nothing Then
            ApplicationThemeHelper.ApplicationThemeName = p.enumeraciones.ValorAlfabetico1
        End If
    End Sub

    Private Sub apCL_ValidarControl(ByVal sender As Object, ByVal e As ValidationEventArgs, ByRef ev As ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Dim prop As PropiedadesTS = sender.parent.propiedadests
        If prop IsNot Nothing Then
            Dim p = DirectCast(apCL.DataContext, bdBELTERIA.usuarios)
            Select Case prop.NombreCampo.ToLower
            End Select
        End If
    End Sub

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Usuario"
        End Get
    End Property

    ''' <summary>
    ''' The key passed back for this column is ignored by ObtieneDataContext, which always loads the
    ''' session user.
    ''' </summary>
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

    ''' <summary>
    ''' Opens a fresh context with NuevaConexion and keeps it in bd for the other data members.
    ''' </summary>
    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function


    ''' <summary>
    ''' Outside edit state any stored "contraseña" error is cleared; in edit state, a blank value on
    ''' a record with a Nombre adds a critical error and marks the box invalid.
    ''' </summary>
    Private Sub pbeContraseña_Validate(ByVal sender As Object, ByVal e As DevExpress.Xpf.Editors.ValidationEventArgs) Handles pbeContraseña.Validate
        If apCL.ValidarControles Then
            If apCL.Estado = EstadosCablin.Edicion Then
                Dim p = CType(apCL.DataContext, bdBELTERIA.usuarios)
                If p.Nombre IsNot Nothing Then
                    Dim valor As String = TryCast(e.Value, String)
                    If valor = "" Then
                        Dim err As New ErrorValidacion("contraseña", Me.pbeContraseña, "La contraseña es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                        ' Passing e lets the error attach to this validation event, unlike the
                        ' save-time errors that pass Nothing.
                        apCL.ErroresValidacion.AgregaError(err, e)
                        e.IsValid = False
                    Else
                        apCL.ErroresValidacion.EliminaError("contraseña")
                    End If
                End If
            Else
                apCL.ErroresValidacion.EliminaError("contraseña")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same check as the new-password box, but here a record with no Nombre clears the error, and
    ''' outside edit state nothing is changed.
    ''' </summary>
    Private Sub pbeRepeticion_Validate(ByVal sender As Object, ByVal e As DevExpress.Xpf.Editors.ValidationEventArgs) Handles pbeRepeticion.Validate
        If apCL.ValidarControles Then
            If apCL.Estado = EstadosCablin.Edicion Then
                Dim p = CType(apCL.DataContext, bdBELTERIA.usuarios)
                If p.Nombre IsNot Nothing Then
                    Dim valor As String = TryCast(e.Value, String)
                    If valor = "" Then
                        Dim err As New ErrorValidacion("repeticion", Me.pbeRepeticion, "La repetición es obligatoria", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
                        apCL.ErroresValidacion.AgregaError(err, e)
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
        ' Only viewing and editing: the user cannot create, delete or print records here.
        Dim p As New Permisos With {.Consultar = True, .Nuevos = False, .Modificar = True, .Impresion = False, .Eliminar = False, .Otros = False}
        Return p
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim p = CType(apCL.DataContext, bdBELTERIA.usuarios)
        ' The tab shows the user's Nombre.
        Return p.Nombre
    End Function

    ''' <summary>
    ''' Fills the theme combo with the enumeraciones rows whose group is "TEMAS"; these are the rows
    ''' idTema refers to.
    ''' </summary>
    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        Me.cbTema.ItemsSource = (From en In bd.enumeraciones Where en.gruposenumeraciones.Grupo = "TEMAS").ToList
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        ' The row comes from the session's idUsuario, not from ValorCampoIndice.
        Dim idusuario As Integer = bdBELTERIA.Utilidades.dsc.idUsuario
        ' First throws if the session user has no row.
        Dim u = (From p In bd.usuarios Where p.idUsuario = idusuario).First
        ValorCampoIndice = idusuario
        Return u
    End Function
End Class
