' Stand-in for the outside library DevExpress WPF (DevExpress.Xpf.LayoutControl): LayoutControl, LayoutGroup and
' LayoutItem built on a WPF panel that stacks its children, draws a group frame and shares a label column in each group.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Markup
Imports DevExpress.Xpf.Core

Namespace DevExpress.Xpf.LayoutControl

    Public Enum LayoutGroupView
        Group
        GroupBox
        ''' <summary>
        ''' In this stub, Tabs gets no tab headers: LayoutGroup stacks the children of such a group
        ''' exactly as it does for Group, whereas DevExpress shows each child of a Tabs group on a
        ''' tab of its own.
        ''' </summary>
        Tabs
    End Enum

    Public Enum LayoutItemLabelPosition
        Left
        Top
    End Enum

    ''' <summary>A panel that stacks its children horizontally or vertically (spare width goes to stretching children
    ''' of a horizontal group); with View=GroupBox it draws a frame with Header. Labels of its items share a column.</summary>
    Partial Public Class LayoutGroup
        Inherits Panel

        Private Const Margen As Double = 6

        Public Shared ReadOnly OrientationProperty As DependencyProperty = DependencyProperty.Register("Orientation", GetType(Orientation), GetType(LayoutGroup),
            New FrameworkPropertyMetadata(Orientation.Horizontal, FrameworkPropertyMetadataOptions.AffectsMeasure))
        Public Shared ReadOnly ItemSpaceProperty As DependencyProperty = DependencyProperty.Register("ItemSpace", GetType(Double), GetType(LayoutGroup),
            New FrameworkPropertyMetadata(4.0, FrameworkPropertyMetadataOptions.AffectsMeasure))
        Public Shared ReadOnly ViewProperty As DependencyProperty = DependencyProperty.Register("View", GetType(LayoutGroupView), GetType(LayoutGroup),
            New FrameworkPropertyMetadata(LayoutGroupView.Group, FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender))
        Public Shared ReadOnly HeaderProperty As DependencyProperty = DependencyProperty.Register("Header", GetType(Object), GetType(LayoutGroup),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.AffectsMeasure Or FrameworkPropertyMetadataOptions.AffectsRender))

        Public Sub New()
            System.Windows.Controls.Grid.SetIsSharedSizeScope(Me, True)
        End Sub

        Public Property Orientation As Orientation
            Get
                Return CType(GetValue(OrientationProperty), Orientation)
            End Get
            Set(value As Orientation)
                SetValue(OrientationProperty, value)
            End Set
        End Property

        Public Property ItemSpace As Double
            Get
                Return CDbl(GetValue(ItemSpaceProperty))
            End Get
            Set(value As Double)
                SetValue(ItemSpaceProperty, value)
            End Set
        End Property

        Public Property View As LayoutGroupView
            Get
                Return CType(GetValue(ViewProperty), LayoutGroupView)
            End Get
            Set(value As LayoutGroupView)
                SetValue(ViewProperty, value)
            End Set
        End Property

        Public Property Header As Object
            Get
                Return GetValue(HeaderProperty)
            End Get
            Set(value As Object)
                SetValue(HeaderProperty, value)
            End Set
        End Property

        Private ReadOnly Property Caja As Boolean
            Get
                Return View = LayoutGroupView.GroupBox
            End Get
        End Property

        Private Function TextoCabecera() As FormattedText
            ' A Header that is a UIElement or other object is drawn here only as its ToString
            ' text, in SemiBold black; DevExpress instead presents the Header as content inside
            ' the group box.
            Return New FormattedText(If(Header Is Nothing, "", Header.ToString()), CultureInfo.CurrentCulture, FlowDirection.LeftToRight,
                New Typeface(TextElement.GetFontFamily(Me), FontStyles.Normal, FontWeights.SemiBold, FontStretches.Normal), TextElement.GetFontSize(Me), Brushes.Black, VisualTreeHelper.GetDpi(Me).PixelsPerDip)
        End Function

        Private Function Visibles() As List(Of UIElement)
            Return InternalChildren.Cast(Of UIElement)().Where(Function(c) c.Visibility <> Visibility.Collapsed).ToList()
        End Function

        ''' <summary>Room taken by the frame and header around the children.</summary>
        Private Function Borde() As Thickness
            If Not Caja Then Return New Thickness(0)
            Return New Thickness(Margen, TextoCabecera().Height + 2 + Margen, Margen, Margen)
        End Function

        Protected Overrides Function MeasureOverride(disponible As Size) As Size
            Dim b = Borde()
            Dim dentro As New Size(Math.Max(0, disponible.Width - b.Left - b.Right), Math.Max(0, disponible.Height - b.Top - b.Bottom))
            Dim horizontal = Orientation = Orientation.Horizontal
            Dim total As Size
            Dim hijos = Visibles()
            For Each c In InternalChildren.Cast(Of UIElement)()
                If horizontal Then c.Measure(New Size(Double.PositiveInfinity, dentro.Height)) Else c.Measure(New Size(dentro.Width, Double.PositiveInfinity))
            Next
            For Each c In hijos
                If horizontal Then
                    total.Width += c.DesiredSize.Width
                    total.Height = Math.Max(total.Height, c.DesiredSize.Height)
                Else
                    total.Height += c.DesiredSize.Height
                    total.Width = Math.Max(total.Width, c.DesiredSize.Width)
                End If
            Next
            Dim huecos = Math.Max(0, hijos.Count - 1) * ItemSpace
            If horizontal Then total.Width += huecos Else total.Height += huecos
            If Caja Then total.Width = Math.Max(total.Width, TextoCabecera().Width)
            Return New Size(total.Width + b.Left + b.Right, total.Height + b.Top + b.Bottom)
        End Function

        ''' <summary>Vertical offset of the children (scrolling).</summary>
        Protected Overridable ReadOnly Property Desplazamiento As Double
            Get
                Return 0
            End Get
        End Property

        Protected Overrides Function ArrangeOverride(final As Size) As Size
            Dim b = Borde()
            Dim w = Math.Max(0, final.Width - b.Left - b.Right)
            Dim h = Math.Max(0, final.Height - b.Top - b.Bottom)
            Dim hijos = Visibles()
            Dim pos As Double = 0
            Dim y0 = b.Top - Desplazamiento
            If Orientation = Orientation.Horizontal Then
                Dim estira = Function(c As UIElement) TypeOf c Is FrameworkElement AndAlso CType(c, FrameworkElement).HorizontalAlignment = HorizontalAlignment.Stretch
                Dim estirables = hijos.Where(estira).Count()
                Dim sobra = Math.Max(0, w - hijos.Sum(Function(c) c.DesiredSize.Width) - Math.Max(0, hijos.Count - 1) * ItemSpace)
                For Each c In hijos
                    Dim ancho = c.DesiredSize.Width + If(estirables > 0 AndAlso estira(c), sobra / estirables, 0)
                    c.Arrange(New Rect(b.Left + pos, y0, ancho, h))
                    pos += ancho + ItemSpace
                Next
            Else
                For Each c In hijos
                    c.Arrange(New Rect(b.Left, y0 + pos, w, c.DesiredSize.Height))
                    pos += c.DesiredSize.Height + ItemSpace
                Next
            End If
            For Each c In InternalChildren.Cast(Of UIElement)().Except(hijos)
                c.Arrange(New Rect())
            Next
            Return final
        End Function

        Protected Overrides Sub OnRender(dc As DrawingContext)
            MyBase.OnRender(dc)
            If Not Caja Then Return
            Dim t = TextoCabecera()
            dc.DrawRoundedRectangle(Nothing, New Pen(Brushes.Silver, 1), New Rect(0.5, t.Height / 2 + 0.5, Math.Max(0, ActualWidth - 1), Math.Max(0, ActualHeight - t.Height / 2 - 1)), 3, 3)
            Dim fondo = If(Background, If(TryCast(VisualTreeHelper.GetParent(Me), Panel)?.Background, Brushes.White))
            dc.DrawRectangle(fondo, Nothing, New Rect(Margen, 0, t.Width + 6, t.Height))
            dc.DrawText(t, New Point(Margen + 3, 0))
        End Sub
    End Class

    ''' <summary>The root of a form: a LayoutGroup that scrolls vertically when its children do not fit.</summary>
    Partial Public Class LayoutControl
        Inherits LayoutGroup

        Private ReadOnly barra As New ScrollBar With {.Orientation = Orientation.Vertical, .Visibility = Visibility.Collapsed, .SmallChange = 20}
        Private altoContenido As Double

        ''' <summary>
        ''' Nothing in this stub reads AllowVerticalSizing, so setting it changes no layout; in
        ''' DevExpress it lets the user drag to resize an item's height.
        ''' </summary>
        Public Shared ReadOnly AllowVerticalSizingProperty As DependencyProperty = DependencyProperty.RegisterAttached("AllowVerticalSizing", GetType(Boolean), GetType(LayoutControl))

        Public Sub New()
            ClipToBounds = True
            AddVisualChild(barra)
            AddHandler barra.ValueChanged, Sub() InvalidateArrange()
        End Sub

        Public Shared Function GetAllowVerticalSizing(d As DependencyObject) As Boolean
            Return CBool(d.GetValue(AllowVerticalSizingProperty))
        End Function
        Public Shared Sub SetAllowVerticalSizing(d As DependencyObject, value As Boolean)
            d.SetValue(AllowVerticalSizingProperty, value)
        End Sub

        Protected Overrides ReadOnly Property VisualChildrenCount As Integer
            Get
                Return MyBase.VisualChildrenCount + 1
            End Get
        End Property

        Protected Overrides Function GetVisualChild(index As Integer) As Visual
            Return If(index = MyBase.VisualChildrenCount, barra, MyBase.GetVisualChild(index))
        End Function

        Protected Overrides ReadOnly Property Desplazamiento As Double
            Get
                Return If(barra.Visibility = Visibility.Visible, barra.Value, 0)
            End Get
        End Property

        Protected Overrides Function MeasureOverride(disponible As Size) As Size
            Dim s = MyBase.MeasureOverride(New Size(disponible.Width, Double.PositiveInfinity))
            Dim ancho = SystemParameters.VerticalScrollBarWidth
            If s.Height > disponible.Height AndAlso disponible.Width > ancho Then s = MyBase.MeasureOverride(New Size(disponible.Width - ancho, Double.PositiveInfinity))
            altoContenido = s.Height
            barra.Measure(New Size(ancho, If(Double.IsInfinity(disponible.Height), 0, disponible.Height)))
            Return New Size(Math.Min(s.Width, disponible.Width), Math.Min(s.Height, disponible.Height))
        End Function

        Protected Overrides Function ArrangeOverride(final As Size) As Size
            Dim ancho = SystemParameters.VerticalScrollBarWidth
            Dim desborda = altoContenido > final.Height + 0.5
            barra.Visibility = If(desborda, Visibility.Visible, Visibility.Collapsed)
            If desborda Then
                barra.Maximum = altoContenido - final.Height
                barra.ViewportSize = final.Height
                barra.LargeChange = final.Height
                barra.Arrange(New Rect(final.Width - ancho, 0, ancho, final.Height))
                MyBase.ArrangeOverride(New Size(final.Width - ancho, altoContenido))
            Else
                barra.Value = 0
                MyBase.ArrangeOverride(final)
            End If
            Return final
        End Function

        Protected Overrides Sub OnMouseWheel(e As MouseWheelEventArgs)
            MyBase.OnMouseWheel(e)
            If e.Handled OrElse barra.Visibility <> Visibility.Visible Then Return
            barra.Value = Math.Max(0, Math.Min(barra.Maximum, barra.Value - e.Delta / 3))
            e.Handled = True
        End Sub
    End Class

    Partial Public Class LayoutItemLabel
        Inherits ContentControl
        Public Sub New()
            VerticalAlignment = VerticalAlignment.Center
            Margin = New Thickness(0, 0, 6, 0)
            Focusable = False
        End Sub
    End Class

    ''' <summary>A labelled item: Label on the left (in a column shared by the group) or on top, and one Content.</summary>
    Partial Public Class LayoutItem
        Inherits ContentControl
        Implements IAnfitrion

        Private Shared ReadOnly plantillaItem As ControlTemplate = Plantilla(GetType(LayoutItem))
        Private ReadOnly rejilla As New System.Windows.Controls.Grid
        Private ReadOnly etiqueta As New LayoutItemLabel
        Private ReadOnly presentador As New ContentPresenter

        Public Shared ReadOnly LabelProperty As DependencyProperty = DependencyProperty.Register("Label", GetType(Object), GetType(LayoutItem),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, LayoutItem).Colocar()))
        Public Shared ReadOnly LabelPositionProperty As DependencyProperty = DependencyProperty.Register("LabelPosition", GetType(LayoutItemLabelPosition), GetType(LayoutItem),
            New PropertyMetadata(LayoutItemLabelPosition.Left, Sub(d, e) CType(d, LayoutItem).Colocar()))
        Public Shared ReadOnly LabelStyleProperty As DependencyProperty = DependencyProperty.Register("LabelStyle", GetType(Style), GetType(LayoutItem),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, LayoutItem).etiqueta.Style = CType(e.NewValue, Style)))
        Public Shared ReadOnly ShowLabelProperty As DependencyProperty = DependencyProperty.Register("ShowLabel", GetType(Boolean), GetType(LayoutItem),
            New PropertyMetadata(True, Sub(d, e) CType(d, LayoutItem).Colocar()))
        Public Shared ReadOnly FieldAlignmentProperty As DependencyProperty = DependencyProperty.Register("FieldAlignment", GetType(HorizontalAlignment), GetType(LayoutItem),
            New PropertyMetadata(HorizontalAlignment.Stretch, Sub(d, e) CType(d, LayoutItem).presentador.HorizontalAlignment = CType(e.NewValue, HorizontalAlignment)))

        Public Sub New()
            Template = plantillaItem
            Focusable = False
            rejilla.ColumnDefinitions.Add(New ColumnDefinition With {.Width = GridLength.Auto, .SharedSizeGroup = "Etiquetas"})
            rejilla.ColumnDefinitions.Add(New ColumnDefinition)
            rejilla.RowDefinitions.Add(New RowDefinition With {.Height = GridLength.Auto})
            rejilla.RowDefinitions.Add(New RowDefinition)
            etiqueta.SetBinding(ContentControl.ContentProperty, New Binding("Label") With {.Source = Me})
            presentador.SetBinding(ContentPresenter.ContentProperty, New Binding("Content") With {.Source = Me})
            rejilla.Children.Add(etiqueta)
            rejilla.Children.Add(presentador)
            Colocar()
        End Sub

        Private ReadOnly Property RaizAnfitrion As UIElement Implements IAnfitrion.Raiz
            Get
                Return rejilla
            End Get
        End Property

        Public Property Label As Object
            Get
                Return GetValue(LabelProperty)
            End Get
            Set(value As Object)
                SetValue(LabelProperty, value)
            End Set
        End Property

        Public Property LabelPosition As LayoutItemLabelPosition
            Get
                Return CType(GetValue(LabelPositionProperty), LayoutItemLabelPosition)
            End Get
            Set(value As LayoutItemLabelPosition)
                SetValue(LabelPositionProperty, value)
            End Set
        End Property

        Public Property LabelStyle As Style
            Get
                Return CType(GetValue(LabelStyleProperty), Style)
            End Get
            Set(value As Style)
                SetValue(LabelStyleProperty, value)
            End Set
        End Property

        Public Property ShowLabel As Boolean
            Get
                Return CBool(GetValue(ShowLabelProperty))
            End Get
            Set(value As Boolean)
                SetValue(ShowLabelProperty, value)
            End Set
        End Property

        Public Property FieldAlignment As HorizontalAlignment
            Get
                Return CType(GetValue(FieldAlignmentProperty), HorizontalAlignment)
            End Get
            Set(value As HorizontalAlignment)
                SetValue(FieldAlignmentProperty, value)
            End Set
        End Property

        Private Sub Colocar()
            Dim arriba = LabelPosition = LayoutItemLabelPosition.Top
            etiqueta.Visibility = If(ShowLabel AndAlso Label IsNot Nothing, Visibility.Visible, Visibility.Collapsed)
            System.Windows.Controls.Grid.SetColumnSpan(etiqueta, If(arriba, 2, 1))
            System.Windows.Controls.Grid.SetRow(presentador, If(arriba, 1, 0))
            System.Windows.Controls.Grid.SetRowSpan(presentador, If(arriba, 1, 2))
            System.Windows.Controls.Grid.SetColumn(presentador, If(arriba OrElse etiqueta.Visibility <> Visibility.Visible, 0, 1))
            System.Windows.Controls.Grid.SetColumnSpan(presentador, If(arriba OrElse etiqueta.Visibility <> Visibility.Visible, 2, 1))
        End Sub
    End Class

End Namespace
