' Edits one signer record inside a generic tsWPF.ApCabLin editing host and lists the outgoing
' registry entries that signer validated. The host passes itself in through EstableceApCabLin and
' creates the entity context through ObtieneContexto. It then loads or creates the record through
' ObtieneDataContext, and EstableceOrigenDatosAuxiliares fills the combo lists from the host's
' DataContext. That order matters because bd and apCL are used by almost every other member. The
' two date pickers re-filter the entries grid through EstableceRS, and the host's Enlazar event
' either shows an entry's document or opens the entry in a new tab.
Imports System.Data.Entity

Public Class ucFirmanteRegistro
    Implements tsWPF.IApCabLin

    ''' <summary>
    ''' Assigned only in ObtieneContexto, so every query here fails with Nothing until the host has
    ''' called it.
    ''' </summary>
    Dim bd As bdBELTERIA.gestioncacoaEntities
    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to the host's events once EstableceApCabLin
    ''' assigns it.
    ''' </summary>
    Private WithEvents apCL As tsWPF.ApCabLin

#Region "Interface IApCabLin"
    ReadOnly Property Titulo As String Implements tsWPF.IApCabLin.Titulo
        Get
            Return "Firmante"
        End Get
    End Property
    ReadOnly Property CampoIndice As String Implements tsWPF.IApCabLin.CampoIndice
        Get
            Return "idFirmante"
        End Get
    End Property
    ReadOnly Property NombreTablaBase As String Implements tsWPF.IApCabLin.NombreTablaBase
        Get
            Return "firmantesregistro"
        End Get
    End Property


    Sub EstableceOrigenDatosAuxiliares(Optional Background As Boolean = False) Implements tsWPF.IApCabLin.EstableceOrigenDatosAuxiliares

        Dim FirmanteRegistro As bdBELTERIA.firmantesregistro

        FirmanteRegistro = apCL.DataContext

        cbCuentaCorreo.ItemsSource = bd.cuentascorreo.OrderBy(Function(X) X.Codigo).ToList
        ' Lists people without a FechaBaja plus the record's own person, so a signer whose person
        ' has left still shows that person in the combo.
        cbPersona.ItemsSource = bd.personas.Where(Function(x) x.FechaBaja.HasValue = False OrElse x.idPersona = FirmanteRegistro.idPersona).ToList


    End Sub

    Sub EstableceApCabLin(ApCabLin As tsWPF.ApCabLin) Implements tsWPF.IApCabLin.EstableceApCabLin
        Me.apCL = ApCabLin
    End Sub
    Function ObtieneContexto(dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements tsWPF.IApCabLin.ObtieneContexto
        bd = bdBELTERIA.Utilidades.NuevaConexion
        Return bd
    End Function

    ''' <summary>
    ''' A Nothing key builds a blank record; otherwise the key goes through CInt and the first
    ''' matching row is taken, e.g. "15" becomes 15 and loads signer 15. Errors outside the
    ''' background case are shown in a message box, and whatever record was built is returned.
    ''' </summary>
    Function ObtieneDataContext(ValorCampoIndice As Object, Optional Background As Boolean = False) As Object Implements tsWPF.IApCabLin.ObtieneDataContext


        Dim FirmanteRegistro As bdBELTERIA.firmantesregistro = Nothing

        Try
            If ValorCampoIndice Is Nothing Then
                FirmanteRegistro = New bdBELTERIA.firmantesregistro
                ' A new record carries id 0, and that is the id EstableceRS filters the entries
                ' grid on.
                FirmanteRegistro.idFirmante = 0
            Else
                Try
                    Dim idFirmante As Integer = CInt(ValorCampoIndice)
                    FirmanteRegistro = (From r In bd.firmantesregistro
                                         Where r.idFirmante = idFirmante).First

                Catch ex As Exception
                    ' A missing or non-numeric id is reported; in background loads the tab is
                    ' removed instead and FirmanteRegistro stays Nothing.
                    If Background Then
                        Comun.dwi.grupodoc.Items.Remove(apCL.DocPanel)
                    Else
                        Throw
                    End If
                End Try

            End If

            EstableceRS(FirmanteRegistro)

            ' Setting DataContext is what lets the date-picker handlers find the record later.
            Me.DataContext = FirmanteRegistro
            Return FirmanteRegistro

        Catch ex As Exception
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message + vbCrLf + vbCrLf + ex.StackTrace,
                                                  "Error en EstableceDataContext")
            Return FirmanteRegistro
        End Try


    End Function


    Private Sub EstableceRS(Fir As bdBELTERIA.firmantesregistro)

        Dim qrs As IQueryable(Of bdBELTERIA.registrosalida)


        ' Reaches the entries through the validators table, ordered by creation date; the date
        ' filters below are composed onto this IQueryable, so all of it runs as one query at
        ' ToList.
        qrs = (From x In bd.validadoresregistrosalida
               Where x.idFirmante = Fir.idFirmante
               Select x.registrosalida).OrderBy(Function(x) x.FechaCreacion)

        If deFechaInicioSalida.EditValue IsNot Nothing Then
            Dim FechaInicio As Date = CDate(deFechaInicioSalida.EditValue)
            ' The start day is inclusive: a start of 10 March keeps entries created at 00:00 that
            ' day.
            qrs = From x In qrs
                  Where x.FechaCreacion >= FechaInicio
                  Order By x.FechaCreacion

        End If

        If deFechaFinalSalida.EditValue IsNot Nothing Then
            ' The picker gives the final day at 00:00: the bound is the next day, so that day is included.
            Dim FechaFinal As Date = CDate(deFechaFinalSalida.EditValue).AddDays(1)
            ' With a final day of 10 March the bound is 11 March 00:00, so an entry at 23:59 on
            ' the 10th passes and one at 00:00 on the 11th does not.
            qrs = From x In qrs
                  Where x.FechaCreacion < FechaFinal
                  Order By x.FechaCreacion
        End If

        ' The grid gets a materialized list, so it only reflects new data when EstableceRS runs
        ' again.
        gcRegistrosSalida.ItemsSource = qrs.ToList



    End Sub

    Function ObtieneTituloPestaña() As String Implements tsWPF.IApCabLin.ObtieneTituloPestaña

        Dim FirmanteRegistro As bdBELTERIA.firmantesregistro = apCL.DataContext

        ' The tab shows the numeric id, so a new record's tab reads "0".
        Return FirmanteRegistro.idFirmante.ToString

    End Function

    Function ObtienePermisos() As tsWPF.Permisos Implements tsWPF.IApCabLin.ObtienePermisos
        Dim Permisos As tsWPF.Permisos

        Permisos = Comun.ObtienePermisos(bd, "AP.ADMINISTRATIVOS", bdBELTERIA.Utilidades.idusuario)

        ' Deletion is switched off whatever the "AP.ADMINISTRATIVOS" permissions grant.
        Permisos.Eliminar = False

        Return Permisos

    End Function

    Private Sub apCL_AntesEliminar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesEliminar

    End Sub

    Private Sub apCL_AntesGuardar(sender As Object, e As DevExpress.Xpf.Bars.ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As Hashtable) Handles apCL.AntesGuardar

    End Sub

    Private Sub apCL_Enlazar(Celda As DevExpress.Xpf.Grid.EditGridCellData, Defecto As Boolean) Handles apCL.Enlazar

        Dim nombreGrid As String
        Dim nombreColumna As String

        ' Names are lower-cased so the Select Case matches regardless of casing in the XAML.
        nombreGrid = Celda.View.DataControl.Name.ToLower
        nombreColumna = Celda.Column.FieldName.ToLower

        Select Case nombreGrid
            Case "gcregistrossalida"
                Select Case nombreColumna
                    Case "verdocumento"
                        Dim rs As bdBELTERIA.registrosalida

                        ' Uses the grid's current row rather than the cell's own data.
                        rs = gcRegistrosSalida.CurrentItem
                        ucRegistroSalida.VisualizaDocumento(bd, rs)


                    Case Else
                        Dim rs As bdBELTERIA.registrosalida

                        rs = gcRegistrosSalida.CurrentItem
                        Dim ucCL As New ucRegistroSalida
                        Dim Inicio As dxwInicio

                        ' The cast requires the hosting window to be a dxwInicio, whose grupodoc
                        ' receives the new tab.
                        Inicio = Window.GetWindow(Me)

                        ' Opens the entry in its own ucRegistroSalida tab keyed by
                        ' idRegistroSalida, reusing the host's connection and configuration
                        ' objects.
                        Comun.AbrirUcCL(ucCL, Inicio.grupodoc, Nothing, apCL.dcfg, apCL.dcn, Nothing, apCL.dsc, apCL.OtrosParametros, rs.idRegistroSalida, True)

                End Select

        End Select

    End Sub

#End Region

    Private Sub ucEntidad_ValidarControl(sender As Object, e As DevExpress.Xpf.Editors.ValidationEventArgs, ByRef ev As tsWPF.ErrorValidacion, ByRef ValorOriginalCambiado As Object) Handles apCL.ValidarControl
        Dim ps As tsWPF.PropiedadesTS

        Try
            ' Late-bound lookup: if the sender's parent has no propiedadests, the error is shown
            ' and the value is marked invalid; otherwise validation is left unchanged.
            ps = sender.parent.propiedadests
        Catch ex As Exception
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
            e.IsValid = False
        End Try
    End Sub

    Private Sub deFechaFinalSalida_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles deFechaFinalSalida.EditValueChanged
        Dim FirmanteRegistro As bdBELTERIA.firmantesregistro = TryCast(DataContext, bdBELTERIA.firmantesregistro)
        ' Changing either date re-runs the date filters on the list of the signer in hand, saved
        ' or new.
        If FirmanteRegistro IsNot Nothing Then EstableceRS(FirmanteRegistro)

    End Sub

    Private Sub deFechaInicioSalida_EditValueChanged(sender As Object, e As DevExpress.Xpf.Editors.EditValueChangedEventArgs) Handles deFechaInicioSalida.EditValueChanged
        ' Before a record is loaded DataContext is not a signer, so TryCast gives Nothing and the
        ' change is ignored.
        Dim FirmanteRegistro As bdBELTERIA.firmantesregistro = TryCast(DataContext, bdBELTERIA.firmantesregistro)
        If FirmanteRegistro IsNot Nothing Then EstableceRS(FirmanteRegistro)

    End Sub


End Class
