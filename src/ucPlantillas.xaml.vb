' Maintains the PLANTILLAS table inside the ApCabLin host. The grid lists the templates whose
' group the user may print, and each row opens an editor chosen by its group's code. The host has
' to call ObtieneContexto first, because it creates the context bd that the instance methods query
' and save through. Rich text groups open a tsWPF.dxwEditor with Guardar as its save delegate,
' which writes into the ficheros row of PlantillaActual. Other groups load an XtraReport into a
' designer in a docked panel, which saves through the shared GuardarWPF and its own context. Rows
' added in the grid reach bd through bplas_ListChanged, and tvPlantillas_ValidateRow saves each
' valid row.
Imports bdBELTERIA
Imports bdBELTERIA.Utilidades
Imports tsWPF
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid
Imports System.IO
Imports System.Data.Objects
Imports System.Text
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml
Imports DevExpress.XtraRichEdit
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.RichEdit
Imports DevExpress.Xpf.Docking
Imports tsWPF.IRS

Public Class ucPlantillas
    Implements IApCabLin

    ''' <summary>
    ''' Context shared by every instance method. EditarPlantilla replaces it with a new connection
    ''' before editing a saved template, so whatever was loaded before belongs to the old context.
    ''' </summary>
    Dim bd As gestioncacoaEntities

    ''' <summary>
    ''' Returns an empty index field, and ObtieneDataContext ignores the ValorCampoIndice it
    ''' receives, so the screen always loads every template the user may see.
    ''' </summary>
    Public ReadOnly Property CampoIndice As String Implements IApCabLin.CampoIndice
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Host set by EstableceApCabLin. WithEvents lets apCL_Cargado and apCL_AntesGuardar receive
    ''' its events, and the instance methods use it to save, set the state and record validation
    ''' errors.
    ''' </summary>
    Private WithEvents apCL As ApCabLin

    Public Sub EstableceApCabLin(ApCabLin As ApCabLin) Implements IApCabLin.EstableceApCabLin
        apCL = ApCabLin
    End Sub

    Public ReadOnly Property NombreTablaBase As String Implements IApCabLin.NombreTablaBase
        Get
            Return "PLANTILLAS"
        End Get
    End Property

    ''' <summary>
    ''' The dcn argument is not used. The context always comes from NuevaConexion, and it is kept in
    ''' bd before being returned to the host.
    ''' </summary>
    Public Function ObtieneContexto(ByVal dcn As tsl5.Datos.DatosConexionCliente) As System.Data.Objects.ObjectContext Implements IApCabLin.ObtieneContexto

        ' Al empezar se crea la conexión con la BD que se va a utilizar a lo largo de la pantalla
        ' Ojo el proyecto se debe llamar GestionBELTERIA para que la conexión se realice correctamente

        bd = NuevaConexion(False, False, "", Nothing)
        Return bd

    End Function

    ''' <summary>
    ''' Reads bd, so it only works after ObtieneContexto has set the context.
    ''' </summary>
    Public Function ObtienePermisos() As Permisos Implements IApCabLin.ObtienePermisos

        ' En este caso solo se admite el ROL de Administradores

        Return Comun.ObtienePermisos(bd, "AP.ADMINISTRADORES", idusuario)

    End Function

    Public Function ObtieneTituloPestaña() As String Implements IApCabLin.ObtieneTituloPestaña

        ' Titulo de la pestaña en la ventana.

        Return "Plantillas"

    End Function

    Public ReadOnly Property Titulo As String Implements IApCabLin.Titulo

        Get
            ' Titulo sobre el control
            Return "Plantillas"
        End Get

    End Property

    ''' <summary>
    ''' Nothing is checked before the host saves. Duplicate names and codes are caught row by row in
    ''' tvPlantillas_ValidateRow.
    ''' </summary>
    Private Sub apCL_AntesGuardar(sender As Object, e As ItemClickEventArgs, ByRef Cancelar As Boolean, ByRef MensajesError As System.Collections.Hashtable) Handles apCL.AntesGuardar


    End Sub

    ' VARIABLES PRIVADAS
    Private PlantillaActual As plantillas
    Private mdiController As DevExpress.XtraReports.UserDesigner.XRDesignMdiController

    ''' <summary>
    ''' Runs when the host has loaded. It changes the toolbar and columns and adds the copy entry to
    ''' the grid's context menu.
    ''' </summary>
    Private Sub apCL_Cargado() Handles apCL.Cargado


        ' Oculta de Cabeceras los elementos que no se usan en esta pantalla.

        apCL.ContenedorCL.btNuevo.IsVisible = False
        ' The state indicator and the save button are hidden because saving happens on row
        ' validation and from the editors' callbacks.
        apCL.ContenedorCL.siEstado.IsVisible = False
        apCL.ContenedorCL.btGuardar.IsVisible = False

        ' Mostramos la grid Plantillas permiso solo si es administrador

        If bd.usuarios.First(Function(x) x.idUsuario = dsc.idUsuario).gruposusuarios.Descripcion.ToLower = "administradores" Then
            gcPermiso.Visible = True
            gcCodigo.Visible = True
            ' Setting VisibleIndex to the column count moves the edit button column to the last
            ' position, after the two columns just shown.
            gcEditar.VisibleIndex = gc.Columns.Count
        End If

        ' Añade al menú contextual del grid una opción para copiar plantillas

        Dim mi = New MenuItem()
        mi.Header = "Copiar Plantilla"
        ' CopiarPlantilla works on gc.CurrentItem, so it copies the row under focus.
        AddHandler mi.Click, AddressOf CopiarPlantilla
        Me.gc.ContextMenu.Items.Add(mi)

    End Sub

    ''' <summary>
    ''' Gives a new row the value False for Oculta and TipoListado so that both fields start with a
    ''' value.
    ''' </summary>
    Private Sub tvPlantillas_InitNewRow(sender As Object, e As DevExpress.Xpf.Grid.InitNewRowEventArgs)

        ' Cuando se añade fila a la Grid, le pone algunos valores por defecto

        gc.SetCellValue(e.RowHandle, "Oculta", False)
        gc.SetCellValue(e.RowHandle, "TipoListado", False)

    End Sub

    Private Sub gc_AntesEliminar(ByVal gc As tsGridControl, ByRef Cancelar As Boolean) Handles gc.AntesEliminar

    End Sub

    ''' <summary>
    ''' Handler for the edit button in the grid's last column. It commits the row being edited and
    ''' then opens its editor.
    ''' </summary>
    Private Sub btEditar_Click(sender As Object, e As RoutedEventArgs)

        ' En el gridcontrol en la ultima columna hay un boton para abrir las plantillas para editar

        Dim pl As plantillas

        ' On the new item row, the row object is read through NewItemRowHandle before the edit is
        ' committed. Otherwise the edit is committed first and the focused row is read afterwards.
        If gc.View.FocusedRowHandle = DataControlBase.NewItemRowHandle Then
            pl = gc.GetRow(DataControlBase.NewItemRowHandle)
            gc.View.CommitEditing(True, False)
        Else
            gc.View.CommitEditing(True, False)
            pl = gc.GetFocusedRow
        End If
        ' EditarPlantilla picks its editor from pl.enumeraciones.Codigo, so a row without a group
        ' is stopped here with a message.
        If pl.idGrupo.HasValue Then
            EditarPlantilla(pl)
        Else
            DXMessageBox.Show("La columna Grupo de plantilla es obligatoria", "Atención", MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor for one template, chosen by its group code. PlantillaActual is set first,
    ''' because the Guardar callback saves into that object.
    ''' </summary>
    Private Sub EditarPlantilla(ByVal pl As plantillas)

        Dim ov As plantillas
        ov = pl
        Try
            ' cargamos la plantilla ( si no se crea desde fuera )
            If ov.idPlantilla > 0 Then
                bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
                ' The grid's rows are reloaded into the new context, which later edits and deletes save.
                ObtieneDataContext(Nothing)
                ' Only after the grid has been reloaded is ov taken from the new context, so the
                ' edited template and the grid rows share one context.
                ov = bd.plantillas.First(Function(X) X.idPlantilla = ov.idPlantilla)
            End If
            PlantillaActual = ov

            ' menos en Office Open XML (26/07/2023)
            Select Case ov.enumeraciones.Codigo

                Case "GRUPLA.DOCX", "GRUPLA.CERTIFICADOS"
                    ' DOCX and CERTIFICADOS open in Office Open XML and ODT opens in OpenDocument.
                    ' The same format is passed for both reading and writing. A file is only
                    ' loaded when idFichero has a value and the stored bytes are not Nothing;
                    ' otherwise the editor opens with Nothing.
                    Dim xtrest As tsWPF.dxwEditor
                    If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                        xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), DocumentFormat.OpenXml, DocumentFormat.OpenXml, AddressOf Guardar, Nothing, False)
                    Else
                        xtrest = New tsWPF.dxwEditor(Nothing, DocumentFormat.OpenXml, DocumentFormat.OpenXml, AddressOf Guardar, Nothing, False)
                    End If
                    xtrest.ShowDialog()

                Case "GRUPLA.ODT"
                    Dim xtrest As tsWPF.dxwEditor
                    If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                        xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), DocumentFormat.OpenDocument, DocumentFormat.OpenDocument, AddressOf Guardar, Nothing, False)
                    Else
                        xtrest = New tsWPF.dxwEditor(Nothing, DocumentFormat.OpenDocument, DocumentFormat.OpenDocument, AddressOf Guardar, Nothing, False)
                    End If
                    xtrest.ShowDialog()

                Case "GRUPLA.ACUSERECIBO"
                    Dim xtrest As tsWPF.dxwEditor
                    If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                        ' The acknowledgement and certificate groups use the other constructor,
                        ' which also takes a loader that sets the mail merge source for the
                        ' RichEditControl.
                        xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeAcuseRecibo, False)
                    Else
                        xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeAcuseRecibo, False)
                    End If
                    xtrest.ShowDialog()

                Case "GRUPLA.ACUSERECIBODESCARGA"
                    Dim xtrest As tsWPF.dxwEditor
                    If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                        xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeAcuseReciboDescarga, False)
                    Else
                        xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeAcuseReciboDescarga, False)
                    End If
                    xtrest.ShowDialog()

                Case "GRUPLA.JUSTIFICANTENODESCARGA"

                    Dim xtrest As tsWPF.dxwEditor
                    If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                        xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeJustificanteNoDescarga, False)
                    Else
                        xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeJustificanteNoDescarga, False)
                    End If
                    xtrest.ShowDialog()


                Case "GRUPLA.COSTESPRODUCCION"

                    ' Inside GRUPLA.COSTESPRODUCCION the template Codigo chooses the mail merge
                    ' loader. A code other than the four listed opens no editor.
                    If ov.Codigo = "PL.COSTESPRODUCCION" Then

                        Dim xtrest As tsWPF.dxwEditor
                        If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                            xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeCostesProduccion, False)
                        Else
                            xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeCostesProduccion, False)
                        End If
                        xtrest.ShowDialog()
                    ElseIf ov.Codigo = "PL.COSTESPRODUCCIONSIMP" Then

                        Dim xtrest As tsWPF.dxwEditor
                        If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                            xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeCostesProduccionSimplificado, False)
                        Else
                            xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeCostesProduccionSimplificado, False)
                        End If
                        xtrest.ShowDialog()

                    ElseIf ov.Codigo = "PL.URBAND" Then

                        Dim xtrest As tsWPF.dxwEditor
                        If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                            xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeURBAND, False)
                        Else
                            xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeURBAND, False)
                        End If
                        xtrest.ShowDialog()

                    ElseIf ov.Codigo = "PL.URBANDSIMP" Then

                        Dim xtrest As tsWPF.dxwEditor
                        If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then
                            xtrest = New tsWPF.dxwEditor(New MemoryStream(ov.ficheros.Fichero), AddressOf Guardar, AddressOf CargarDatosMailMergeURBANDSimplificado, False)
                        Else
                            xtrest = New tsWPF.dxwEditor(Nothing, AddressOf Guardar, AddressOf CargarDatosMailMergeURBANDSimplificado, False)
                        End If
                        xtrest.ShowDialog()

                    End If


                Case Else

                    ' Los informes se cargan en un diseñador de informes que se abre en la misma ventana como un DocumentPanel 
                    ' y se añaden al Grupo de documentos DOCK

                    Dim xt = New DevExpress.XtraReports.UI.XtraReport

                    ' Errors while loading the report or building the panel are shown with their
                    ' own caption here. They do not reach the outer handler.
                    Try
                        ' En el campo Ficheros.Fichero está el informe serializado
                        If ov.idFichero.HasValue AndAlso (ov.ficheros.Fichero IsNot Nothing) Then

                            ' Fichero holds the report layout as UTF-8 text. It is written into a
                            ' new stream, which LoadLayout reads from its start.
                            Dim serialized As String = System.Text.Encoding.UTF8.GetString(ov.ficheros.Fichero)
                            ' Disposing the writer also closes the MemoryStream, so LoadLayout has
                            ' to finish inside the Using block.
                            Using sw As StreamWriter = New StreamWriter(New MemoryStream)
                                sw.Write(serialized)
                                sw.Flush()
                                sw.BaseStream.Position = 0
                                xt.LoadLayout(sw.BaseStream)
                            End Using

                        Else
                            ' With no stored file, the designer starts from an empty report.
                            xt = New DevExpress.XtraReports.UI.XtraReport
                        End If

                        ' Pending grid changes are saved through the host before the designer is
                        ' built. The designer reads ov.idPlantilla for GuardarWPF and for the
                        ' panel tag.
                        apCL.Guardar(Nothing, Nothing, True, False)

                        ' Creamos el diseñador de informes en un user control
                        Dim uINF As New tsWPF.ucDiseñadorInformes(xt, ov.idPlantilla, New tsWPF.IRS.Guardar(AddressOf GuardarWPF))

                        ' Buscamos el item asociado al informe y lo activamos si está creado o en caso contrario lo creamos y se abre en el Panel DOCK

                        Dim dp As DocumentPanel
                        With apCL.GrupoDocumentos
                            ' Each panel is tagged "Plantilla." plus the id, so template 15 gives
                            ' "Plantilla.15". If a panel with that tag is already open, it is
                            ' reused as it is.
                            If .Items.Where(Function(p) p.Tag = ("Plantilla." + ov.idPlantilla.ToString())).Count > 0 Then
                                dp = .Items.Where(Function(p) p.Tag = ("Plantilla." + ov.idPlantilla.ToString())).First
                            Else
                                dp = New DocumentPanel
                                dp.Caption = ov.Descripcion
                                dp.Content = uINF
                                ' ImmediatelyRemove takes the panel out of the group when it is
                                ' closed, so the next edit of that template builds a new panel.
                                dp.ClosingBehavior = DevExpress.Xpf.Docking.ClosingBehavior.ImmediatelyRemove
                                dp.Tag = "Plantilla." + ov.idPlantilla.ToString()
                                .Items.Add(dp)

                            End If
                            ' The panel is activated in both branches, whether it was found or
                            ' just added.
                            Comun.dwi.dm.DockController.Activate(dp)
                        End With
                    Catch ex As Exception
                        DXMessageBox.Show(ex.Message, "Error ucPlantillas.EditarPlantilla")
                    Finally
                    End Try


            End Select
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        End Try

    End Sub


    ''' <summary>
    ''' Each loader sets an empty list of one CombinacionCorrespondencia type as the mail merge
    ''' source. The editor gets the fields of that type without any records.
    ''' </summary>
    Private Sub CargarDatosMailMergeAcuseReciboDescarga(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaAcuseReciboDescarga)

    End Sub

    Private Sub CargarDatosMailMergeJustificanteNoDescarga(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaJustificanteNoDescarga)

    End Sub

    Private Sub CargarDatosMailMergeAcuseRecibo(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaAcuseRecibo)

    End Sub
    Private Sub CargarDatosMailMergeCostesProduccion(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaCostesProduccion) '' Al inicio es una colección vacia

    End Sub
    Private Sub CargarDatosMailMergeCostesProduccionSimplificado(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaCostesProduccionSimplificado) '' Al inicio es una colección vacia

    End Sub
    Private Sub CargarDatosMailMergeURBAND(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaURBAND) '' Al inicio es una colección vacia

    End Sub
    Private Sub CargarDatosMailMergeURBANDSimplificado(ByVal drte As DevExpress.Xpf.RichEdit.RichEditControl)

        ' Para los editores Rich Text se carga la Fuente para el Combinadore de correspondencia
        drte.Options.MailMerge.DataSource = New List(Of bdBELTERIA.CombinacionCorrespondencia.CombinacionCorrespondenciaURBANDSimp) '' Al inicio es una colección vacia

    End Sub


    ''' <summary>
    ''' There are no auxiliary data sources, so the host's call does nothing.
    ''' </summary>
    Public Sub EstableceOrigenDatosAuxiliares(Optional ByVal BackGround As Boolean = False) Implements IApCabLin.EstableceOrigenDatosAuxiliares

        ' En este caso no hay origenes de datos auxiliares

    End Sub

    ''' <summary>
    ''' Bound list behind the grid. Each call to ObtieneDataContext replaces it, and WithEvents
    ''' moves the ListChanged handler to the new list.
    ''' </summary>
    Private WithEvents bplas As System.ComponentModel.BindingList(Of plantillas)

    Public Function ObtieneDataContext(ByVal ValorCampoIndice As Object, Optional ByVal BackGround As Boolean = False) As Object Implements IApCabLin.ObtieneDataContext

        Try

            '' Carga de combos

            Dim eno As List(Of enumeraciones)
            ' Loads the enumerations of the GRUPLA and TGS-DEST groups; these fill the group combo
            ' after filtering.
            eno = bd.enumeraciones.Select(Function(e) e).Where(Function(e) e.gruposenumeraciones.Grupo = "GRUPLA" Or e.gruposenumeraciones.Grupo = "TGS-DEST").ToList

            '' Solo mostramos los grupos de plantillas sobre los que el usuario tiene Permiso de Administración
            Dim enoA = New List(Of enumeraciones)
            For Each ea As enumeraciones In eno
                ' A group is kept only if ObtienePermisos returns Impresion for that group's code
                ' and the host's user.
                If Comun.ObtienePermisos(bd, ea.Codigo, apCL.dsc.idUsuario).Impresion Then
                    enoA.Add(ea)
                End If
            Next
            cbGrupo.ItemsSource = enoA

            cbPermiso.ItemsSource = bd.permisos.ToList

            ' ToList brings every template into memory, and the filter then runs there. It keeps
            ' the templates that have a group and whose group code is among the permitted groups.
            Dim lp = bd.plantillas.ToList.Where(Function(p) p.idGrupo.HasValue AndAlso enoA.Any(Function(x) x.Codigo = p.enumeraciones.Codigo)).ToList
            gc.DataContext = bd
            ' Wrapping the list in a BindingList lets rows added in the grid fire ListChanged,
            ' which adds them to bd.
            bplas = New System.ComponentModel.BindingList(Of plantillas)(lp)
            gc.ItemsSource = bplas

            ' The host is put back into read state after each load.
            apCL.Estado = EstadosCablin.Lectura

            Return lp

        Catch ex As Exception
            ' Any error goes back to the host, which called the method.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Save delegate given to dxwEditor. It stores the editor's stream in the ficheros row of
    ''' PlantillaActual and saves it through bd.
    ''' </summary>
    Private Sub Guardar(ByVal ms As MemoryStream)

        ' para el mantenimiento de Plantillas
        apCL.Guardar(Nothing, Nothing, True, False)

        If Not PlantillaActual.idFichero.HasValue Then

            ' A template without a file gets a new ficheros row of type TIPFIC.PLANTILLA. First
            ' throws if that code is missing.
            PlantillaActual.ficheros = New ficheros With {.idTipo = bd.enumeraciones.First(Function(x) x.Codigo = "TIPFIC.PLANTILLA").idEnumeracion}

        End If

        Dim Extension As String
        ' The group code sets the file extension, and any group not listed gets ".repx".
        Select Case PlantillaActual.enumeraciones.Codigo

            Case "GRUPLA.ODT"
                Extension = ".odt"
            Case "GRUPLA.XHTML"
                Extension = ".xhtml"
            Case "GRUPLA.CERTIFICADOS", "GRUPLA.DOCX"
                Extension = ".docx"
            Case "GRUPLA.ACUSERECIBO"
                Extension = ".pdf"
            Case Else
                Extension = ".repx"

        End Select

        PlantillaActual.ficheros.Fichero = ms.ToArray()
        PlantillaActual.ficheros.FechaCreacion = Now
        PlantillaActual.ficheros.Descripcion = PlantillaActual.Descripcion
        ' The name is the template id plus the extension. Template 15 in GRUPLA.ODT is stored as
        ' "15.odt".
        PlantillaActual.ficheros.NombreFichero = PlantillaActual.idPlantilla.ToString() + Extension

        bd.SaveChanges()

    End Sub

    ' Permite copiar las plantillas de forma que solo hay que cambiar el código de la orden y el Fichero.

    Private Sub CopiarPlantilla(ByVal sender As System.Object, ByVal e As RoutedEventArgs)

        ' Copies the focused row into a new template with a unique description and code and a copy
        ' of its file, then reloads the grid.
        Try

            Dim pl = CType(gc.CurrentItem, plantillas)
            Dim pc As New plantillas
            Dim i = 1
            ' Tries "Copia 1 X", then "Copia 2 X", and so on, until no template has that
            ' description. If "Copia 1 Informe" exists, the copy becomes "Copia 2 Informe". Each
            ' try reloads the whole table.
            Do
                pc.Descripcion = "Copia " + i.ToString + " " + pl.Descripcion
                i = i + 1
            Loop While bd.plantillas.ToList.Any(Function(x) x.Descripcion = pc.Descripcion)

            ' A code is only generated when the source has one. For "PL.A" the loop tries
            ' "PL.A-1", then "PL.A-2", until the code is unused. Otherwise the copy has no code.
            If Not pl.Codigo Is Nothing Then
                i = 1
                Do
                    pc.Codigo = pl.Codigo + "-" + i.ToString
                    i = i + 1
                Loop While bd.plantillas.ToList.Any(Function(x) x.Codigo = pc.Codigo)
            End If
            pc.idGrupo = pl.idGrupo
            pc.Observaciones = pl.Observaciones
            pc.Oculta = pl.Oculta
            pc.TipoListado = pl.TipoListado

            bd.plantillas.AddObject(pc)
            ' The copy is saved before its file is built, so pc.idPlantilla is read after the
            ' insert when NombreFichero is set.
            bd.SaveChanges()

            ' Definimos Los Ficheros y Tipo

            Dim vtf = bd.enumeraciones.First(Function(x) x.Codigo = "TIPFIC.PLANTILLA").idEnumeracion

            pc.ficheros = New ficheros With {.idTipo = vtf}
            Dim Extension As String
            Select Case pl.enumeraciones.Codigo

                Case "GRUPLA.XHTML"
                    Extension = ".xhtml"
                Case "GRUPLA.ODT"
                    Extension = ".odt"
                Case "GRUPLA.CERTIFICADOS", "GRUPLA.DOCX"
                    Extension = ".docx"
                Case "GRUPLA.ACUSERECIBO"
                    Extension = ".pdf"

                Case Else
                    Extension = ".repx"

            End Select

            ' If the source has no ficheros row, the null-conditional leaves the copy's Fichero as
            ' Nothing.
            pc.ficheros.Fichero = pl.ficheros?.Fichero
            pc.ficheros.FechaCreacion = Now
            pc.ficheros.Descripcion = pc.Descripcion
            pc.ficheros.NombreFichero = pc.idPlantilla.ToString() + Extension
            bd.SaveChanges()
            ' Reloads the combos and the grid so that the copy appears.
            ObtieneDataContext(Nothing)

        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        End Try

    End Sub

    ' Acciones de la Grid para el Mantenimiento de plantillas

    Private Sub bplas_AddingNew(sender As Object, e As System.ComponentModel.AddingNewEventArgs) Handles bplas.AddingNew

    End Sub

    ''' <summary>
    ''' New rows in the bound list are added to bd, so the next SaveChanges inserts them.
    ''' </summary>
    Private Sub bplas_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles bplas.ListChanged

        If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Then
            bd.plantillas.AddObject(bplas(e.NewIndex))
        End If

    End Sub

    ''' <summary>
    ''' After the host deletes a row, it is taken out of the bound list and the context is saved.
    ''' </summary>
    Private Sub gc_DespuesEliminar(ByVal gc As tsGridControl) Handles gc.DespuesEliminar

        bplas.Remove(gc.CurrentItem)
        bd.SaveChanges()

    End Sub

    ''' <summary>
    ''' Checks that the row's description and code are not already in use. A valid row is saved at
    ''' once, and an invalid one records the error with the host.
    ''' </summary>
    Private Sub tvPlantillas_ValidateRow(ByVal sender As Object, ByVal e As DevExpress.Xpf.Grid.GridRowValidationEventArgs) Handles tvPlantillas.ValidateRow

        ' Chequea que el nombre de la plantilla no esta previamente utilizado

        Dim plant As plantillas

        ' The error from an earlier check is removed first, so a corrected row clears it.
        apCL.ErroresValidacion.EliminaError("DatosDuplicados")
        If tvPlantillas.FocusedRowHandle = DataControlBase.NewItemRowHandle Then
            plant = gc.GetRow(DataControlBase.NewItemRowHandle)
        Else
            plant = gc.CurrentItem
        End If

        ' For a new row, a single match in bplas is not flagged; only more than one match is. The
        ' database query only sees rows that have already been saved.
        If plant.idPlantilla = 0 Then
            If bplas.Where(Function(x) x.Descripcion = plant.Descripcion).Count() > 1 OrElse bd.plantillas.Any(Function(x) x.Descripcion = plant.Descripcion) Then
                e.IsValid = False
            End If

            If Not plant.Codigo Is Nothing Then
                ' A code of Nothing or "" is never checked, so several templates may have no code.
                If plant.Codigo <> "" AndAlso (bplas.Where(Function(x) x.Codigo = plant.Codigo).Count() > 1 OrElse bd.plantillas.Any(Function(x) x.Codigo = plant.Codigo)) Then
                    e.IsValid = False
                End If
            End If

        Else
            ' For a saved row, the description is checked only against the database, leaving out
            ' the row's own id. The code is also checked against the bound list.
            If bd.plantillas.Any(Function(x) x.idPlantilla <> plant.idPlantilla And x.Descripcion = plant.Descripcion) Then
                e.IsValid = False
            End If

            If Not plant.Codigo Is Nothing Then
                If plant.Codigo <> "" AndAlso (bplas.Where(Function(x) x.Codigo = plant.Codigo).Count() > 1 OrElse
                                               bd.plantillas.Any(Function(x) x.idPlantilla <> plant.idPlantilla And x.Codigo = plant.Codigo)) Then
                    e.IsValid = False
                End If
            End If

        End If

        ' The same message is shown on the row and added to the host's errors under
        ' "DatosDuplicados", which the next validation removes.
        If Not e.IsValid Then
            e.SetError("Nombre de Plantilla  o Codigo ya utilizado")
            Dim erv = New ErrorValidacion("DatosDuplicados", gc, "Nombre de Plantilla  o Codigo ya utilizado", Nothing, DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
            apCL.ErroresValidacion.AgregaError(erv, Nothing)
        Else
            bd.SaveChanges()
        End If

    End Sub


    ''' <summary>
    ''' Shared save delegate for the report designer. It receives the layout bytes and the template
    ''' id, and saves them through its own context bd2, so the screen's context is not used.
    ''' </summary>
    Public Shared Sub GuardarWPF(ByVal b() As Byte, ByVal idPlantilla As Integer)

        Dim bd2 = NuevaConexion(False, False, "", Nothing)

        Dim ov As plantillas
        ' First throws if the id is not in the database.
        ov = bd2.plantillas.First(Function(X) X.idPlantilla = idPlantilla)
        bd2.SaveChanges()

        Dim Extension As String
        ' The extension follows the group code, and a code not listed here gets ".repx".
        Select Case ov.enumeraciones.Codigo

            Case "GRUPLA.XHTML"
                Extension = ".xhtml"
            Case "GRUPLA.CERTIFICADOS"
                Extension = ".docx"
            Case "GRUPLA.ACUSERECIBO"
                Extension = ".pdf"
            Case Else
                Extension = ".repx"

        End Select


        ' As in Guardar, a template without a file gets a new ficheros row of type
        ' TIPFIC.PLANTILLA before the bytes are stored.
        If Not ov.idFichero.HasValue Then
            ov.ficheros = New ficheros() With {.idTipo = bd2.enumeraciones.First(Function(x) x.Codigo = "TIPFIC.PLANTILLA").idEnumeracion}
        End If
        ov.ficheros.Fichero = b

        ov.ficheros.FechaCreacion = Now
        ov.ficheros.Descripcion = ov.Descripcion
        ' For template 15 with the default branch, the name becomes "15.repx".
        ov.ficheros.NombreFichero = ov.idPlantilla.ToString() + Extension
        bd2.SaveChanges()

    End Sub


End Class
