' Provides the editing form for a single mail account record (`cuentascorreo`) inside the
' `ApCabLin` header/detail host. The host hands itself over through `EstableceApCabLin`. It then
' gets the data context from `ObtieneContexto` and asks `ObtieneDataContext` for either an
' existing row or a new blank one. `ObtienePermisos`, `AntesGuardar` and `ObtieneDataContext` all
' query `bd`, so `ObtieneContexto` has to run before them. Before saving a new record, the form
' rejects an address that already exists in the table.
Imports System.Data.Objects
Imports bdBELTERIA.Utilidades
Imports bdBELTERIA
Imports tsWPF
Imports tsl5.Extensiones.StringExtensions

Public Class ucCuentaCorreo
    Implements tsWPF.IApCabLin
    ''' <summary>
    ''' Created only by `ObtieneContexto`; until then it is Nothing, and the permission lookup, the
    ''' duplicate check and the row load would fail.
    ''' </summary>
    Dim bd As gestioncacoaEntities
    ''' <summary>
    ''' Declared `WithEvents` so the `AntesGuardar` and `Cargado` handlers attach; its `DataContext`
    ''' holds the `cuentascorreo` being edited.
    ''' </summary>
    WithEvents apCL As ApCabLin
    Dim _CuentaCorreo As String
    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Cuenta De Correo"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idCuenta"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "cuentascorreo"
        End Get
    End Property

    Public Sub New(ByVal CuentaCorreo As String)
        InitializeComponent()
        _CuentaCorreo = CuentaCorreo
    End Sub

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext Implements IApCabLin.ObtieneContexto
        bd = NuevaConexion()
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", idusuario)
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        ' Assumes the `DataContext` is already a `cuentascorreo`; any other object makes this
        ' assignment throw.
        Dim cuenta As cuentascorreo = apCL.DataContext
        Return cuenta.CuentaCorreo
    End Function

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Dim cuenta As cuentascorreo = apCL.DataContext
        ' A blank or Nothing address skips the check entirely, since `NothingAVacio` makes Nothing
        ' compare equal to the empty string.
        If cuenta.CuentaCorreo.NothingAVacio <> "" Then
            ' The check runs only in the two new-record states, so editing an existing row never
            ' triggers this query.
            If (apCL.Estado = EstadosCablin.NuevoCabPreDefinido OrElse
                apCL.Estado = EstadosCablin.NuevoExplorador) AndAlso bd.cuentascorreo.Any(Function(x) x.CuentaCorreo = cuenta.CuentaCorreo) Then
                Cancelar = True
                ' Any messages passed in are replaced by a fresh table holding just this entry.
                MensajesError = New Hashtable
                MensajesError.Add("1", "Ya existe esa cuenta de correo")
            End If
        End If
    End Sub

    Private Sub apCL_Cargado() Handles apCL.Cargado

    End Sub
    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
    End Sub
    ''' <summary>
    ''' Nothing means a new record: an unsaved `cuentascorreo` with `idCuenta` 0; any other value is
    ''' treated as an existing row's key.
    ''' </summary>
    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim cuenta As cuentascorreo = Nothing
        Try
            If ValorCampoIndice Is Nothing Then
                cuenta = New cuentascorreo() With {.idCuenta = 0}
            Else
                Try
                    ' Implicit conversion to Integer, so a value that cannot convert throws here
                    ' and takes the same path as a missing row.
                    Dim id As Integer = ValorCampoIndice
                    ' First throws when no row has this id. In background loads the catch then
                    ' removes the tab's panel and returns Nothing; otherwise the error is reported.
                    cuenta = (From r In bd.cuentascorreo Where r.idCuenta = id).First
                Catch ex As Exception
                    If BackGround Then
                        Comun.dwi.grupodoc.Items.Remove(apCL.DocPanel)
                    Else
                        ' The rethrow lands in the outer catch below, which shows it and returns
                        ' Nothing because `cuenta` was never assigned.
                        Throw
                    End If
                End Try
            End If
            Return cuenta
        Catch ex As Exception
            ' Shows message and stack trace, then returns whatever `cuenta` holds, so callers must
            ' expect Nothing.
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message + vbCrLf + vbCrLf + ex.StackTrace, "Error en EstableceDataContext")
            Return cuenta
        End Try
    End Function

End Class
