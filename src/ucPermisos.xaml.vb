' A WPF control that lists permission records in a grid and opens a separate editor control to
' create or edit them, plugged into a host ApLineas object through IApLineas. The host hands over
' its ApLineas with EstableceApLin and gets the data context from ObtieneContexto. The bd field
' stays Nothing until ObtieneContexto assigns it, so both the query and the permission check
' depend on that call coming first.
Imports System.Windows
Imports System.Windows.Controls
Imports DevExpress.Xpf.Docking
Imports bdBELTERIA
Imports DevExpress.Xpf.Ribbon
Imports DevExpress.Xpf.Grid
Imports tsWPF

Public Class ucPermisos
    Implements IApLineas
    Dim bd As gestioncacoaEntities

#Region "PROPIEDADES"
    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Permisos"
        End Get
    End Property

    Private WithEvents ApLineas As ApLineas
    Private Sub ApLineas_Enlazar(ByVal Celda As EditGridCellData, ByVal Defecto As Boolean) Handles ApLineas.Enlazar
        ' The row selected in the grid decides which record the editor opens.
        Dim idP As Integer = gc.CurrentItem.idPermiso
        Dim uc As New ucPermiso
        Dim ven As dxwInicio = Window.GetWindow(Me)
        ' The same editor call as in Nuevo, but it passes the selected idPermiso so that an
        ' existing record opens.
        AbrirUcCL(uc, ven.grupodoc,, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idP, True)
    End Sub

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            Dim Lista = From r In bd.permisos Select r
            ' DataContext is ByRef, so the caller's variable receives this query as well as the
            ' grid.
            DataContext = Lista
            gc.ItemsSource = Lista
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "permisos"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim uc As New ucPermiso
        Dim ven As dxwInicio = Window.GetWindow(Me)
        ' Passing Nothing as the record id makes the editor start a new permission.
        AbrirUcCL(uc, ven.grupodoc,, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True)
    End Sub

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = Utilidades.NuevaConexion
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        ' Access is decided by the "AP.ADMINISTRADORES" entry for the current user, through the
        ' same bd context.
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", Utilidades.idusuario)
    End Function

#End Region

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idPermiso"
    End Function
End Class
