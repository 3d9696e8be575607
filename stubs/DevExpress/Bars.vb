' Stand-in for the outside library DevExpress WPF (DevExpress.Xpf.Bars): toolbar items that show themselves as WPF
' buttons, labels and editors, so that a host can place them in any panel or ToolBar.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Media
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors.Settings

Namespace DevExpress.Xpf.Bars

    Partial Public Class ItemClickEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    ''' <summary>Base of the bar items: Content is the caption; IsVisible shows or hides the item; ItemClick.</summary>
    Partial Public Class BarItem
        Inherits ContentControl
        Implements IAnfitrion

        Private Shared ReadOnly plantillaItem As ControlTemplate = Plantilla(GetType(BarItem))

        Public Event ItemClick As ItemClickEventHandler

        Public Sub New()
            Template = plantillaItem
            Focusable = False
            VerticalAlignment = VerticalAlignment.Center
            Margin = New Thickness(2, 0, 2, 0)
        End Sub

        ''' <summary>The WPF element that shows the item (set by each item type).</summary>
        Protected Property Raiz As UIElement

        Private ReadOnly Property RaizAnfitrion As UIElement Implements IAnfitrion.Raiz
            Get
                Return Raiz
            End Get
        End Property

        Public Shadows Property IsVisible As Boolean
            Get
                Return Visibility = Visibility.Visible
            End Get
            Set(value As Boolean)
                Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
            End Set
        End Property

        Protected Overridable Sub OnItemClick()
            RaiseEvent ItemClick(Me, New ItemClickEventArgs)
        End Sub

        Protected Function Titulo() As ContentPresenter
            Dim cp As New ContentPresenter With {.VerticalAlignment = VerticalAlignment.Center}
            cp.SetBinding(ContentPresenter.ContentProperty, New Binding("Content") With {.Source = Me})
            Return cp
        End Function
    End Class

    Partial Public Class BarButtonItem
        Inherits BarItem

        Public Sub New()
            Dim b As New Button With {.Content = Titulo(), .Focusable = False, .Padding = New Thickness(4, 2, 4, 2)}
            AddHandler b.Click, Sub() OnItemClick()
            Raiz = b
        End Sub
    End Class

    Partial Public Class BarStaticItem
        Inherits BarItem
        Public Sub New()
            Raiz = Titulo()
        End Sub
    End Class

    ''' <summary>A bar item with an editor described by EditSettings (a list or a text) bound to EditValue.</summary>
    Partial Public Class BarEditItem
        Inherits BarItem

        Private ReadOnly panel As New StackPanel With {.Orientation = Orientation.Horizontal}
        Private _settings As BaseEditSettings

        Public Shared ReadOnly EditValueProperty As DependencyProperty = DependencyProperty.Register("EditValue", GetType(Object), GetType(BarEditItem),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

        Public Sub New()
            Raiz = panel
            EditSettings = New TextEditSettings
        End Sub

        Public Property EditValue As Object
            Get
                Return GetValue(EditValueProperty)
            End Get
            Set(value As Object)
                SetValue(EditValueProperty, value)
            End Set
        End Property

        Public Property EditWidth As Double = 150

        Public Property EditSettings As BaseEditSettings
            Get
                Return _settings
            End Get
            Set(value As BaseEditSettings)
                _settings = value
                Construir()
            End Set
        End Property

        Private Sub Construir()
            panel.Children.Clear()
            panel.Children.Add(Titulo())
            Dim valor = New Binding("EditValue") With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged}
            Dim editor As FrameworkElement
            Dim cb = TryCast(_settings, ComboBoxEditSettings)
            If cb IsNot Nothing Then
                Dim lista As New ComboBox With {.DisplayMemberPath = cb.DisplayMember, .SelectedValuePath = cb.ValueMember}
                lista.SetBinding(ItemsControl.ItemsSourceProperty, New Binding("ItemsSource") With {.Source = cb})
                lista.SetBinding(If(String.IsNullOrEmpty(cb.ValueMember), Selector.SelectedItemProperty, Selector.SelectedValueProperty), valor)
                editor = lista
            Else
                ' Every settings type except ComboBoxEditSettings, ButtonEditSettings included,
                ' gets a plain TextBox here, so the settings' Buttons are never shown; in
                ' DevExpress a bar edit item shows the buttons of its ButtonEditSettings.
                editor = New TextBox
                editor.SetBinding(TextBox.TextProperty, valor)
            End If
            editor.Margin = New Thickness(3, 0, 0, 0)
            ' EditWidth is read only when the editor is built, which happens when EditSettings is
            ' set, so changing it later leaves the old width; in DevExpress the editor follows
            ' EditWidth whenever it changes.
            editor.Width = EditWidth
            panel.Children.Add(editor)
        End Sub
    End Class

End Namespace
