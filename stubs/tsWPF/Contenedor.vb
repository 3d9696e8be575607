' Stand-in for the outside framework tsWPF: the toolbar of a screen's tab (ApCabLin.ContenedorCL,
' ApLineas.ContenedorL, tsUserControl.ContenedorAplicacion) and the work the three hosts share: the
' tabs of a DocumentGroup, the session data, the editors and grids of a screen.
Imports System.Data.Metadata.Edm
Imports System.Data.Objects
Imports System.IO
Imports DevExpress.Xpf.Bars
Imports DevExpress.Xpf.Docking
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Editors.Settings
Imports DevExpress.Xpf.Grid

Namespace tsWPF

    ''' <summary>The toolbar of a tab: new, save, delete, refresh, print a template, run an action, and the state.</summary>
    Public Class Contenedor
        Inherits ToolBar

        Public ReadOnly Property btNuevo As New BarButtonItem With {.Content = "Nuevo"}
        Public ReadOnly Property btGuardar As New BarButtonItem With {.Content = "Guardar"}
        Public ReadOnly Property btEliminar As New BarButtonItem With {.Content = "Eliminar"}
        Public ReadOnly Property btRefrescar As New BarButtonItem With {.Content = "Refrescar"}
        ''' <summary>The templates offered for printing (items: Plantilla).</summary>
        Public ReadOnly Property cbPlantillas As New ComboBoxEditSettings With {.DisplayMember = "Descripcion", .ValueMember = "idPlantilla"}
        Public ReadOnly Property bePlantillas As New BarEditItem With {.Content = "Plantilla", .EditWidth = 160}
        Public ReadOnly Property btImprimir As New BarButtonItem With {.Content = "Imprimir"}
        ''' <summary>The actions of the screen (items: Accion); beAcciones holds the chosen idAccion.</summary>
        Public ReadOnly Property cbAcciones As New ComboBoxEditSettings With {.DisplayMember = "Descripcion", .ValueMember = "idAccion"}
        Public ReadOnly Property beAcciones As New BarEditItem With {.Content = "Acción", .EditWidth = 220}
        Public ReadOnly Property btEjecutar As New BarButtonItem With {.Content = "Ejecutar"}
        Public ReadOnly Property siEstado As New BarStaticItem

        Public Sub New()
            bePlantillas.EditSettings = cbPlantillas
            beAcciones.EditSettings = cbAcciones
            For Each i As Object In {btNuevo, btGuardar, btEliminar, btRefrescar, New Separator, bePlantillas, btImprimir, New Separator, beAcciones, btEjecutar, New Separator, siEstado}
                Items.Add(i)
            Next
        End Sub
    End Class

    ''' <summary>A host (ApCabLin, ApLineas, tsUserControl) that can reload its tab.</summary>
    Friend Interface IAnfitrion
        Sub Refresca()
    End Interface

    ''' <summary>
    ''' Passed as sender of ValidarControl for an editor that carries its own PropiedadesTS inside a plain layout
    ''' item: the screens read sender.Parent.PropiedadesTS, which this gives.
    ''' </summary>
    Public NotInheritable Class EditorConPropiedades
        Public ReadOnly Property Editor As BaseEdit
        Public ReadOnly Property PropiedadesTS As PropiedadesTS
        Friend Sub New(Editor As BaseEdit, p As PropiedadesTS)
            Me.Editor = Editor : PropiedadesTS = p
        End Sub
        Public ReadOnly Property Parent As EditorConPropiedades
            Get
                Return Me
            End Get
        End Property
    End Class

    ''' <summary>What the hosts share.</summary>
    Friend Module Sesion
        ' The last session data given to a host: used where a caller gives none (tsUserControl gets none).
        Public dcfg As tsl5.Datos.DatosConfiguracionCliente
        Public dcn As tsl5.Datos.DatosConexionCliente
        Public dsc As tsl5.Datos.DatosSesionCliente

        ''' <summary>Runs a step of a host; an error goes to Falla.</summary>
        Sub Protege(a As Action, FuncionError As [Delegate], host As Object)
            Try
                a()
            Catch ex As Exception
                Falla(FuncionError, host, ex)
            End Try
        End Sub

        ''' <summary>Hands an error to the host's ErrorNoControlado callback, then shows it.</summary>
        Sub Falla(FuncionError As [Delegate], host As Object, ex As Exception)
            Try
                FuncionError?.DynamicInvoke(host, ex)
            Catch
            End Try
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
        End Sub

        Sub Recuerda(cfg As tsl5.Datos.DatosConfiguracionCliente, cn As tsl5.Datos.DatosConexionCliente, sc As tsl5.Datos.DatosSesionCliente)
            If cfg IsNot Nothing Then dcfg = cfg
            If cn IsNot Nothing Then dcn = cn
            If sc IsNot Nothing Then dsc = sc
        End Sub

        ''' <summary>The tag of a tab: IDAP= of OtrosParametros, else the screen's type name and the record key.</summary>
        Function IdPestaña(uc As Object, OtrosParametros As String, Optional Clave As String = Nothing) As String
            Dim i = If(OtrosParametros, "").IndexOf("IDAP=", StringComparison.OrdinalIgnoreCase)
            If i >= 0 Then Return OtrosParametros.Substring(i + 5).Split("|"c)(0).Trim
            Return uc.GetType.Name & If(Clave Is Nothing, "", "." & Clave)
        End Function

        Function Anfitrion(p As Object) As Object
            Return TryCast(TryCast(p, DocumentPanel)?.Content, FrameworkElement)?.Tag
        End Function

        Function BuscaPestaña(Grupo As DocumentGroup, Coincide As Func(Of DocumentPanel, Boolean)) As DocumentPanel
            If Grupo Is Nothing Then Return Nothing
            Return Grupo.Items.OfType(Of DocumentPanel).FirstOrDefault(Function(p)
                                                                         Try
                                                                             Return Coincide(p)
                                                                         Catch
                                                                             Return False
                                                                         End Try
                                                                     End Function)
        End Function

        ''' <summary>Activates the tab whose tag is id (case-insensitive); False when there is none.</summary>
        Function ActivaPestaña(Grupo As DocumentGroup, id As String) As Boolean
            Return Activa(Grupo, BuscaPestaña(Grupo, Function(p) String.Equals(TryCast(p.Tag, String), id, StringComparison.OrdinalIgnoreCase)))
        End Function

        Function Activa(Grupo As DocumentGroup, p As DocumentPanel) As Boolean
            If p Is Nothing Then Return False
            Call New DockController(Nothing).Activate(p)
            Return True
        End Function

        ''' <summary>A new active tab in Grupo: the toolbar above the screen; the host is kept as the content's Tag.</summary>
        Function NuevaPestaña(Grupo As DocumentGroup, id As String, Titulo As String, Barra As Contenedor, Pantalla As Object, Host As Object) As DocumentPanel
            Dim dp As New DockPanel With {.Tag = Host, .LastChildFill = True}
            DockPanel.SetDock(Barra, Dock.Top)
            dp.Children.Add(Barra)
            dp.Children.Add(CType(Pantalla, UIElement))
            Dim p As New DocumentPanel With {.Caption = Titulo, .Tag = id, .Content = dp}
            Grupo.Items.Add(p)
            Activa(Grupo, p)
            Return p
        End Function

        ''' <summary>True, after a message and with the tab closed, when the permissions grant no consulting.</summary>
        Function SinConsulta(p As Permisos, Grupo As DocumentGroup, Panel As DocumentPanel) As Boolean
            If p.Consultar Then Return False
            DevExpress.Xpf.Core.DXMessageBox.Show("No tiene permiso para consultar " & Panel.Caption & ".", "Permisos")
            CierraPestaña(Grupo, Panel)
            Return True
        End Function

        Sub CierraPestaña(Grupo As DocumentGroup, p As DocumentPanel)
            If Grupo IsNot Nothing AndAlso p IsNot Nothing AndAlso Grupo.Items.Contains(p) Then Grupo.Items.Remove(p)
        End Sub

        ''' <summary>Reloads (in the background) the tabs whose tags are in Tags.</summary>
        Sub RefrescaPestañas(Grupo As DocumentGroup, Tags As String())
            If Tags Is Nothing OrElse Grupo Is Nothing Then Return
            For Each p In Grupo.Items.OfType(Of DocumentPanel).ToList
                If Tags.Any(Function(t) String.Equals(t, TryCast(p.Tag, String), StringComparison.OrdinalIgnoreCase)) Then TryCast(Anfitrion(p), IAnfitrion)?.Refresca()
            Next
        End Sub

        ''' <summary>Runs a once the element is loaded (now if it already is).</summary>
        Sub AlCargar(e As Object, a As Action)
            Dim fe = CType(e, FrameworkElement)
            If fe.IsLoaded Then
                a()
                Return
            End If
            Dim h As RoutedEventHandler = Nothing
            h = Sub()
                    RemoveHandler fe.Loaded, h
                    a()
                End Sub
            AddHandler fe.Loaded, h
        End Sub

        ''' <summary>The element and every element below it, in the logical and the visual tree.</summary>
        Function Descendientes(Raiz As DependencyObject) As List(Of DependencyObject)
            Dim vistos As New HashSet(Of DependencyObject), pila As New Stack(Of DependencyObject)
            pila.Push(Raiz)
            While pila.Count > 0
                Dim d = pila.Pop()
                If d Is Nothing OrElse Not vistos.Add(d) Then Continue While
                If TypeOf d Is GridControl Then Continue While ' its cells are not the screen's editors
                For Each h In LogicalTreeHelper.GetChildren(d).OfType(Of DependencyObject)
                    pila.Push(h)
                Next
                If TypeOf d Is Visual OrElse TypeOf d Is Media3D.Visual3D Then
                    For i = 0 To VisualTreeHelper.GetChildrenCount(d) - 1
                        pila.Push(VisualTreeHelper.GetChild(d, i))
                    Next
                End If
            End While
            Return vistos.ToList
        End Function

        ''' <summary>
        ''' Adds to the entity set named Nombre (case-insensitive) the record, or the new rows of a list record,
        ''' that ctx does not track yet (rows of another type than the set's are left alone).
        ''' </summary>
        Sub AgregaNuevos(ctx As ObjectContext, Nombre As String, Registro As Object)
            Dim c = ctx.MetadataWorkspace.GetEntityContainer(ctx.DefaultContainerName, DataSpace.CSpace)
            Dim s = c.BaseEntitySets.FirstOrDefault(Function(x) String.Equals(x.Name, Nombre, StringComparison.OrdinalIgnoreCase))
            Dim lista = TypeOf Registro Is IList
            For Each f In If(lista, CType(Registro, IList).Cast(Of Object).ToList, New List(Of Object) From {Registro})
                Dim ose As ObjectStateEntry = Nothing
                If f Is Nothing OrElse ctx.ObjectStateManager.TryGetObjectStateEntry(f, ose) Then Continue For
                Dim fs = If(s, c.BaseEntitySets.FirstOrDefault(Function(x) x.ElementType.Name = f.GetType.Name))
                If fs IsNot Nothing AndAlso (Not lista OrElse String.Equals(fs.ElementType.Name, f.GetType.Name, StringComparison.OrdinalIgnoreCase)) Then ctx.AddObject(c.Name & "." & fs.Name, f)
            Next
        End Sub

        ''' <summary>Makes the EditValue binding of an editor notify SourceUpdated (a copy of the XAML binding when it did not).</summary>
        Sub NotificaCambios(ed As BaseEdit)
            Dim b = BindingOperations.GetBinding(ed, BaseEdit.EditValueProperty)
            If b Is Nothing OrElse b.NotifyOnSourceUpdated Then Return
            Dim n As New Binding With {.Path = b.Path, .Mode = b.Mode, .UpdateSourceTrigger = b.UpdateSourceTrigger, .Converter = b.Converter,
                .ConverterParameter = b.ConverterParameter, .ConverterCulture = b.ConverterCulture, .StringFormat = b.StringFormat,
                .TargetNullValue = b.TargetNullValue, .FallbackValue = b.FallbackValue, .ValidatesOnDataErrors = b.ValidatesOnDataErrors,
                .ValidatesOnExceptions = b.ValidatesOnExceptions, .NotifyOnValidationError = b.NotifyOnValidationError,
                .NotifyOnTargetUpdated = b.NotifyOnTargetUpdated, .NotifyOnSourceUpdated = True, .XPath = b.XPath, .BindsDirectlyToSource = b.BindsDirectlyToSource}
            If b.ElementName IsNot Nothing Then
                n.ElementName = b.ElementName
            ElseIf b.RelativeSource IsNot Nothing Then
                n.RelativeSource = b.RelativeSource
            ElseIf b.Source IsNot Nothing Then
                n.Source = b.Source
            End If
            ed.SetBinding(BaseEdit.EditValueProperty, n)
        End Sub

        ''' <summary>
        ''' The sender the screens expect in ValidarControl: the editor when its Parent has PropiedadesTS, an
        ''' EditorConPropiedades when the editor carries its own; Nothing for an editor without field properties.
        ''' </summary>
        Function EmisorValidacion(ed As BaseEdit) As Object
            If ed.Parent IsNot Nothing AndAlso ed.Parent.GetType.GetProperty("PropiedadesTS") IsNot Nothing Then Return ed
            Dim p = If(PropiedadesTS.Getpropiedadests(ed), TryCast(ed, ICampoTS)?.Propiedades)
            Return If(p Is Nothing, Nothing, New EditorConPropiedades(ed, p))
        End Function

        ''' <summary>
        ''' Hooks a grid: a double click on a row gives its cell to Enlazar (taken from the preview double click, before
        ''' the cell goes into edit mode and drops the element clicked); the context menu saves, saves as,
        ''' recovers or deletes the layout through the Diseño callback (code: Prefijo.grid name), and the saved
        ''' layout is applied now.
        ''' </summary>
        Sub EnganchaRejilla(g As GridControl, Prefijo As String, Contexto As Func(Of ObjectContext), FuncionDiseño As ApCabLin.Diseño, Enlazar As Action(Of EditGridCellData), Falla As Action(Of Exception))
            AddHandler g.PreviewMouseDoubleClick, Sub(s, e)
                                               Try
                                                   Dim c = Celda(g, e)
                                                   If c IsNot Nothing Then Enlazar(c)
                                               Catch ex As Exception
                                                   Falla(ex)
                                               End Try
                                           End Sub
            If FuncionDiseño Is Nothing Then Return
            Dim codigo = Prefijo & "." & If(String.IsNullOrEmpty(g.Name), "gc", g.Name)
            Dim desc As String = Nothing, todos As Boolean
            Dim ejecuta = Sub(op As OperacionDiseñoEnum)
                              Try
                                  Dim ctx = Contexto()
                                  If ctx Is Nothing Then Return
                                  ' A context of its own (same type, same connection): saving a layout commits nothing of the screen.
                                  ctx = CType(Activator.CreateInstance(ctx.GetType, ctx.Connection), ObjectContext)
                                  Dim r = FuncionDiseño(ctx, op, codigo, desc, todos, If(op = OperacionDiseñoEnum.GRABAR OrElse op = OperacionDiseñoEnum.GRABARCOMO, Diseño(g), Nothing))
                                  If r IsNot Nothing AndAlso (op = OperacionDiseñoEnum.DESERIALIZAGRID OrElse op = OperacionDiseñoEnum.RECUPERAR) Then g.RestoreLayoutFromStream(New MemoryStream(r))
                              Catch ex As Exception
                                  Falla(ex)
                              End Try
                          End Sub
            ejecuta(OperacionDiseñoEnum.DESERIALIZAGRID)
            If g.ContextMenu Is Nothing Then g.ContextMenu = New ContextMenu
            For Each o In {New With {.t = "Guardar diseño", .op = OperacionDiseñoEnum.GRABAR}, New With {.t = "Guardar diseño como...", .op = OperacionDiseñoEnum.GRABARCOMO},
                           New With {.t = "Recuperar diseño...", .op = OperacionDiseñoEnum.RECUPERAR}, New With {.t = "Eliminar diseño", .op = OperacionDiseñoEnum.ELIMINAR}}
                Dim op = o.op
                Dim mi As New MenuItem With {.Header = o.t}
                AddHandler mi.Click, Sub() ejecuta(op)
                g.ContextMenu.Items.Add(mi)
            Next
        End Sub

        Private Function Diseño(g As GridControl) As Byte()
            Using ms As New MemoryStream
                g.SaveLayoutToStream(ms)
                Return ms.ToArray
            End Using
        End Function

        ''' <summary>The cell under the mouse of a double click on a grid row (Nothing off the rows).</summary>
        Function Celda(g As GridControl, e As MouseButtonEventArgs) As EditGridCellData
            Dim hi = g.View?.CalcHitInfo(TryCast(e.OriginalSource, DependencyObject))
            If hi Is Nothing OrElse Not hi.InRow Then Return Nothing
            Return New EditGridCellData(g.View, If(If(hi.Column, g.CurrentColumn), g.Columns.FirstOrDefault), g.GetRow(hi.RowHandle), hi.RowHandle)
        End Function
    End Module

End Namespace
