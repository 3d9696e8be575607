' Stand-in for the outside framework tsWPF: its grid, layout and editor controls (built on the DevExpress
' stand-in), the field properties PropiedadesTS with the markup extension tsPropiedades, and the XAML namespace.
Imports System.Data.Objects
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Editors.Settings
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.LayoutControl

<Assembly: XmlnsDefinition("http://www.obvaren.com/componentes/archivos/tsWPF", "tsWPF")>
<Assembly: XmlnsPrefix("http://www.obvaren.com/componentes/archivos/tsWPF", "tsWPF")>

Namespace tsWPF

    ''' <summary>
    ''' What the framework knows of a field: the property it binds (NombreCampo), its table, whether it is
    ''' required, how it is labelled and shown. Also a markup extension (its ProvideValue gives itself), so it
    ''' serves as XAML element, as {tsPropiedades ...} and as the attached property PropiedadesTS.propiedadests.
    ''' </summary>
    Public Class PropiedadesTS
        Inherits MarkupExtension
        Public Property NombreCampo As String
        Public Property NombreTabla As String
        Public Property Grupo As String
        Public Property Requerido As Boolean
        ''' <summary>Same as Requerido.</summary>
        Public Property Obligatorio As Boolean
            Get
                Return Requerido
            End Get
            Set(value As Boolean)
                Requerido = value
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
        Public Property Campo As String
        Public Property Etiqueta As String
        Public Property EtiquetaTraducible As String
        Public Property HorizontalAlignment As HorizontalAlignment = HorizontalAlignment.Stretch
        Public Property MaxWidth As Double = Double.PositiveInfinity
        Public Property MiDataContext As Boolean
        Public Property VisibleDataContext As Boolean
        Public Property MostrarHora As Boolean
        Public Property IntervalosAutomaticos As Boolean

        Public Overrides Function ProvideValue(serviceProvider As IServiceProvider) As Object
            Return Me
        End Function

        Public Shared ReadOnly propiedadestsProperty As DependencyProperty = DependencyProperty.RegisterAttached("propiedadests", GetType(PropiedadesTS), GetType(PropiedadesTS), New PropertyMetadata(Nothing, AddressOf propiedadestsCambiada))
        Public Shared Function Getpropiedadests(d As DependencyObject) As PropiedadesTS
            Return d.GetValue(propiedadestsProperty)
        End Function
        Public Shared Sub Setpropiedadests(d As DependencyObject, value As PropiedadesTS)
            d.SetValue(propiedadestsProperty, value)
        End Sub
        ' Set as an element on a ts editor (ucPersona): the editor keeps it and keeps its own binding.
        Private Shared Sub propiedadestsCambiada(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim c = TryCast(d, ICampoTS)
            If c IsNot Nothing Then c.Propiedades = e.NewValue
        End Sub
    End Class

    ''' <summary>The markup extension {tsPropiedades NombreCampo=X, ...}: gives a PropiedadesTS.</summary>
    Public Class tsPropiedades
        Inherits PropiedadesTS
    End Class

    ''' <summary>A ts editor: keeps its PropiedadesTS.</summary>
    Friend Interface ICampoTS
        Property Propiedades As PropiedadesTS
    End Interface

    ''' <summary>The shared work of the ts editors and tsLayoutItem.</summary>
    Friend Module CamposTS
        ''' <summary>The Etiqueta (or Campo) value that hides the label.</summary>
        Public Const Oculto As String = "°Oculto°"

        ''' <summary>Hooks the required-field check of an editor.</summary>
        Sub Inicia(ed As BaseEdit)
            AddHandler ed.Validate, Sub(s, e)
                                        Dim p = TryCast(s, ICampoTS)?.Propiedades
                                        If p Is Nothing AndAlso TypeOf ed.Parent Is tsLayoutItem Then p = CType(ed.Parent, tsLayoutItem).PropiedadesTS
                                        If p IsNot Nothing AndAlso p.Requerido AndAlso (e.Value Is Nothing OrElse e.Value.ToString.Trim = "") Then
                                            e.IsValid = False
                                            e.ErrorContent = "El campo " & If(p.Etiqueta <> "" AndAlso p.Etiqueta <> Oculto, p.Etiqueta, p.NombreCampo) & " es obligatorio"
                                        End If
                                    End Sub
        End Sub

        ''' <summary>
        ''' Applies the properties given by {tsPropiedades} to an editor: binds EditValue to NombreCampo when the
        ''' XAML gave no binding, read-only, width and alignment.
        ''' </summary>
        Sub Aplica(ed As BaseEdit, p As PropiedadesTS, AlPerderFoco As Boolean)
            If p Is Nothing Then Return
            If Not String.IsNullOrEmpty(p.NombreCampo) AndAlso BindingOperations.GetBinding(ed, BaseEdit.EditValueProperty) Is Nothing Then
                ed.SetBinding(BaseEdit.EditValueProperty, New Binding(p.NombreCampo) With {.Mode = BindingMode.TwoWay, .NotifyOnSourceUpdated = True,
                              .UpdateSourceTrigger = If(AlPerderFoco, UpdateSourceTrigger.LostFocus, UpdateSourceTrigger.PropertyChanged)})
            End If
            If p.ReadOnly Then ed.IsReadOnly = True
            If Not Double.IsInfinity(p.MaxWidth) Then ed.MaxWidth = p.MaxWidth
            If p.HorizontalAlignment <> HorizontalAlignment.Stretch Then ed.HorizontalAlignment = p.HorizontalAlignment
            Dim cb = TryCast(ed, ComboBoxEdit)
            If cb IsNot Nothing AndAlso String.Equals(p.Campo, "Lista", StringComparison.OrdinalIgnoreCase) Then
                ComponentModel.DependencyPropertyDescriptor.FromProperty(ComboBoxEdit.ItemsSourceProperty, GetType(ComboBoxEdit)).AddValueChanged(cb, Sub() MiembrosLista(cb, p.NombreCampo))
            End If
        End Sub

        ''' <summary>
        ''' A list field whose combo gives no ValueMember/DisplayMember takes them from its items: the value is the
        ''' item's property NombreCampo (or Valor), the text its Descripcion (or Nombre).
        ''' </summary>
        Private Sub MiembrosLista(cb As ComboBoxEdit, campo As String)
            Dim t = TryCast(cb.ItemsSource, IEnumerable)?.Cast(Of Object).FirstOrDefault()?.GetType
            If t Is Nothing Then Return
            Dim nombre = Function(n As String) t.GetProperty(n, Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)?.Name
            If String.IsNullOrEmpty(cb.ValueMember) Then cb.ValueMember = If(nombre(If(campo, "")), nombre("Valor"))
            If String.IsNullOrEmpty(cb.DisplayMember) Then cb.DisplayMember = If(nombre("Descripcion"), nombre("Nombre"))
        End Sub

        ''' <summary>
        ''' A ts editor put straight into a layout group gets its own tsLayoutItem (so that its Parent carries the
        ''' PropiedadesTS, as the screens' handlers read it), labelled by Etiqueta, with no label for °Oculto°.
        ''' </summary>
        Sub EnvuelveEditores(grupo As Panel)
            For i = 0 To grupo.Children.Count - 1
                Dim c = TryCast(grupo.Children(i), ICampoTS)
                If c Is Nothing OrElse c.Propiedades Is Nothing Then Continue For
                Dim ed = grupo.Children(i)
                grupo.Children.RemoveAt(i)
                Dim li As New tsLayoutItem With {.PropiedadesTS = c.Propiedades}
                li.Content = ed
                grupo.Children.Insert(i, li)
            Next
        End Sub
    End Module

    Public Class tsTextEdit
        Inherits TextEdit
        Implements ICampoTS
        Private Property Propiedades As PropiedadesTS Implements ICampoTS.Propiedades
        Public Sub New()
            Inicia(Me)
        End Sub
        Public Property PropiedadesTS As PropiedadesTS
            Get
                Return Propiedades
            End Get
            Set(value As PropiedadesTS)
                Propiedades = value : Aplica(Me, value, True)
            End Set
        End Property
    End Class

    Public Class tsMemoEdit
        Inherits MemoEdit
        Implements ICampoTS
        Private Property Propiedades As PropiedadesTS Implements ICampoTS.Propiedades
        Public Sub New()
            Inicia(Me)
        End Sub
        Public Property PropiedadesTS As PropiedadesTS
            Get
                Return Propiedades
            End Get
            Set(value As PropiedadesTS)
                Propiedades = value : Aplica(Me, value, True)
            End Set
        End Property
    End Class

    ''' <summary>A number editor: a TextEdit whose value goes to the bound numeric property.</summary>
    Public Class tsNumeroEdit
        Inherits TextEdit
        Implements ICampoTS
        Private Property Propiedades As PropiedadesTS Implements ICampoTS.Propiedades
        Public Sub New()
            Inicia(Me)
        End Sub
        Public Property PropiedadesTS As PropiedadesTS
            Get
                Return Propiedades
            End Get
            Set(value As PropiedadesTS)
                Propiedades = value : Aplica(Me, value, True)
            End Set
        End Property
    End Class

    Public Class tsDateEdit
        Inherits DateEdit
        Implements ICampoTS
        Private Property Propiedades As PropiedadesTS Implements ICampoTS.Propiedades
        Public Sub New()
            Inicia(Me)
        End Sub
        Public Property PropiedadesTS As PropiedadesTS
            Get
                Return Propiedades
            End Get
            Set(value As PropiedadesTS)
                Propiedades = value : Aplica(Me, value, False)
            End Set
        End Property
    End Class

    Public Class tsCheckEdit
        Inherits CheckEdit
        Implements ICampoTS
        Private Property Propiedades As PropiedadesTS Implements ICampoTS.Propiedades
        Public Sub New()
            Inicia(Me)
        End Sub
        Public Property PropiedadesTS As PropiedadesTS
            Get
                Return Propiedades
            End Get
            Set(value As PropiedadesTS)
                Propiedades = value : Aplica(Me, value, False)
            End Set
        End Property
    End Class

    Public Class tsComboBoxEdit
        Inherits ComboBoxEdit
        Implements ICampoTS
        Private Property Propiedades As PropiedadesTS Implements ICampoTS.Propiedades
        Public Sub New()
            Inicia(Me)
        End Sub
        Public Property PropiedadesTS As PropiedadesTS
            Get
                Return Propiedades
            End Get
            Set(value As PropiedadesTS)
                Propiedades = value : Aplica(Me, value, False)
            End Set
        End Property
    End Class

    Public Class tsLayoutControl
        Inherits LayoutControl
    End Class

    Public Class tsLayoutGroup
        Inherits LayoutGroup
        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            EnvuelveEditores(Me)
        End Sub
    End Class

    ''' <summary>
    ''' A layout item whose PropiedadesTS is never Nothing: when the XAML gives no NombreCampo it is the
    ''' binding path of the child editor's EditValue. With Campo=Lista it binds its child editor to NombreCampo.
    ''' </summary>
    Public Class tsLayoutItem
        Inherits LayoutItem
        Private _p As PropiedadesTS
        Public Property PropiedadesTS As PropiedadesTS
            Get
                If _p Is Nothing Then _p = New PropiedadesTS
                If String.IsNullOrEmpty(_p.NombreCampo) AndAlso TypeOf Content Is BaseEdit Then
                    _p.NombreCampo = BindingOperations.GetBinding(CType(Content, DependencyObject), BaseEdit.EditValueProperty)?.Path?.Path
                End If
                Return _p
            End Get
            Set(value As PropiedadesTS)
                _p = value
                If value IsNot Nothing AndAlso value.Etiqueta = Oculto Then
                    ShowLabel = False
                ElseIf value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.Etiqueta) Then
                    Label = value.Etiqueta
                End If
            End Set
        End Property

        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            Dim ed = TryCast(Content, BaseEdit)
            If ed IsNot Nothing AndAlso _p IsNot Nothing AndAlso Not TypeOf ed Is ICampoTS Then
                Inicia(ed)
                Aplica(ed, _p, Not (TypeOf ed Is ComboBoxEdit OrElse TypeOf ed Is CheckEdit OrElse TypeOf ed Is DateEdit))
            End If
        End Sub
    End Class

    Public Class tsTableView
        Inherits TableView
    End Class

    Public Class tsGridColumn
        Inherits GridColumn
        ''' <summary>Whether the column goes into an Excel export.</summary>
        Public Property IncluirExcel As Boolean = True
        ''' <summary>Key of the column in the maintenance definitions.</summary>
        Public Property MantenimientoID As String
        Public Property TextAlignment As TextAlignment
        Public Property HorizontalContentAlignment As HorizontalAlignment = HorizontalAlignment.Stretch
    End Class

    ''' <summary>
    ''' The framework grid: a context menu ready for the hosts, the selected rows as ElementosSeleccionados,
    ''' deletion of the current row (Delete key in maintenance grids and grids that add rows; menu in maintenance grids) with AntesEliminar/DespuesEliminar,
    ''' and ItemsSourceCAC: the rows of the ObjectSet of that name on the grid's DataContext.
    ''' </summary>
    Public Class tsGridControl
        Inherits GridControl

        Public Event AntesEliminar(gc As tsGridControl, ByRef Cancelar As Boolean)
        Public Event DespuesEliminar(gc As tsGridControl)

        Public Property EmptyText As String
        Public Property ItemsSourceCAC As String
        Public Property UtilizaCarpetasUsuario As Boolean
        Private _navegacion As GridViewNavigationStyle?
        ''' <summary>The navigation style of the view (kept until the view is set).</summary>
        Public Property NavigationStyle As GridViewNavigationStyle
            Get
                Return If(View Is Nothing, _navegacion.GetValueOrDefault(GridViewNavigationStyle.Cell), View.NavigationStyle)
            End Get
            Set(value As GridViewNavigationStyle)
                _navegacion = value
                If View IsNot Nothing Then View.NavigationStyle = value
            End Set
        End Property
        Private _mantenimiento As Boolean
        Public Property EsMantenimiento As Boolean
            Get
                Return _mantenimiento
            End Get
            Set(value As Boolean)
                If value AndAlso Not _mantenimiento Then
                    Dim mi As New MenuItem With {.Header = "Eliminar fila"}
                    AddHandler mi.Click, Sub() EliminaFilaActual()
                    ContextMenu.Items.Add(mi)
                End If
                _mantenimiento = value
            End Set
        End Property

        Public Sub New()
            ' A ts grid that declares no columns shows those of its rows.
            AutoGenerateColumns = AutoGenerateColumnsMode.KeepOld
            ContextMenu = New ContextMenu
            AddHandler DataContextChanged, Sub() CargaCAC()
            AddHandler Loaded, Sub()
                                   If _navegacion.HasValue Then NavigationStyle = _navegacion.Value
                                   If _mantenimiento AndAlso View IsNot Nothing Then View.AllowEditing = True ' a maintenance grid edits its rows
                                   CargaCAC()
                               End Sub
            AddHandler PreviewKeyDown, Sub(s, e)
                                           Dim tv = TryCast(View, TableView)
                                           Dim editable = _mantenimiento OrElse (tv IsNot Nothing AndAlso tv.AllowEditing AndAlso tv.NewItemRowPosition <> NewItemRowPosition.None)
                                           If editable AndAlso e.Key = Key.Delete AndAlso Not TypeOf e.OriginalSource Is TextBox Then
                                               EliminaFilaActual() : e.Handled = True
                                           End If
                                       End Sub
        End Sub

        Private _seleccionados As IList
        ''' <summary>The selected row objects. Setting it selects in the grid the rows it holds (none if empty).</summary>
        Public Property ElementosSeleccionados As IList
            Get
                If _seleccionados Is Nothing Then _seleccionados = New System.Collections.ObjectModel.ObservableCollection(Of Object)
                If SelectedItems IsNot Nothing Then
                    _seleccionados.Clear()
                    For Each o In SelectedItems
                        _seleccionados.Add(o)
                    Next
                End If
                Return _seleccionados
            End Get
            Set(value As IList)
                Dim nuevos = If(value Is Nothing, New List(Of Object), value.Cast(Of Object).ToList)
                _seleccionados = value
                UnselectAll()
                If ItemsSource IsNot Nothing Then
                    Dim i = 0
                    For Each o In CType(ItemsSource, IEnumerable)
                        If nuevos.Contains(o) Then SelectItem(GetRowHandleByListIndex(i))
                        i += 1
                    Next
                End If
            End Set
        End Property

        Public Sub DeshabilitaSeleccionMultiple()
            SelectionMode = MultiSelectMode.None
        End Sub

        ' ItemsSourceCAC: the ObjectSet (case-insensitive name) of the ObjectContext that is the DataContext.
        Private Sub CargaCAC()
            If String.IsNullOrEmpty(ItemsSourceCAC) OrElse ItemsSource IsNot Nothing OrElse Not IsLoaded OrElse Not TypeOf DataContext Is ObjectContext Then Return
            Dim pr = DataContext.GetType.GetProperties.FirstOrDefault(Function(p) String.Equals(p.Name, ItemsSourceCAC, StringComparison.OrdinalIgnoreCase) AndAlso p.GetIndexParameters.Length = 0)
            If pr IsNot Nothing Then ItemsSource = pr.GetValue(DataContext, Nothing)
        End Sub

        ''' <summary>
        ''' Deletes the current row unless AntesEliminar cancels: through its ObjectContext (the grid's
        ''' DataContext, or that of the entity collection shown) when it is attached, else from the list.
        ''' </summary>
        Public Sub EliminaFilaActual()
            Dim fila = CurrentItem
            If fila Is Nothing Then Return
            Dim cancelar = False
            RaiseEvent AntesEliminar(Me, cancelar)
            If cancelar Then Return
            Dim ctx = TryCast(DataContext, ObjectContext)
            If ctx Is Nothing AndAlso TypeOf ItemsSource Is System.Data.Objects.DataClasses.RelatedEnd Then
                Try
                    ctx = ItemsSource.CreateSourceQuery().Context
                Catch
                End Try
            End If
            Dim ose As ObjectStateEntry = Nothing
            If ctx IsNot Nothing AndAlso ctx.ObjectStateManager.TryGetObjectStateEntry(fila, ose) Then
                ctx.DeleteObject(fila)
            ElseIf TypeOf ItemsSource Is IList AndAlso Not CType(ItemsSource, IList).IsFixedSize Then
                CType(ItemsSource, IList).Remove(fila)
            End If
            RefreshData()
            RaiseEvent DespuesEliminar(Me)
        End Sub

        ''' <summary>Attached: the field properties of a column (its FieldName when it has none) or of a grid.</summary>
        Public Shared ReadOnly PropiedadesTSProperty As DependencyProperty = DependencyProperty.RegisterAttached("PropiedadesTS", GetType(PropiedadesTS), GetType(tsGridControl), New PropertyMetadata(Nothing, AddressOf PropiedadesTSCambiada))
        Public Shared Function GetPropiedadesTS(d As DependencyObject) As PropiedadesTS
            Return d.GetValue(PropiedadesTSProperty)
        End Function
        Public Shared Sub SetPropiedadesTS(d As DependencyObject, value As PropiedadesTS)
            d.SetValue(PropiedadesTSProperty, value)
        End Sub
        Private Shared Sub PropiedadesTSCambiada(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim c = TryCast(d, GridColumn), p = TryCast(e.NewValue, PropiedadesTS)
            If c IsNot Nothing AndAlso p IsNot Nothing AndAlso String.IsNullOrEmpty(c.FieldName) AndAlso Not String.IsNullOrEmpty(p.NombreCampo) Then c.FieldName = p.NombreCampo
        End Sub

        ''' <summary>Attached: show the row's XML when clicked (a debugging aid; the screens switch it off).</summary>
        Public Shared ReadOnly MostrarXMLAlHacerClickProperty As DependencyProperty = DependencyProperty.RegisterAttached("MostrarXMLAlHacerClick", GetType(Boolean), GetType(tsGridControl), New PropertyMetadata(False))
        Public Shared Function GetMostrarXMLAlHacerClick(d As DependencyObject) As Boolean
            Return d.GetValue(MostrarXMLAlHacerClickProperty)
        End Function
        Public Shared Sub SetMostrarXMLAlHacerClick(d As DependencyObject, value As Boolean)
            d.SetValue(MostrarXMLAlHacerClickProperty, value)
        End Sub

        ''' <summary>Attached: which PropiedadesTS text titles a column (e.g. EtiquetaTraducible).</summary>
        Public Shared ReadOnly TituloPredefinidoProperty As DependencyProperty = DependencyProperty.RegisterAttached("TituloPredefinido", GetType(String), GetType(tsGridControl), New PropertyMetadata(Nothing))
        Public Shared Function GetTituloPredefinido(d As DependencyObject) As String
            Return d.GetValue(TituloPredefinidoProperty)
        End Function
        Public Shared Sub SetTituloPredefinido(d As DependencyObject, value As String)
            d.SetValue(TituloPredefinidoProperty, value)
        End Sub
    End Class

End Namespace
