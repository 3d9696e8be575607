' Shows the entidades records, sorted by RazonSocial, in the grid gc, and opens a ucEntidad editor
' for a new or selected record. The ApLineas host drives it through IApLineas. ObtieneContexto
' must run before EstableceDataContext and ObtienePermisos, since it creates the bd context.
' EstableceApLin must run before Nuevo or Enlazar, since they read ApLineas.
Imports System.Windows
Imports System.Windows.Controls
Imports bd = bdBELTERIA.gestioncacoaEntities

Imports tsWPF
Imports tsl5
Imports tsl5.General
Imports tsl5.Datos
Imports tsl5.Datos.AyudaD
Imports System.Data.Objects.ObjectQuery
Imports bdBELTERIA
Imports DevExpress.Xpf.Grid
Public Class ucentidades
    Implements IApLineas

    ''' <summary>
    ''' Nothing until ObtieneContexto assigns a new connection.
    ''' </summary>
    Private bd As bd
    Private WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Comunicantes"
        End Get
    End Property

    Public Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            ' ToList runs the query at once, and the same list goes to both the caller's
            ' DataContext and the grid; on error only a message box appears.
            Dim lista = (From e In bd.entidades Select e Order By e.RazonSocial).ToList
            DataContext = lista
            gc.ItemsSource = lista
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "entidades"
        End Get
    End Property

    Public Sub Nuevo() Implements IApLineas.Nuevo
        Dim ef = New ucEntidad(ApLineas.OtrosParametros)
        ' The hosting window is taken to be a dxwInicio, whose grupodoc receives the editor.
        Dim dwi As dxwInicio = Window.GetWindow(Me)
        ' Passing Nothing as the key opens the editor empty, unlike Enlazar, which passes the
        ' selected idEntidad.
        ApCabLin.AbrirUcCL(ef, dwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, Nothing, True)
    End Sub

    Public Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApLineas.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion(False)
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", bdBELTERIA.Utilidades.idusuario)
    End Function

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idEntidad"
    End Function

    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' Reads the key late-bound from the grid's current row, so a row must be selected.
        Dim idEntidad As Integer = gc.CurrentItem.idEntidad
        Dim f = New ucEntidad(ApLineas.OtrosParametros)
        Dim dwi As dxwInicio = Window.GetWindow(Me)
        ApCabLin.AbrirUcCL(f, dwi.grupodoc, Nothing, ApLineas.dcfg, ApLineas.dcn, 0, ApLineas.dsc, ApLineas.OtrosParametros, idEntidad, True)
    End Sub

End Class
