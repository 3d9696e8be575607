' Lists every mail account in the grid `gc` for the `ApLineas` host and opens a `ucCuentaCorreo`
' editor for a new or selected account. The host supplies itself through `EstableceApLin` and the
' context through `ObtieneContexto`, which must come before `EstableceDataContext` or
' `ObtienePermisos` since both use `bd`.
Imports System.Data.Objects
Imports DevExpress.Xpf.Grid
Imports tsWPF
Imports bdBELTERIA.Utilidades
Imports bdBELTERIA
Imports tsWPF.Comunes

Public Class uccuentascorreo
    Implements IApLineas
    ''' <summary>
    ''' Set only by `ObtieneContexto`; read by the list query and the permission lookup.
    ''' </summary>
    Dim bd As gestioncacoaEntities

    WithEvents ApLineas As ApLineas

    Public ReadOnly Property Titulo As String Implements IApLineas.Titulo
        Get
            Return "Cuentas De Correo"
        End Get
    End Property

    ''' <summary>
    ''' Loads all rows ordered by address into one list, handed both back through the `ByRef`
    ''' argument and to the grid so both see the same objects; on error only a message box appears
    ''' and `DataContext` is left unchanged.
    ''' </summary>
    Sub EstableceDataContext(ByRef DataContext As Object, Optional ByVal BackGround As Boolean = False) Implements IApLineas.EstableceDataContext
        Try
            Dim lista As List(Of cuentascorreo) = (From c In bd.cuentascorreo
                                           Order By c.CuentaCorreo).ToList
            DataContext = lista

            gc.ItemsSource = lista
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApLineas.NombreTablaBase
        Get
            Return "cuentascorreo"
        End Get
    End Property

    Sub Nuevo() Implements IApLineas.Nuevo
        ' `OtrosParametros` becomes the editor's constructor argument; unlike `Enlazar`, no
        ' `idCuenta` follows in the `AbrirUcCL` call.
        Dim uc = New ucCuentaCorreo(ApLineas.OtrosParametros)
        ' The cast requires the hosting window to be a `dxwInicio`, whose `grupodoc` receives the
        ' editor.
        Dim w As dxwInicio = Window.GetWindow(Me)
        ApCabLin.AbrirUcCL(uc, w.grupodoc, , ApLineas.dcfg, ApLineas.dcn, , ApLineas.dsc, ApLineas.OtrosParametros)
    End Sub

    Sub EstableceApLin(ApLin As ApLineas) Implements IApLineas.EstableceApLin
        ApLineas = ApLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApLineas.ObtieneContexto
        bd = NuevaConexion()
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApLineas.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", idusuario)
    End Function

    Public Function ObtieneRejilla() As tsGridControl Implements IApLineas.ObtieneRejilla
        Return gc
    End Function

    Public Function ObtieneCampoIndice() As String Implements IApLineas.ObtieneCampoIndice
        Return "idCuenta"
    End Function

    Private Sub ApLineas_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles ApLineas.Enlazar
        ' Late-bound read of the focused row's key; with no current item this throws.
        Dim idCuenta As Integer = gc.CurrentItem.idCuenta

        Dim uc = New ucCuentaCorreo(ApLineas.OtrosParametros)
        Dim w As dxwInicio = Window.GetWindow(Me)
        ' Same call as `Nuevo`, plus the row's id as the final argument, identifying which account
        ' the editor works on.
        ApCabLin.AbrirUcCL(uc, w.grupodoc, , ApLineas.dcfg, ApLineas.dcn, , ApLineas.dsc, ApLineas.OtrosParametros, idCuenta)
    End Sub
End Class
