' Stand-in for the outside framework tsWPF: the contracts of the screens its hosts run.
' IApCabLin screens are run by ApCabLin (one record), IApLineas screens by ApLineas (a list).
Imports System.Data.Objects

Namespace tsWPF

    Public Interface IApCabLin
        ReadOnly Property Titulo As String
        ReadOnly Property CampoIndice As String
        ReadOnly Property NombreTablaBase As String
        Sub EstableceApCabLin(ApCabLin As ApCabLin)
        Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext
        Function ObtienePermisos() As Permisos
        Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object
        Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False)
        Function ObtieneTituloPestaña() As String
    End Interface

    Public Interface IApLineas
        ReadOnly Property Titulo As String
        ReadOnly Property NombreTablaBase As String
        Sub EstableceApLin(ApLin As ApLineas)
        Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As ObjectContext
        Function ObtienePermisos() As Permisos
        Sub EstableceDataContext(ByRef DataContext As Object, Optional BackGround As Boolean = False)
        Sub Nuevo()
        Function ObtieneCampoIndice() As String
        Function ObtieneRejilla() As tsGridControl
    End Interface

End Namespace
