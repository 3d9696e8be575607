' A WPF control edits one record of the organos table inside the ApCabLin header/lines framework,
' and lists the registrosalida entries linked to that record. ObtieneContexto creates the data
' context `bd`, which the permission, lookup, loading and filtering methods all query, so it must
' run before them. ObtieneDataContext loads or creates the record and fills the entries grid
' through EstableceRS. The two date pickers rerun that filter, and opening a grid cell either
' shows an entry's document or opens the entry in its own control.
Imports System.Data.Objects.DataClasses
Imports System.Data.Objects
Imports System.Data.Objects.SqlClient
Imports tsl5
Imports tsl5.Extensiones
Imports Microsoft
Imports tsWPF
Imports System.Windows
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors
Imports DevExpress.Data.Filtering
Imports DevExpress.Xpf.RichEdit
Imports Microsoft.Win32
Imports System.Data.Common
Imports System.Printing
Imports DevExpress.XtraPrinting
Imports Sellador

Public Class ucOrgano
    Implements IApCabLin

    ''' <summary>
    ''' Assigned only in ObtieneContexto; until then it is Nothing and every query in this class
    ''' would fail.
    ''' </summary>
    Dim bd As bdBELTERIA.gestioncacoaEntities

    WithEvents apCL As ApCabLin

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo
        Get
            Return "Órgano"
        End Get
    End Property

    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return "idOrgano"
        End Get
    End Property

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "organos"
        End Get
    End Property

    Dim _TipoEntidad As String

    Public Sub New(TipoEntidad As String)
        InitializeComponent()
        _TipoEntidad = TipoEntidad
    End Sub

#Region "Interface"

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public Function ObtieneContexto(dcn As Datos.DatosConexionCliente) As Objects.ObjectContext Implements IApCabLin.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion()
        Return bd
    End Function

    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos
        ' Permissions come from the "AP.ADMINISTRATIVOS" entry for the current user, and deletion
        ' is then switched off whatever that entry allows.
        ObtienePermisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", bdBELTERIA.Utilidades.idusuario)
        ObtienePermisos.Eliminar = False
    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña
        Dim org As bdBELTERIA.organos
        ' The framework's DataContext is cast to organos, so it must hold such a record here.
        org = apCL.DataContext
        Return org.Nombre
    End Function

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar
        Dim org As bdBELTERIA.organos
        Dim bExiste As Boolean
        org = apCL.DataContext
        ' An empty or Nothing name skips the duplicate check entirely.
        If org.Nombre.NothingAVacio <> "" Then
            ' Only records in the Nuevo state are blocked: creating a second "X" when "X" exists
            ' cancels the save, but renaming an existing record to "X" does not.
            bExiste = apCL.Estado = EstadosCablin.Nuevo And bd.organos.Any(Function(x) x.Nombre = org.Nombre)
            If bExiste Then
                Cancelar = True
                MensajesError = New Hashtable
                ' The message shows the name as stored in the database, under key "1".
                MensajesError.Add("1", "Ya existe una órgano con ese mismo nombre (" & bd.organos.First(Function(x) x.Nombre = org.Nombre).Nombre & ")")
            End If
        End If
    End Sub

    Private Sub apCL_Cargado() Handles apCL.Cargado
    End Sub

    Private Sub apCL_Enlazar(Celda As EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar
        ' Grid and column names are compared in lower case, and only the gcRegistrosSalida grid is
        ' handled.
        Select Case Celda.View.DataControl.Name.ToLower
            Case "gcregistrossalida"
                Select Case Celda.Column.FieldName.ToLower
                    Case "verdocumento"

                        Dim rs As bdBELTERIA.registrosalida
                        rs = gcRegistrosSalida.CurrentItem
                        ' The "verdocumento" column shows the document of the selected entry
                        ' instead of opening it.
                        ucRegistroSalida.VisualizaDocumento(bd, rs)

                    Case Else
                        Dim rs As bdBELTERIA.registrosalida
                        rs = gcRegistrosSalida.CurrentItem
                        Dim uc As New ucRegistroSalida
                        ' The host window is cast to dxwInicio, because its grupodoc is where the
                        ' new control is opened.
                        Dim dxw As dxwInicio = Window.GetWindow(Me)
                        ' Any other column opens the selected entry in a new ucRegistroSalida,
                        ' identified by its idRegistroSalida and reusing this control's connection
                        ' and configuration.
                        Comun.AbrirUcCL(uc, dxw.grupodoc, Nothing, apCL.dcfg, apCL.dcn, 0, apCL.dsc, apCL.OtrosParametros, rs.idRegistroSalida, True)
                End Select
        End Select
    End Sub

    Public Sub EstableceOrigenDatosAuxiliares(Optional BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares
        ' Mail accounts are offered sorted by Codigo.
        cbCuentaCorreo.ItemsSource = bd.cuentascorreo.OrderBy(Function(X) X.Codigo).ToList
    End Sub

    Public Function ObtieneDataContext(ValorCampoIndice As Object, Optional BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext
        Dim org As bdBELTERIA.organos = Nothing
        Try
            If ValorCampoIndice Is Nothing Then
                org = New bdBELTERIA.organos
                ' With no index value, a new record with id 0 is created instead of being loaded.
                org.idOrgano = 0
            Else
                Dim id As Integer = ValorCampoIndice
                ' First throws when no record has this id; the Catch then shows the error and
                ' returns Nothing, since org was never assigned.
                org = (From a In bd.organos
                       Select a
                       Where a.idOrgano = id).First
            End If
            EstableceRS(org)
            Return org
        Catch ex As Exception
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message & vbCrLf & vbCrLf & ex.StackTrace, "Error en EstableceDataContext")
            Return org
        End Try


    End Function
#End Region

    Private Sub EstableceRS(org As bdBELTERIA.organos)

        ' The query is only composed here; each optional date filter narrows it, and nothing
        ' reaches the database until ToList.
        Dim rs = From x In bd.registrosalida
                 Where x.idOrgano = org.idOrgano
                 Order By x.FechaCreacion

        If deFechaInicioSalida.EditValue IsNot Nothing Then
            ' The start bound is inclusive from 00:00 of the chosen day.
            Dim fechaInicio As Date = deFechaInicioSalida.EditValue
            rs = From x In rs
                 Where x.FechaCreacion >= fechaInicio
                 Order By x.FechaCreacion
        End If
        If deFechaFinalSalida.EditValue IsNot Nothing Then
            ' The picker gives the final day at 00:00: the bound is the next day, exclusive, so
            ' the whole final day is included.
            Dim fechaFinal As Date = CDate(deFechaFinalSalida.EditValue).AddDays(1)
            rs = From x In rs
                 Where x.FechaCreacion < fechaFinal
                 Order By x.FechaCreacion
        End If

        ' The filtered entries are read now and handed to the grid as a list.
        gcRegistrosSalida.ItemsSource = rs.ToList

    End Sub

    Private Sub deFechaFinalSalida_EditValueChanged(sender As Object, e As EditValueChangedEventArgs) Handles deFechaFinalSalida.EditValueChanged
        ' Either picker change reloads the grid for the record currently bound to this control.
        EstableceRS(DataContext)
    End Sub

    Private Sub deFechaInicioSalida_EditValueChanged(sender As Object, e As EditValueChangedEventArgs) Handles deFechaInicioSalida.EditValueChanged
        EstableceRS(DataContext)
    End Sub
End Class
