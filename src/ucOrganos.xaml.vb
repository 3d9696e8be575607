Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Editors
Imports tsWPF

''' <summary>
''' Lists every organos row, ordered by Nombre, in the grid of an ApLineas list frame and opens
''' ucOrgano editors from it. ObtieneContexto must run first, since EstableceDataContext and
''' ObtienePermisos read bd. Nuevo and the Enlazar handler both open the editor as a document in the
''' grupodoc group of the hosting dxwInicio window. Nuevo passes Nothing in the argument where
''' Enlazar passes the selected row's idOrgano.
''' </summary>
Public Class ucOrganos
    Implements IApLineas
    ''' <summary>
    ''' Set by ObtieneContexto and shared by the query and permission lookup.
    ''' </summary>
    Dim bd As bdBELTERIA.gestioncacoaEntities

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Órganos"
        End Get
    End Property

    ''' <summary>
    ''' DataContext is ByRef, so the caller gets the same list that is bound to the grid.
    ''' </summary>
    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            Dim l = (From e In bd.organos Order By e.Nombre).ToList
            DataContext = l
            Me.gc.ItemsSource = l
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "organos"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim miUc = New ucOrgano(ApLineas.OtrosParametros)
        ' CType throws unless the control is hosted in a dxwInicio window.
        Dim DockingPadre = CType(Window.GetWindow(Me), dxwInicio)
        ApCabLin.AbrirUcCL(miUc, DockingPadre.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True, Nothing, Nothing, Nothing)
    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    ''' <summary>
    ''' Set by EstableceApLin; as WithEvents it hooks ApLineas_Enlazar when assigned.
    ''' </summary>
    Private WithEvents ApLineas As ApLineas

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        Dim perm = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", bdBELTERIA.Utilidades.idusuario)
        ' Deletion is always forced off, whatever the "AP.ADMINISTRATIVOS" permissions grant the
        ' current user.
        perm.Eliminar = False
        Return perm
    End Function

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return Me.gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idOrgano"
    End Function

    Private Sub ApLineas_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' Late-bound read of the grid's current row; it throws if no row is selected.
        Dim Valor As Integer = Me.gc.CurrentItem.idOrgano
        Dim miUc = New ucOrgano(ApLineas.OtrosParametros)
        Dim DockingPadre = CType(Window.GetWindow(Me), dxwInicio)
        ApCabLin.AbrirUcCL(miUc, DockingPadre.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Valor, True, Nothing, Nothing, Nothing)
    End Sub
End Class
