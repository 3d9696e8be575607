' Shows personnel records in a grid for a host ApLineas screen and opens a single-person editor
' for new or linked rows. The host passes itself in through EstableceApLin and builds the entity
' context through ObtieneContexto. That context feeds both the query and the permission lookup, so
' it must exist first. After the host raises Cargado, the checkbox handler reruns the query.
Imports System.Data.Objects
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Bars.Native
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Grid
Imports tsl5.Datos
Imports tsWPF

Public Class ucpersonas
    Implements IApLineas

    Dim bd As bdBELTERIA.gestioncacoaEntities


    Private WithEvents ApLineas As ApLineas

    ''' <summary>
    ''' Set once the host raises Cargado; until then checkbox changes do not requery.
    ''' </summary>
    Dim cargado As Boolean

    Friend idpersona As Integer
    Public ReadOnly Property Titulo() As String Implements IApLineas.Titulo
        Get
            Return "Personal"
        End Get

    End Property
    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            Dim _personas As List(Of bdBELTERIA.personas)
            ' IsChecked is nullable: if it is indeterminate, Not yields Nothing and If treats that
            ' as false, so persons with a FechaBaja are listed too.
            If Not cbPersonalBaja.IsChecked Then
                _personas = (From x In bd.personas
                             Where x.FechaBaja Is Nothing
                             Order By x.Apellidos, x.Nombre).ToList
            Else
                _personas = (From p In bd.personas
                             Order By p.Apellidos, p.Nombre).ToList
            End If



            ' DataContext is ByRef, so when cbFiltros_checked passes the control's DataContext
            ' property, VB copies the list back into it.
            DataContext = _personas
            gc.ItemsSource = _personas
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "personas"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim dxw As dxwInicio = Window.GetWindow(Me)
        Dim ucPersona As New ucPersona

        ' Same call as in ApLineas_Enlazar, except Nothing takes the place of the person id.
        AbrirUcCL(ucPersona, dxw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True)
    End Sub
    Public Sub EstableceApLin(ApLin As tsWPF.ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub
    Public Function ObtieneContexto(ByVal dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As tsWPF.Permisos Implements IApLineas.ObtienePermisos
        ' Needs EstableceApLin to have run for the user id and ObtieneContexto for bd.
        Dim Permisos As Permisos = GestionBELTERIA.Comun.ObtienePermisos(bd, "AP.PERSONAS", ApLineas.dsc.idUsuario)

        ' Deletion is switched off whatever the stored permissions grant.
        Permisos.Eliminar = False


        Return Permisos
    End Function

    Public Function ObtieneRejilla() As tsWPF.tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Private Sub ApLineas_Cargado() Handles ApLineas.Cargado


        cargado = True
    End Sub

    Private Sub ApLineas_EjecutarAccion(sender As Object, e As ItemClickEventArgs, idAccion As Integer) Handles ApLineas.EjecutarAccion

        Try
            Exit Sub

        Catch ex As Exception
            Throw

        End Try

    End Sub

    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' The id is read before the column test, so any linked cell needs a current personas row.
        Dim idPersona As Integer = CType(gc.CurrentItem, bdBELTERIA.personas).idPersona


        ' Lower-casing makes the match case-insensitive, so a field named DocumentoIdentidad still
        ' matches.
        Select Case Celda.Column.FieldName.ToLower
            Case "documentoidentidad"
                Dim ucPersona As New ucPersona
                Dim dxw As dxwInicio = Window.GetWindow(Me)
                AbrirUcCL(ucPersona, dxw.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idPersona, True)

        End Select

    End Sub
    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idPersona"
    End Function

    Private Sub cbFiltros_checked(sender As Object, e As RoutedEventArgs)
        ' Skips changes raised while the view is still loading.
        If cargado = True Then
            EstableceDataContext(DataContext)
        End If
    End Sub
End Class
