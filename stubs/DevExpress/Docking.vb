' Stand-in for the outside library DevExpress WPF (DevExpress.Xpf.Docking): DockLayoutManager, layout groups and
' panels; a DocumentGroup shows its DocumentPanels as closable tabs of a WPF TabControl.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Markup
Imports System.Windows.Media

Namespace DevExpress.Xpf.Docking

    Public Enum ClosingBehavior
        [Default]
        HideToClosedPanelsCollection
        ImmediatelyRemove
    End Enum

    ''' <summary>Base of panels and groups: Caption and closing option.</summary>
    Partial Public Class BaseLayoutItem
        Inherits ContentControl

        Friend Grupo As LayoutGroup

        Public Shared ReadOnly CaptionProperty As DependencyProperty = DependencyProperty.Register("Caption", GetType(Object), GetType(BaseLayoutItem))

        Public Property Caption As Object
            Get
                Return GetValue(CaptionProperty)
            End Get
            Set(value As Object)
                SetValue(CaptionProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Only stored. The tab's close button removes the panel from Items whatever this holds,
        ''' while in DevExpress this value decides whether a closed panel is hidden in the closed
        ''' panels collection or removed at once.
        ''' </summary>
        Public Property ClosingBehavior As ClosingBehavior
    End Class

    Partial Public Class DocumentPanel
        Inherits BaseLayoutItem
    End Class

    ''' <summary>A group of layout items placed side by side (Orientation), sharing its room equally.</summary>
    <ContentProperty("Items")>
    Partial Public Class LayoutGroup
        Inherits BaseLayoutItem

        Public Sub New()
            AddHandler Items.CollectionChanged, AddressOf Items_CollectionChanged
            Focusable = False
        End Sub

        Public ReadOnly Property Items As New ObservableCollection(Of BaseLayoutItem)
        Public Property Orientation As Orientation = Orientation.Horizontal

        Private Sub Items_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
            If e.OldItems IsNot Nothing Then
                For Each i As BaseLayoutItem In e.OldItems
                    If i.Grupo Is Me Then i.Grupo = Nothing
                Next
            End If
            If e.NewItems IsNot Nothing Then
                For Each i As BaseLayoutItem In e.NewItems
                    i.Grupo = Me
                Next
            End If
            OnItemsChanged(e)
        End Sub

        Protected Overridable Sub OnItemsChanged(e As NotifyCollectionChangedEventArgs)
            Dim g As New System.Windows.Controls.Grid
            Content = Nothing
            For Each i In Items
                Dim p = TryCast(VisualTreeHelper.GetParent(i), System.Windows.Controls.Grid)
                If p IsNot Nothing Then p.Children.Remove(i)
                If Orientation = Orientation.Horizontal Then
                    g.ColumnDefinitions.Add(New ColumnDefinition)
                    System.Windows.Controls.Grid.SetColumn(i, g.ColumnDefinitions.Count - 1)
                Else
                    g.RowDefinitions.Add(New RowDefinition)
                    System.Windows.Controls.Grid.SetRow(i, g.RowDefinitions.Count - 1)
                End If
                g.Children.Add(i)
            Next
            Content = g
        End Sub

        ''' <summary>Shows the item (in a DocumentGroup, selects its tab).</summary>
        Friend Overridable Sub Mostrar(item As BaseLayoutItem)
        End Sub
    End Class

    ''' <summary>Documents shown as tabs; each tab has a close button.</summary>
    Partial Public Class DocumentGroup
        Inherits LayoutGroup

        Private ReadOnly pestañas As New TabControl
        Private ReadOnly mapa As New Dictionary(Of BaseLayoutItem, TabItem)

        Public Sub New()
            Content = pestañas
        End Sub

        Protected Overrides Sub OnItemsChanged(e As NotifyCollectionChangedEventArgs)
            For Each par In mapa.Where(Function(p) Not Items.Contains(p.Key)).ToList()
                par.Value.Content = Nothing
                pestañas.Items.Remove(par.Value)
                mapa.Remove(par.Key)
            Next
            For Each i In Items.Where(Function(x) Not mapa.ContainsKey(x)).ToList()
                Dim titulo As New TextBlock With {.VerticalAlignment = VerticalAlignment.Center}
                titulo.SetBinding(TextBlock.TextProperty, New Binding("Caption") With {.Source = i})
                Dim btCerrar As New Button With {.Content = "×", .Margin = New Thickness(6, 0, 0, 0), .Padding = New Thickness(3, 0, 3, 0), .Focusable = False}
                Dim panel = i
                ' The panel is removed straight away and no closing event is raised, so nothing
                ' can cancel the close; DevExpress's DockLayoutManager first raises
                ' DockItemClosing, whose handler can keep the panel open.
                AddHandler btCerrar.Click, Sub() Items.Remove(panel)
                Dim cabecera As New StackPanel With {.Orientation = Orientation.Horizontal}
                cabecera.Children.Add(titulo)
                cabecera.Children.Add(btCerrar)
                Dim t As New TabItem With {.Header = cabecera, .Content = i}
                mapa(i) = t
                pestañas.Items.Add(t)
                pestañas.SelectedItem = t
            Next
        End Sub

        Friend Overrides Sub Mostrar(item As BaseLayoutItem)
            Dim t As TabItem = Nothing
            If mapa.TryGetValue(item, t) Then pestañas.SelectedItem = t
        End Sub
    End Class

    ''' <summary>Activates the items of a DockLayoutManager.</summary>
    Partial Public Class DockController
        Public Sub New(manager As DockLayoutManager)
        End Sub

        Public Sub Activate(item As BaseLayoutItem)
            If item Is Nothing Then Return
            If item.Grupo IsNot Nothing Then item.Grupo.Mostrar(item)
            item.Focus()
        End Sub
    End Class

    ''' <summary>The docking root: shows LayoutRoot and owns the DockController.</summary>
    <ContentProperty("LayoutRoot")>
    Partial Public Class DockLayoutManager
        Inherits ContentControl

        Public Sub New()
            DockController = New DockController(Me)
            Focusable = False
        End Sub

        Public ReadOnly Property DockController As DockController

        Public Property LayoutRoot As LayoutGroup
            Get
                Return TryCast(Content, LayoutGroup)
            End Get
            Set(value As LayoutGroup)
                Content = value
            End Set
        End Property
    End Class

End Namespace
