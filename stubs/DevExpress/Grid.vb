' Stand-in for the outside library DevExpress WPF (DevExpress.Xpf.Grid): GridControl, GridColumn and TableView
' built on a WPF DataGrid (rows, columns from FieldName/EditSettings, selection, current item, editing events).
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Threading
Imports System.Xml.Linq
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors.Settings

Namespace DevExpress.Xpf.Grid

    Public Enum AutoGenerateColumnsMode
        None
        KeepOld
        AddNew
        RemoveOld
    End Enum

    Public Enum MultiSelectMode
        None
        Row
        MultipleRow
        Cell
    End Enum

    Public Enum GridViewNavigationStyle
        None
        Row
        Cell
    End Enum

    Public Enum NewItemRowPosition
        None
        Top
        Bottom
    End Enum

    Public Enum ShowSearchPanelMode
        [Default]
        Always
        Never
    End Enum

    Public Enum FilterPopupMode
        [Default]
        List
        CheckedList
        Custom
    End Enum

    Public Enum ColumnGroupInterval
        [Default]
        Value
        [Date]
        DisplayText
        Alphabetical
    End Enum

    Public Enum ColumnSortMode
        [Default]
        Value
        DisplayText
        Custom
    End Enum

    Partial Public Class CellValueEventArgs
        Inherits RoutedEventArgs
        Public Sub New(column As GridColumn, row As Object, rowHandle As Integer, value As Object)
            Me.Column = column
            Me.Row = row
            Me.RowHandle = rowHandle
            Me.Value = value
        End Sub
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Row As Object
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Value As Object
    End Class

    Partial Public Class CellValueChangedEventArgs
        Inherits CellValueEventArgs
        Public Sub New(column As GridColumn, row As Object, rowHandle As Integer, value As Object)
            MyBase.New(column, row, rowHandle, value)
        End Sub
    End Class

    Partial Public Class InitNewRowEventArgs
        Inherits RoutedEventArgs
        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property RowHandle As Integer
    End Class

    Partial Public Class RowEventArgs
        Inherits RoutedEventArgs
        Public Sub New(rowHandle As Integer, row As Object)
            Me.RowHandle = rowHandle
            Me.Row = row
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Row As Object
    End Class

    Partial Public Class GridRowValidationEventArgs
        Inherits DevExpress.Xpf.Editors.ValidationEventArgs
        Public Sub New(row As Object, rowHandle As Integer)
            MyBase.New(row)
            Me.Row = row
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property Row As Object
        Public ReadOnly Property RowHandle As Integer
    End Class

    Partial Public Class ShowingEditorEventArgs
        Inherits RoutedEventArgs
        Public Sub New(column As GridColumn, row As Object, rowHandle As Integer)
            Me.Column = column
            Me.Row = row
            Me.RowHandle = rowHandle
        End Sub
        Public Property Cancel As Boolean
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Row As Object
        Public ReadOnly Property RowHandle As Integer
    End Class

    ''' <summary>Where a point of the grid is: the row handle and column under an element.</summary>
    Partial Public Class TableViewHitInfo
        Public Property RowHandle As Integer = DataControlBase.InvalidRowHandle
        Public Property Column As GridColumn
        Public Property InRow As Boolean
    End Class

    Public Delegate Sub CellValueChangedEventHandler(sender As Object, e As CellValueChangedEventArgs)
    Public Delegate Sub InitNewRowEventHandler(sender As Object, e As InitNewRowEventArgs)
    Public Delegate Sub RowEventHandler(sender As Object, e As RowEventArgs)
    Public Delegate Sub GridRowValidationEventHandler(sender As Object, e As GridRowValidationEventArgs)
    Public Delegate Sub ShowingEditorEventHandler(sender As Object, e As ShowingEditorEventArgs)

    ''' <summary>A row of the grid as the cell data sees it.</summary>
    Partial Public Class RowData
        Public Sub New(row As Object)
            Me.Row = row
        End Sub
        Public ReadOnly Property Row As Object
    End Class

    ''' <summary>The data of one cell: its column, row and view.</summary>
    Partial Public Class EditGridCellData
        Public Sub New(view As DataViewBase, column As GridColumn, row As Object, rowHandle As Integer)
            Me.View = view
            Me.Column = column
            Me.RowData = New RowData(row)
            Me.RowHandle = rowHandle
        End Sub
        Public ReadOnly Property View As DataViewBase
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property RowData As RowData
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Value As Object
            Get
                Return If(Column Is Nothing, Nothing, LeerValor(RowData.Row, Column.FieldName))
            End Get
        End Property
    End Class

    Partial Public Class DataControlBase
        Inherits Control
        Public Const NewItemRowHandle As Integer = -2147483647
        Public Const InvalidRowHandle As Integer = -2147483648
    End Class

    ''' <summary>The grid: a WPF DataGrid whose columns come from Columns (GridColumn) and whose behaviour from View (TableView).</summary>
    Partial Public Class GridControl
        Inherits DataControlBase
        Implements IAnfitrion

        Private Shared ReadOnly plantillaGrid As ControlTemplate = Plantilla(GetType(GridControl))
        Protected ReadOnly Rejilla As New DataGrid With {.AutoGenerateColumns = False, .CanUserDeleteRows = False, .CanUserAddRows = False,
            .SelectionUnit = DataGridSelectionUnit.FullRow, .SelectionMode = DataGridSelectionMode.Single, .HeadersVisibility = DataGridHeadersVisibility.Column,
            .IsSynchronizedWithCurrentItem = True, .GridLinesVisibility = DataGridGridLinesVisibility.All}
        Private ReadOnly mapa As New Dictionary(Of DataGridColumn, GridColumn)
        Private _view As DataViewBase
        Private nuevoItem As Object
        Private selector As DataGridColumn
        Private sincronizando As Boolean

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(GridControl),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, GridControl).OnItemsSourceChanged()))
        Public Shared ReadOnly CurrentItemProperty As DependencyProperty = DependencyProperty.Register("CurrentItem", GetType(Object), GetType(GridControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) CType(d, GridControl).OnCurrentItemChanged(e.NewValue)))
        Public Shared ReadOnly SelectedItemProperty As DependencyProperty = DependencyProperty.Register("SelectedItem", GetType(Object), GetType(GridControl),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))
        Public Shared ReadOnly SelectedItemsProperty As DependencyProperty = DependencyProperty.Register("SelectedItems", GetType(IList), GetType(GridControl),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, GridControl).OnSelectedItemsChanged(CType(e.OldValue, IList), CType(e.NewValue, IList))))

        Public Sub New()
            Template = plantillaGrid
            Rejilla.Language = XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.IetfLanguageTag)
            Rejilla.SetBinding(DataGrid.SelectedItemProperty, New Binding("SelectedItem") With {.Source = Me, .Mode = BindingMode.TwoWay})
            AddHandler Columns.CollectionChanged, Sub() ReconstruirColumnas()
            AddHandler Rejilla.SelectionChanged, AddressOf Rejilla_SelectionChanged
            AddHandler Rejilla.CurrentCellChanged, Sub() SincronizarActual()
            AddHandler Rejilla.PreviewMouseLeftButtonDown, AddressOf Rejilla_PreviewMouseLeftButtonDown
            AddHandler Rejilla.BeginningEdit, AddressOf Rejilla_BeginningEdit
            AddHandler Rejilla.InitializingNewItem, AddressOf Rejilla_InitializingNewItem
            AddHandler Rejilla.CellEditEnding, AddressOf Rejilla_CellEditEnding
            AddHandler Rejilla.RowEditEnding, AddressOf Rejilla_RowEditEnding
            SelectedItems = New ObservableCollection(Of Object)
            View = New TableView
        End Sub

        Private ReadOnly Property RaizAnfitrion As UIElement Implements IAnfitrion.Raiz
            Get
                Return Rejilla
            End Get
        End Property

        Public ReadOnly Property Columns As New ObservableCollection(Of GridColumn)
        ''' <summary>
        ''' Only stored: this stub has no grouping, so it changes nothing, unlike DevExpress, where
        ''' it expands every group row.
        ''' </summary>
        Public Property AutoExpandAllGroups As Boolean

        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public Property CurrentItem As Object
            Get
                Return GetValue(CurrentItemProperty)
            End Get
            Set(value As Object)
                SetValue(CurrentItemProperty, value)
            End Set
        End Property

        Public Property SelectedItem As Object
            Get
                Return GetValue(SelectedItemProperty)
            End Get
            Set(value As Object)
                SetValue(SelectedItemProperty, value)
            End Set
        End Property

        Public Property SelectedItems As IList
            Get
                Return CType(GetValue(SelectedItemsProperty), IList)
            End Get
            Set(value As IList)
                SetValue(SelectedItemsProperty, value)
            End Set
        End Property

        Public ReadOnly Property CurrentColumn As GridColumn
            Get
                Return Columna(Rejilla.CurrentColumn)
            End Get
        End Property

        Private _autoGenerate As AutoGenerateColumnsMode
        Public Property AutoGenerateColumns As AutoGenerateColumnsMode
            Get
                Return _autoGenerate
            End Get
            Set(value As AutoGenerateColumnsMode)
                _autoGenerate = value
                If IsInitialized AndAlso value <> AutoGenerateColumnsMode.None Then PopulateColumns()
            End Set
        End Property

        Private _selectionMode As MultiSelectMode
        Public Property SelectionMode As MultiSelectMode
            Get
                Return _selectionMode
            End Get
            Set(value As MultiSelectMode)
                _selectionMode = value
                ' MultiSelectMode.Cell gets the same Extended full-row selection as Row and
                ' MultipleRow, because the DataGrid keeps SelectionUnit FullRow. DevExpress
                ' selects single cells in that mode.
                Rejilla.SelectionMode = If(value = MultiSelectMode.None, DataGridSelectionMode.Single, DataGridSelectionMode.Extended)
                ReconstruirColumnas()
            End Set
        End Property

        Public Property View As DataViewBase
            Get
                Return _view
            End Get
            Set(value As DataViewBase)
                If _view IsNot Nothing Then _view.DataControlInterno = Nothing
                _view = value
                If value IsNot Nothing Then value.DataControlInterno = Me
                AplicarVista()
            End Set
        End Property

        Private ReadOnly Property Tabla As TableView
            Get
                Return TryCast(_view, TableView)
            End Get
        End Property

        ' ---- rows ----

        Public Function GetRow(rowHandle As Integer) As Object
            If rowHandle = NewItemRowHandle Then Return nuevoItem
            If rowHandle < 0 OrElse rowHandle >= Rejilla.Items.Count Then Return Nothing
            Dim i = Rejilla.Items(rowHandle)
            Return If(i Is CollectionView.NewItemPlaceholder, Nothing, i)
        End Function

        Public Function GetFocusedRow() As Object
            Return GetRow(FilaActual())
        End Function

        Public Function GetRowHandleByListIndex(listIndex As Integer) As Integer
            Dim lista = ComoLista(ItemsSource)
            If lista Is Nothing OrElse listIndex < 0 Then Return InvalidRowHandle
            Dim item = If(TypeOf lista Is IList, If(listIndex < CType(lista, IList).Count, CType(lista, IList)(listIndex), Nothing), lista.Cast(Of Object)().ElementAtOrDefault(listIndex))
            Return RowHandleDe(item)
        End Function

        Public Sub SetCellValue(rowHandle As Integer, fieldName As String, value As Object)
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return
            EscribirValor(item, fieldName, value)
        End Sub

        Public Sub SelectItem(rowHandle As Integer)
            Dim item = GetRow(rowHandle)
            If item Is Nothing Then Return
            If Rejilla.SelectionMode = DataGridSelectionMode.Single Then
                Rejilla.SelectedItem = item
            ElseIf Not Rejilla.SelectedItems.Contains(item) Then
                Rejilla.SelectedItems.Add(item)
            End If
        End Sub

        Public Sub UnselectAll()
            Rejilla.UnselectAll()
        End Sub

        Public Sub RefreshData()
            Try
                Rejilla.CommitEdit(DataGridEditingUnit.Row, True)
                Rejilla.Items.Refresh()
            Catch ex As InvalidOperationException
                Rejilla.CancelEdit(DataGridEditingUnit.Row)
                Rejilla.Items.Refresh()
            End Try
        End Sub

        Friend Function RowHandleDe(item As Object) As Integer
            If item Is Nothing Then Return InvalidRowHandle
            If item Is nuevoItem Then Return NewItemRowHandle
            Dim i = Rejilla.Items.IndexOf(item)
            Return If(i < 0, InvalidRowHandle, i)
        End Function

        Friend Function FilaActual() As Integer
            Dim item = Rejilla.CurrentItem
            If item Is CollectionView.NewItemPlaceholder Then Return NewItemRowHandle
            Return RowHandleDe(If(item, Rejilla.SelectedItem))
        End Function

        Friend Sub EnfocarFila(rowHandle As Integer)
            CurrentItem = GetRow(rowHandle)
        End Sub

        Friend Function ConfirmarEdicion() As Boolean
            Return Rejilla.CommitEdit(DataGridEditingUnit.Row, True)
        End Function

        Friend Function Columna(dc As DataGridColumn) As GridColumn
            Dim c As GridColumn = Nothing
            If dc IsNot Nothing Then mapa.TryGetValue(dc, c)
            Return c
        End Function

        ''' <summary>Row handle and column under an element of the grid.</summary>
        Friend Function CalcHitInfo(d As DependencyObject) As TableViewHitInfo
            Dim hi As New TableViewHitInfo
            While d IsNot Nothing AndAlso d IsNot Rejilla
                If TypeOf d Is DataGridCell Then hi.Column = Columna(CType(d, DataGridCell).Column)
                If TypeOf d Is DataGridRow Then
                    hi.InRow = True
                    hi.RowHandle = If(CType(d, DataGridRow).Item Is CollectionView.NewItemPlaceholder, NewItemRowHandle, RowHandleDe(CType(d, DataGridRow).Item))
                    Exit While
                End If
                d = If(TypeOf d Is Visual OrElse TypeOf d Is Media3D.Visual3D, VisualTreeHelper.GetParent(d), LogicalTreeHelper.GetParent(d))
            End While
            Return hi
        End Function

        ' ---- data source and columns ----

        Private Sub OnItemsSourceChanged()
            Try
                Rejilla.CommitEdit(DataGridEditingUnit.Row, True)
            Catch
            End Try
            nuevoItem = Nothing
            Rejilla.ItemsSource = ComoLista(ItemsSource)
            If AutoGenerateColumns <> AutoGenerateColumnsMode.None Then PopulateColumns() Else ReconstruirColumnas()
            SincronizarActual()
        End Sub

        Private Function TipoElemento() As Type
            Dim src = Rejilla.ItemsSource
            If src Is Nothing Then Return Nothing
            For Each i In ItemsSource.GetType().GetInterfaces().Concat(src.GetType().GetInterfaces())
                If i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is GetType(IEnumerable(Of )) AndAlso i.GetGenericArguments()(0) IsNot GetType(Object) Then Return i.GetGenericArguments()(0)
            Next
            Dim primero = src.Cast(Of Object)().FirstOrDefault()
            Return If(primero Is Nothing, Nothing, primero.GetType())
        End Function

        ''' <summary>Creates columns for the simple properties of the rows, as AutoGenerateColumns says.</summary>
        Public Sub PopulateColumns()
            Dim t = TipoElemento()
            If t Is Nothing Then Return
            If AutoGenerateColumns = AutoGenerateColumnsMode.RemoveOld Then Columns.Clear()
            If AutoGenerateColumns = AutoGenerateColumnsMode.KeepOld AndAlso Columns.Count > 0 Then ReconstruirColumnas() : Return
            For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(t)
                Dim pt = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
                If Not p.IsBrowsable OrElse Not (pt.IsPrimitive OrElse pt.IsEnum OrElse pt Is GetType(String) OrElse pt Is GetType(Date) OrElse pt Is GetType(Decimal) OrElse pt Is GetType(Guid) OrElse pt Is GetType(TimeSpan)) Then Continue For
                If p.ComponentType.Namespace IsNot Nothing AndAlso p.ComponentType.Namespace.StartsWith("System.") Then Continue For
                If Columns.Any(Function(c) String.Equals(c.FieldName, p.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
                Columns.Add(New GridColumn With {.FieldName = p.Name})
            Next
            ReconstruirColumnas()
        End Sub

        Friend Sub ReconstruirColumnas()
            If Not IsInitialized Then Return
            Rejilla.Columns.Clear()
            mapa.Clear()
            Dim t = TipoElemento()
            Dim orden = Columns.Where(Function(c) c.VisibleIndex < 0).ToList()
            For Each c In Columns.Where(Function(x) x.VisibleIndex >= 0).OrderBy(Function(x) x.VisibleIndex).ToList()
                orden.Insert(Math.Min(c.VisibleIndex, orden.Count), c)
            Next
            If Tabla IsNot Nothing AndAlso Tabla.ShowCheckBoxSelectorColumn AndAlso Rejilla.SelectionMode <> DataGridSelectionMode.Single Then
                selector = ColumnaSelector()
                Rejilla.Columns.Add(selector)
            End If
            For Each c In orden
                c.Owner = Me
                If Not c.Visible Then Continue For
                Dim dc = c.CrearColumna(TipoRuta(t, c.FieldName), Tabla IsNot Nothing AndAlso Tabla.AutoWidth)
                If SoloLectura(t, c.FieldName) Then dc.IsReadOnly = True
                mapa(dc) = c
                Rejilla.Columns.Add(dc)
            Next
        End Sub

        Private Shared Function ColumnaSelector() As DataGridColumn
            ' The box only shows the row's selection: a click on the cell toggles it (Rejilla_PreviewMouseLeftButtonDown).
            Dim f As New FrameworkElementFactory(GetType(CheckBox))
            f.SetValue(FrameworkElement.HorizontalAlignmentProperty, HorizontalAlignment.Center)
            f.SetValue(UIElement.IsHitTestVisibleProperty, False)
            f.SetBinding(ToggleButton.IsCheckedProperty, New Binding("IsSelected") With {.RelativeSource = New RelativeSource(RelativeSourceMode.FindAncestor, GetType(DataGridRow), 1), .Mode = BindingMode.OneWay})
            Return New DataGridTemplateColumn With {.CellTemplate = New DataTemplate With {.VisualTree = f}, .Width = New DataGridLength(28), .CanUserResize = False, .IsReadOnly = True}
        End Function

        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            If AutoGenerateColumns <> AutoGenerateColumnsMode.None Then PopulateColumns() Else ReconstruirColumnas()
        End Sub

        Friend Sub AplicarVista()
            Dim v = _view
            If v Is Nothing Then Return
            Rejilla.IsReadOnly = Not v.AllowEditing
            Rejilla.CanUserSortColumns = v.AllowSorting
            Dim t = Tabla
            If t IsNot Nothing Then
                Rejilla.CanUserAddRows = v.AllowEditing AndAlso t.NewItemRowPosition <> NewItemRowPosition.None
                Rejilla.HeadersVisibility = If(t.ShowIndicator, DataGridHeadersVisibility.All, DataGridHeadersVisibility.Column)
                Rejilla.GridLinesVisibility = If(t.ShowHorizontalLines, If(t.ShowVerticalLines, DataGridGridLinesVisibility.All, DataGridGridLinesVisibility.Horizontal), If(t.ShowVerticalLines, DataGridGridLinesVisibility.Vertical, DataGridGridLinesVisibility.None))
            End If
            ReconstruirColumnas()
        End Sub

        ' ---- selection and current item ----

        Private Sub SincronizarActual()
            If sincronizando Then Return
            Dim item = Rejilla.CurrentItem
            If item Is Nothing OrElse item Is CollectionView.NewItemPlaceholder Then item = Rejilla.SelectedItem
            If item Is CollectionView.NewItemPlaceholder Then item = Nothing
            sincronizando = True
            Try
                SetCurrentValue(CurrentItemProperty, item)
            Finally
                sincronizando = False
            End Try
        End Sub

        Private Sub OnCurrentItemChanged(actual As Object)
            If Not sincronizando AndAlso actual IsNot Nothing AndAlso Rejilla.Items.Contains(actual) Then
                sincronizando = True
                Try
                    Rejilla.CurrentItem = actual
                    If Rejilla.SelectionMode = DataGridSelectionMode.Single OrElse Not Rejilla.SelectedItems.Contains(actual) Then Rejilla.SelectedItem = actual
                    Rejilla.ScrollIntoView(actual)
                Finally
                    sincronizando = False
                End Try
            End If
        End Sub

        Private Sub Rejilla_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
            If e.OriginalSource IsNot Rejilla Then Return
            Dim lista = SelectedItems
            If lista IsNot Nothing AndAlso Not sincronizando Then
                sincronizando = True
                Try
                    lista.Clear()
                    For Each i In Rejilla.SelectedItems
                        If i IsNot CollectionView.NewItemPlaceholder Then lista.Add(i)
                    Next
                Finally
                    sincronizando = False
                End Try
            End If
            SincronizarActual()
        End Sub

        Private Sub OnSelectedItemsChanged(anterior As IList, actual As IList)
            If TypeOf anterior Is INotifyCollectionChanged Then RemoveHandler CType(anterior, INotifyCollectionChanged).CollectionChanged, AddressOf ListaSeleccion_Cambio
            If TypeOf actual Is INotifyCollectionChanged Then AddHandler CType(actual, INotifyCollectionChanged).CollectionChanged, AddressOf ListaSeleccion_Cambio
            ListaSeleccion_Cambio(Nothing, Nothing)
        End Sub

        Private Sub ListaSeleccion_Cambio(sender As Object, e As NotifyCollectionChangedEventArgs)
            If sincronizando OrElse SelectedItems Is Nothing Then Return
            sincronizando = True
            Try
                Selecciona(SelectedItems.Cast(Of Object)().Where(Function(i) Rejilla.Items.Contains(i)).ToList())
            Finally
                sincronizando = False
            End Try
        End Sub

        ''' <summary>Makes the rows given the grid's selection.</summary>
        Private Sub Selecciona(elegidos As List(Of Object))
            If Rejilla.SelectionMode = DataGridSelectionMode.Single Then
                Rejilla.SelectedItem = elegidos.LastOrDefault()
            Else
                Rejilla.SelectedItems.Clear()
                For Each i In elegidos
                    Rejilla.SelectedItems.Add(i)
                Next
            End If
        End Sub

        ' A click on a control inside a row (a cell button, a template button) makes that row current first.
        ' A click in the selector column toggles that row alone: the cell's own handler then selects only its
        ' row, so the toggled selection is put back once the grid has handled the click.
        Private Sub Rejilla_PreviewMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
            Dim d = TryCast(e.OriginalSource, DependencyObject), celda As DataGridCell = Nothing
            While d IsNot Nothing AndAlso Not TypeOf d Is DataGridRow
                If TypeOf d Is DataGridCell Then celda = CType(d, DataGridCell)
                d = If(TypeOf d Is Visual, VisualTreeHelper.GetParent(d), LogicalTreeHelper.GetParent(d))
            End While
            Dim fila = TryCast(d, DataGridRow)
            If fila Is Nothing OrElse fila.Item Is CollectionView.NewItemPlaceholder Then Return
            If Rejilla.CurrentItem IsNot fila.Item Then Rejilla.CurrentItem = fila.Item
            If celda Is Nothing OrElse celda.Column IsNot selector Then Return
            Dim elegidos = Rejilla.SelectedItems.Cast(Of Object)().ToList()
            If Not elegidos.Remove(fila.Item) Then elegidos.Add(fila.Item)
            Dispatcher.BeginInvoke(DispatcherPriority.Input, New Action(Sub() Selecciona(elegidos)))
        End Sub

        ' ---- editing ----

        Private Sub Rejilla_BeginningEdit(sender As Object, e As DataGridBeginningEditEventArgs)
            If Tabla Is Nothing Then Return
            Dim a As New ShowingEditorEventArgs(Columna(e.Column), e.Row.Item, If(e.Row.Item Is CollectionView.NewItemPlaceholder, NewItemRowHandle, RowHandleDe(e.Row.Item)))
            Tabla.OnShowingEditor(a)
            If a.Cancel Then e.Cancel = True
        End Sub

        Private Sub Rejilla_InitializingNewItem(sender As Object, e As InitializingNewItemEventArgs)
            nuevoItem = e.NewItem
            If Tabla IsNot Nothing Then Tabla.OnInitNewRow(New InitNewRowEventArgs(NewItemRowHandle))
        End Sub

        Private Sub Rejilla_CellEditEnding(sender As Object, e As DataGridCellEditEndingEventArgs)
            If e.EditAction <> DataGridEditAction.Commit OrElse Tabla Is Nothing Then Return
            Dim item = e.Row.Item
            Dim col = Columna(e.Column)
            If col Is Nothing Then Return
            ' CellValueChanged is raised later, on the dispatcher at Background priority, after
            ' the DataGrid's cell edit has ended. DevExpress raises it as the edited value is
            ' posted to the row.
            Dispatcher.BeginInvoke(DispatcherPriority.Background, New Action(Sub() NotificarCambioCelda(item, col)))
        End Sub

        Friend Sub NotificarCambioCelda(item As Object, col As GridColumn)
            If item Is CollectionView.NewItemPlaceholder Then Return
            If Tabla IsNot Nothing Then Tabla.OnCellValueChanged(New CellValueChangedEventArgs(col, item, RowHandleDe(item), LeerValor(item, col.FieldName)))
        End Sub

        ''' <summary>A value picked in the new-item row: a row holding it is added through the collection view, then its cell change is reported.</summary>
        Friend Sub NuevaFilaCon(col As GridColumn, valor As Object)
            If Not Rejilla.CommitEdit(DataGridEditingUnit.Row, True) Then Return
            Dim vista = CType(Rejilla.Items, IEditableCollectionView)
            Dim item = vista.AddNew()
            Rejilla_InitializingNewItem(Rejilla, New InitializingNewItemEventArgs(item))
            EscribirValor(item, col.FieldName, valor)
            vista.CommitNew()
            nuevoItem = Nothing
            NotificarCambioCelda(item, col)
        End Sub

        Private Sub Rejilla_RowEditEnding(sender As Object, e As DataGridRowEditEndingEventArgs)
            If e.EditAction <> DataGridEditAction.Commit Then
                If e.Row.Item Is nuevoItem Then nuevoItem = Nothing
                Return
            End If
            Dim item = e.Row.Item
            If Tabla IsNot Nothing Then
                Dim a As New GridRowValidationEventArgs(item, RowHandleDe(item))
                Tabla.OnValidateRow(a)
                e.Row.ToolTip = If(a.IsValid, Nothing, a.ErrorContent)
                e.Row.Foreground = If(a.IsValid, Rejilla.Foreground, Brushes.Red)
                If Not a.IsValid Then
                    e.Cancel = True
                    Return
                End If
            End If
            Dispatcher.BeginInvoke(DispatcherPriority.Background, New Action(Sub()
                                                                                  If item Is nuevoItem Then nuevoItem = Nothing
                                                                                  If Tabla IsNot Nothing Then Tabla.OnRowUpdated(New RowEventArgs(RowHandleDe(item), item))
                                                                              End Sub))
        End Sub

        ' ---- layout ----

        ''' <summary>Writes the column layout (order, width, visibility) as XML.</summary>
        Public Sub SaveLayoutToStream(stream As Stream)
            ' The stub writes only each column's FieldName, Visible, VisibleIndex and Width under
            ' its own element names. RestoreLayoutFromStream reads only that format, so these
            ' streams do not match the layout XML that DevExpress saves and restores.
            Dim x As New XElement("Columnas")
            For Each c In Columns
                Dim dc = mapa.FirstOrDefault(Function(p) p.Value Is c).Key
                x.Add(New XElement("Columna", New XAttribute("FieldName", If(c.FieldName, "")), New XAttribute("Visible", c.Visible),
                    New XAttribute("VisibleIndex", If(dc Is Nothing, c.VisibleIndex, dc.DisplayIndex)),
                    New XAttribute("Width", If(dc Is Nothing, c.Width.ToString(), dc.ActualWidth.ToString(CultureInfo.InvariantCulture)))))
            Next
            x.Save(stream)
        End Sub

        Public Sub RestoreLayoutFromStream(stream As Stream)
            Dim x = XElement.Load(stream)
            For Each e In x.Elements("Columna")
                ' Columns are matched by FieldName alone. Saved entries with no matching column
                ' are skipped, and columns missing from the stream keep their current settings.
                Dim c = Columns.FirstOrDefault(Function(k) k.FieldName = e.@FieldName)
                If c Is Nothing Then Continue For
                c.Visible = CBool(e.@Visible)
                c.VisibleIndex = CInt(e.@VisibleIndex)
                c.Width = CType(New DataGridLengthConverter().ConvertFromInvariantString(e.@Width), DataGridLength)
            Next
            ReconstruirColumnas()
        End Sub
    End Class

    ''' <summary>A grid column: FieldName, Header, EditSettings (ComboBoxEditSettings, ButtonEditSettings...), CellTemplate.</summary>
    Partial Public Class GridColumn
        Inherits FrameworkContentElement

        Friend Owner As GridControl
        Private _visible As Boolean = True
        Private _visibleIndex As Integer = -1
        Private _width As DataGridLength = DataGridLength.Auto
        Private anchoFijado As Boolean

        Public Property FieldName As String
        Public Property Header As Object
        Public Property EditSettings As BaseEditSettings
        Public Property CellTemplate As DataTemplate
        Public Property Binding As BindingBase
        Public Property [ReadOnly] As Boolean
        Public Property AllowSorting As Boolean = True
        Public Property AllowResizing As Boolean = True
        ''' <summary>
        ''' AllowFiltering and FilterPopupMode, like GroupIndex, GroupInterval and SortMode below,
        ''' are stored but never read. The stub shows no filter buttons, no grouping and no custom
        ''' sorting, unlike DevExpress, where these drive those features.
        ''' </summary>
        Public Property AllowFiltering As Boolean = True
        Public Property FixedWidth As Boolean
        Public Property MinWidth As Double
        Public Property FilterPopupMode As FilterPopupMode
        Public Property HorizontalHeaderContentAlignment As HorizontalAlignment = HorizontalAlignment.Left
        Public Property GroupIndex As Integer = -1
        Public Property GroupInterval As ColumnGroupInterval
        Public Property SortMode As ColumnSortMode
        Public Property TextAlignment As TextAlignment = TextAlignment.Left
        Public Property HorizontalContentAlignment As HorizontalAlignment = HorizontalAlignment.Stretch

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                Cambio()
            End Set
        End Property

        Public Property VisibleIndex As Integer
            Get
                Return _visibleIndex
            End Get
            Set(value As Integer)
                _visibleIndex = value
                Cambio()
            End Set
        End Property

        Public Property Width As DataGridLength
            Get
                Return _width
            End Get
            Set(value As DataGridLength)
                _width = value
                anchoFijado = True
                Cambio()
            End Set
        End Property

        Private Sub Cambio()
            If Owner IsNot Nothing Then Owner.ReconstruirColumnas()
        End Sub

        ''' <summary>The WPF DataGrid column for this column; tipo is the type of the field when known.</summary>
        Friend Overridable Function CrearColumna(tipo As Type, autoWidth As Boolean) As DataGridColumn
            Dim dc As DataGridColumn
            Dim be = TryCast(EditSettings, ButtonEditSettings)
            Dim cb = TryCast(EditSettings, ComboBoxEditSettings)
            Dim enlace As BindingBase = If(Binding, New System.Windows.Data.Binding(FieldName))
            If CellTemplate IsNot Nothing Then
                dc = New DataGridTemplateColumn With {.CellTemplate = CellTemplate}
            ElseIf be IsNot Nothing AndAlso be.Buttons.Count > 0 Then
                Dim f As New FrameworkElementFactory(GetType(CeldaConBotones))
                f.SetValue(CeldaConBotones.ColumnaProperty, Me)
                dc = New DataGridTemplateColumn With {.CellTemplate = New DataTemplate With {.VisualTree = f}}
            ElseIf cb IsNot Nothing Then
                Dim c As New DataGridComboBoxColumn With {.DisplayMemberPath = cb.DisplayMember, .SelectedValuePath = cb.ValueMember}
                If String.IsNullOrEmpty(cb.ValueMember) Then c.SelectedItemBinding = enlace Else c.SelectedValueBinding = enlace
                BindingOperations.SetBinding(c, DataGridComboBoxColumn.ItemsSourceProperty, New System.Windows.Data.Binding("ItemsSource") With {.Source = cb})
                dc = c
            ElseIf tipo IsNot Nothing AndAlso If(Nullable.GetUnderlyingType(tipo), tipo) Is GetType(Boolean) Then
                dc = New DataGridCheckBoxColumn With {.Binding = enlace}
            Else
                Dim estilo As New Style(GetType(TextBlock))
                estilo.Setters.Add(New Setter(TextBlock.TextAlignmentProperty, TextAlignment))
                dc = New DataGridTextColumn With {.Binding = enlace, .ElementStyle = estilo}
            End If
            dc.Header = If(Header, FieldName)
            dc.SortMemberPath = FieldName
            dc.CanUserSort = AllowSorting
            dc.CanUserResize = AllowResizing AndAlso Not FixedWidth
            dc.IsReadOnly = [ReadOnly] OrElse (be IsNot Nothing AndAlso cb Is Nothing AndAlso Not be.IsTextEditable)
            dc.Width = If(anchoFijado, _width, If(autoWidth, New DataGridLength(1, DataGridLengthUnitType.Star), DataGridLength.Auto))
            If MinWidth > 0 Then dc.MinWidth = MinWidth
            Return dc
        End Function
    End Class

    ''' <summary>Cell of a column whose EditSettings has buttons: the value (a list or a text) and the buttons.</summary>
    Friend Class CeldaConBotones
        Inherits DockPanel

        Public Shared ReadOnly ColumnaProperty As DependencyProperty = DependencyProperty.Register("Columna", GetType(GridColumn), GetType(CeldaConBotones),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, CeldaConBotones).Construir(CType(e.NewValue, GridColumn))))

        Private Sub Construir(col As GridColumn)
            Children.Clear()
            If col Is Nothing Then Return
            Dim be = CType(col.EditSettings, ButtonEditSettings)
            For Each bi In be.Buttons
                Dim b = bi.CrearBoton()
                DockPanel.SetDock(b, Dock.Right)
                Children.Add(b)
            Next
            Dim cb = TryCast(be, ComboBoxEditSettings)
            If cb Is Nothing Then
                Dim t As New TextBlock With {.VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(2, 0, 2, 0)}
                t.SetBinding(TextBlock.TextProperty, New Binding(col.FieldName) With {.Mode = BindingMode.OneWay})
                Children.Add(t)
            Else
                Dim lista As New ComboBox With {.DisplayMemberPath = cb.DisplayMember, .SelectedValuePath = cb.ValueMember, .IsEditable = False}
                lista.SetBinding(ItemsControl.ItemsSourceProperty, New Binding("ItemsSource") With {.Source = cb})
                lista.SetBinding(If(String.IsNullOrEmpty(cb.ValueMember), Selector.SelectedItemProperty, Selector.SelectedValueProperty), New Binding(col.FieldName) With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
                AddHandler lista.SelectionChanged, Sub()
                                                       If Not (lista.IsDropDownOpen OrElse lista.IsKeyboardFocusWithin) OrElse col.Owner Is Nothing Then Return
                                                       If DataContext IsNot CollectionView.NewItemPlaceholder Then
                                                           col.Owner.NotificarCambioCelda(DataContext, col)
                                                       ElseIf lista.SelectedItem IsNot Nothing Then
                                                           ' The new-item row holds no row to bind to: the pick becomes a new row.
                                                           Dim valor = If(String.IsNullOrEmpty(cb.ValueMember), lista.SelectedItem, lista.SelectedValue)
                                                           lista.SelectedItem = Nothing
                                                           Dispatcher.BeginInvoke(DispatcherPriority.Background, New Action(Sub() col.Owner.NuevaFilaCon(col, valor)))
                                                       End If
                                                   End Sub
                Children.Add(lista)
            End If
        End Sub
    End Class

    ''' <summary>Base of the views: editing options, the focused row and CommitEditing.</summary>
    Partial Public Class DataViewBase
        Inherits FrameworkContentElement

        Friend DataControlInterno As GridControl
        Private _allowEditing As Boolean = True
        Private _allowSorting As Boolean = True

        Public ReadOnly Property DataControl As DataControlBase
            Get
                Return DataControlInterno
            End Get
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                Return If(DataControlInterno Is Nothing, DataControlBase.InvalidRowHandle, DataControlInterno.FilaActual())
            End Get
            Set(value As Integer)
                If DataControlInterno IsNot Nothing Then DataControlInterno.EnfocarFila(value)
            End Set
        End Property

        Public Function CommitEditing(Optional forceCommit As Boolean = False, Optional cleanError As Boolean = False) As Boolean
            ' forceCommit and cleanError are ignored. The stub only commits the DataGrid's current
            ' row edit and returns True when no grid is attached, whereas in DevExpress these
            ' arguments change how the commit is done.
            Return DataControlInterno Is Nothing OrElse DataControlInterno.ConfirmarEdicion()
        End Function

        Public Function CalcHitInfo(d As DependencyObject) As TableViewHitInfo
            Return If(DataControlInterno Is Nothing, New TableViewHitInfo, DataControlInterno.CalcHitInfo(d))
        End Function

        Protected Sub Aplicar()
            If DataControlInterno IsNot Nothing Then DataControlInterno.AplicarVista()
        End Sub

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(value As Boolean)
                _allowEditing = value
                Aplicar()
            End Set
        End Property

        Public Property AllowSorting As Boolean
            Get
                Return _allowSorting
            End Get
            Set(value As Boolean)
                _allowSorting = value
                Aplicar()
            End Set
        End Property

        ''' <summary>
        ''' NavigationStyle and the properties after it are only stored. Navigation stays the
        ''' DataGrid's own, there is no search panel or total summary, and CellStyle and RowStyle
        ''' are never applied, unlike DevExpress, where each of these takes effect.
        ''' </summary>
        Public Property NavigationStyle As GridViewNavigationStyle = GridViewNavigationStyle.Cell
        Public Property ShowSearchPanelMode As ShowSearchPanelMode
        Public Property AllowScrollAnimation As Boolean
        Public Property AllowPerPixelScrolling As Boolean
        Public Property ShowValidationAttributeErrors As Boolean = True
        Public Property ShowTotalSummary As Boolean
        Public Property CellStyle As Style
        Public Property RowStyle As Style
    End Class

    ''' <summary>The table view: options of the DataGrid and the row/cell events.</summary>
    Partial Public Class TableView
        Inherits DataViewBase

        Private _newItemRowPosition As NewItemRowPosition
        Private _checkBoxSelector As Boolean
        Private _autoWidth As Boolean
        Private _showIndicator As Boolean = True
        Private _hLines As Boolean = True
        Private _vLines As Boolean = True

        Public Event CellValueChanged As CellValueChangedEventHandler
        Public Event InitNewRow As InitNewRowEventHandler
        Public Event RowUpdated As RowEventHandler
        Public Event ValidateRow As GridRowValidationEventHandler
        Public Event ShowingEditor As ShowingEditorEventHandler

        Protected Friend Overridable Sub OnCellValueChanged(e As CellValueChangedEventArgs)
            RaiseEvent CellValueChanged(Me, e)
        End Sub
        Protected Friend Overridable Sub OnInitNewRow(e As InitNewRowEventArgs)
            RaiseEvent InitNewRow(Me, e)
        End Sub
        Protected Friend Overridable Sub OnRowUpdated(e As RowEventArgs)
            RaiseEvent RowUpdated(Me, e)
        End Sub
        Protected Friend Overridable Sub OnValidateRow(e As GridRowValidationEventArgs)
            RaiseEvent ValidateRow(Me, e)
        End Sub
        Protected Friend Overridable Sub OnShowingEditor(e As ShowingEditorEventArgs)
            RaiseEvent ShowingEditor(Me, e)
        End Sub

        Public Property NewItemRowPosition As NewItemRowPosition
            Get
                Return _newItemRowPosition
            End Get
            Set(value As NewItemRowPosition)
                _newItemRowPosition = value
                Aplicar()
            End Set
        End Property

        Public Property ShowCheckBoxSelectorColumn As Boolean
            Get
                Return _checkBoxSelector
            End Get
            Set(value As Boolean)
                _checkBoxSelector = value
                Aplicar()
            End Set
        End Property

        Public Property AutoWidth As Boolean
            Get
                Return _autoWidth
            End Get
            Set(value As Boolean)
                _autoWidth = value
                Aplicar()
            End Set
        End Property

        Public Property ShowIndicator As Boolean
            Get
                Return _showIndicator
            End Get
            Set(value As Boolean)
                _showIndicator = value
                Aplicar()
            End Set
        End Property

        Public Property ShowHorizontalLines As Boolean
            Get
                Return _hLines
            End Get
            Set(value As Boolean)
                _hLines = value
                Aplicar()
            End Set
        End Property

        Public Property ShowVerticalLines As Boolean
            Get
                Return _vLines
            End Get
            Set(value As Boolean)
                _vLines = value
                Aplicar()
            End Set
        End Property

        ''' <summary>
        ''' These options are only stored: the stub draws no group panel and no auto-filter row, and
        ''' it does no grouping. In DevExpress they show those parts of the grid.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowGroupedColumns As Boolean
        Public Property ShowAutoFilterRow As Boolean
        Public Property ShowCellToolTips As Boolean
        Public Property AllowGrouping As Boolean = True
        Public Property ImmediateUpdateRowPosition As Boolean = True
    End Class

End Namespace

Namespace DevExpress.Xpf.Grid.LookUp

    Partial Public Class LookUpEdit
        Inherits DevExpress.Xpf.Editors.ComboBoxEdit
    End Class

End Namespace
