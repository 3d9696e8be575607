' Stand-in for the outside library DevExpress WPF (DevExpress.Xpf.Editors and .Editors.Settings): data editors
' with an EditValue dependency property, built on WPF's TextBox, DatePicker, ComboBox, CheckBox and PasswordBox.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Markup
Imports System.Windows.Media
Imports DevExpress.Xpf.Core
Imports DevExpress.XtraEditors.DXErrorProvider

Namespace DevExpress.Xpf.Editors

    Partial Public Class EditValueChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Delegate Sub EditValueChangedEventHandler(sender As Object, e As EditValueChangedEventArgs)

    Partial Public Class ValidationEventArgs
        Inherits RoutedEventArgs
        Public Sub New(value As Object)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Object
        Public Property IsValid As Boolean = True
        Public Property ErrorContent As Object
        Public Property ErrorType As ErrorType = ErrorType.Critical
        Public Sub SetError(errorContent As Object, Optional errorType As ErrorType = ErrorType.Critical)
            IsValid = False
            Me.ErrorContent = errorContent
            Me.ErrorType = errorType
        End Sub
    End Class

    Public Delegate Sub ValidationEventHandler(sender As Object, e As ValidationEventArgs)

    Public Enum GlyphKind
        None
        User
        Apply
        Cancel
        DropDown
        Edit
        Minus
        Plus
        Refresh
        Search
        Regular
    End Enum

    ''' <summary>Base of the editors: EditValue (two-way), EditValueChanged, Validate (on leaving the editor after a change, or DoValidate).</summary>
    Partial Public Class BaseEdit
        Inherits Control
        Implements IAnfitrion

        Private Shared ReadOnly plantillaBase As ControlTemplate = Plantilla(GetType(BaseEdit))
        Private ReadOnly marco As New Border With {.BorderThickness = New Thickness(1), .BorderBrush = Brushes.Transparent}
        Private _sincronizando As Boolean
        Private pendiente As Boolean

        Public Shared ReadOnly EditValueProperty As DependencyProperty = DependencyProperty.Register("EditValue", GetType(Object), GetType(BaseEdit),
            New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) CType(d, BaseEdit).OnEditValueChanged(e.OldValue, e.NewValue)) With {.DefaultUpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
        Public Shared ReadOnly IsReadOnlyProperty As DependencyProperty = DependencyProperty.Register("IsReadOnly", GetType(Boolean), GetType(BaseEdit),
            New PropertyMetadata(False, Sub(d, e) CType(d, BaseEdit).OnIsReadOnlyChanged()))
        ''' <summary>
        ''' NullText is never passed on to the WPF element, so an empty editor shows no placeholder
        ''' here; DevExpress shows this text while EditValue is empty.
        ''' </summary>
        Public Shared ReadOnly NullTextProperty As DependencyProperty = DependencyProperty.Register("NullText", GetType(String), GetType(BaseEdit))

        Public Event EditValueChanged As EditValueChangedEventHandler
        Public Event Validate As ValidationEventHandler

        Public Sub New()
            Template = plantillaBase
            IsTabStop = False
            Language = XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.IetfLanguageTag)
        End Sub

        Public Property EditValue As Object
            Get
                Return GetValue(EditValueProperty)
            End Get
            Set(value As Object)
                SetValue(EditValueProperty, value)
            End Set
        End Property

        Public Property IsReadOnly As Boolean
            Get
                Return CBool(GetValue(IsReadOnlyProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsReadOnlyProperty, value)
            End Set
        End Property

        Public Property NullText As String
            Get
                Return CStr(GetValue(NullTextProperty))
            End Get
            Set(value As String)
                SetValue(NullTextProperty, value)
            End Set
        End Property

        Public ReadOnly Property HasValidationError As Boolean

        ''' <summary>The WPF element that does the editing (set by each editor).</summary>
        Protected Property Raiz As UIElement
            Get
                Return marco.Child
            End Get
            Set(value As UIElement)
                marco.Child = value
            End Set
        End Property

        Private ReadOnly Property RaizAnfitrion As UIElement Implements IAnfitrion.Raiz
            Get
                Return marco
            End Get
        End Property

        ''' <summary>True while the editor is copying EditValue into its WPF element.</summary>
        Protected ReadOnly Property Sincronizando As Boolean
            Get
                Return _sincronizando
            End Get
        End Property

        Protected Overridable Sub OnEditValueChanged(oldValue As Object, newValue As Object)
            If IsKeyboardFocusWithin Then pendiente = True
            If Not _sincronizando Then
                _sincronizando = True
                Try
                    MostrarValor(newValue)
                Finally
                    _sincronizando = False
                End Try
            End If
            ' The arguments are created empty, so handlers get no old or new value from them and
            ' must read EditValue; in DevExpress these arguments carry OldValue and NewValue.
            RaiseEvent EditValueChanged(Me, New EditValueChangedEventArgs)
        End Sub

        ''' <summary>Shows a new EditValue in the WPF element.</summary>
        Protected Overridable Sub MostrarValor(valor As Object)
        End Sub

        ''' <summary>Shows EditValue again (e.g. when the list of items arrives after the value).</summary>
        Protected Sub Resincronizar()
            _sincronizando = True
            Try
                MostrarValor(EditValue)
            Finally
                _sincronizando = False
            End Try
        End Sub

        ''' <summary>The user changed the WPF element: the value becomes EditValue (bindings keep working).</summary>
        Protected Sub ValorDesdeEditor(valor As Object)
            If _sincronizando Then Return
            _sincronizando = True
            Try
                SetCurrentValue(EditValueProperty, valor)
            Finally
                _sincronizando = False
            End Try
        End Sub

        Protected Overridable Sub OnIsReadOnlyChanged()
        End Sub

        ''' <summary>Raises Validate with the current EditValue and shows the error, if any.</summary>
        Public Overridable Function DoValidate() As Boolean
            pendiente = False
            Dim a As New ValidationEventArgs(EditValue)
            RaiseEvent Validate(Me, a)
            _HasValidationError = Not a.IsValid
            marco.BorderBrush = If(a.IsValid, Brushes.Transparent, Brushes.Red)
            marco.ToolTip = If(a.IsValid, Nothing, a.ErrorContent)
            Return a.IsValid
        End Function

        Protected Overrides Sub OnIsKeyboardFocusWithinChanged(e As DependencyPropertyChangedEventArgs)
            MyBase.OnIsKeyboardFocusWithinChanged(e)
            ' A failed validation here only paints the red border and sets the tooltip, and focus
            ' still leaves the editor; with DevExpress's default InvalidValueBehavior, focus stays
            ' in the editor until the value is valid.
            If Not CBool(e.NewValue) AndAlso pendiente Then DoValidate()
        End Sub

        Protected Overrides Sub OnGotKeyboardFocus(e As KeyboardFocusChangedEventArgs)
            MyBase.OnGotKeyboardFocus(e)
            If e.NewFocus Is Me AndAlso Raiz IsNot Nothing Then
                Dim foco = If(TypeOf Raiz Is Panel, CType(Raiz, Panel).Children.OfType(Of UIElement)().LastOrDefault(Function(c) c.Focusable), Raiz)
                If foco IsNot Nothing Then Keyboard.Focus(foco)
            End If
        End Sub

        Protected Sub EnlazarA(destino As DependencyObject, dp As DependencyProperty, propiedad As String)
            BindingOperations.SetBinding(destino, dp, New Binding(propiedad) With {.Source = Me, .Mode = BindingMode.OneWay})
        End Sub

        Protected Shared Function Texto(valor As Object) As String
            If valor Is Nothing Then Return ""
            If TypeOf valor Is Date Then
                Dim d = CDate(valor)
                Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString(), d.ToString())
            End If
            Return String.Format(CultureInfo.CurrentCulture, "{0}", valor)
        End Function
    End Class

    Partial Public Class TextEdit
        Inherits BaseEdit

        Protected ReadOnly Caja As New TextBox With {.VerticalContentAlignment = VerticalAlignment.Center}

        Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register("Text", GetType(String), GetType(TextEdit),
            New FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) CType(d, TextEdit).OnTextChanged(CStr(e.NewValue))))
        Public Shared ReadOnly TextWrappingProperty As DependencyProperty = TextBox.TextWrappingProperty.AddOwner(GetType(TextEdit))
        Public Shared ReadOnly AcceptsReturnProperty As DependencyProperty = TextBoxBase.AcceptsReturnProperty.AddOwner(GetType(TextEdit))
        Public Shared ReadOnly MaxLengthProperty As DependencyProperty = TextBox.MaxLengthProperty.AddOwner(GetType(TextEdit))
        Public Shared ReadOnly TextAlignmentProperty As DependencyProperty = TextBox.TextAlignmentProperty.AddOwner(GetType(TextEdit))

        Public Sub New()
            Caja.SetBinding(TextBox.TextProperty, New Binding("Text") With {.Source = Me, .Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged})
            EnlazarA(Caja, TextBox.TextWrappingProperty, "TextWrapping")
            EnlazarA(Caja, TextBoxBase.AcceptsReturnProperty, "AcceptsReturn")
            EnlazarA(Caja, TextBox.MaxLengthProperty, "MaxLength")
            EnlazarA(Caja, TextBox.TextAlignmentProperty, "TextAlignment")
            EnlazarA(Caja, Control.HorizontalContentAlignmentProperty, "HorizontalContentAlignment")
            EnlazarA(Caja, Control.VerticalContentAlignmentProperty, "VerticalContentAlignment")
            Raiz = Caja
        End Sub

        Public Property Text As String
            Get
                Return CStr(GetValue(TextProperty))
            End Get
            Set(value As String)
                SetValue(TextProperty, value)
            End Set
        End Property

        Public Property TextWrapping As TextWrapping
            Get
                Return CType(GetValue(TextWrappingProperty), TextWrapping)
            End Get
            Set(value As TextWrapping)
                SetValue(TextWrappingProperty, value)
            End Set
        End Property

        Public Property AcceptsReturn As Boolean
            Get
                Return CBool(GetValue(AcceptsReturnProperty))
            End Get
            Set(value As Boolean)
                SetValue(AcceptsReturnProperty, value)
            End Set
        End Property

        Public Property MaxLength As Integer
            Get
                Return CInt(GetValue(MaxLengthProperty))
            End Get
            Set(value As Integer)
                SetValue(MaxLengthProperty, value)
            End Set
        End Property

        Public Property TextAlignment As TextAlignment
            Get
                Return CType(GetValue(TextAlignmentProperty), TextAlignment)
            End Get
            Set(value As TextAlignment)
                SetValue(TextAlignmentProperty, value)
            End Set
        End Property

        Protected Overridable Sub OnTextChanged(texto As String)
            If Not Sincronizando Then ValorDesdeEditor(texto)
        End Sub

        Protected Overrides Sub MostrarValor(valor As Object)
            SetCurrentValue(TextProperty, Texto(valor))
        End Sub

        Protected Overrides Sub OnIsReadOnlyChanged()
            Caja.IsReadOnly = IsReadOnly
        End Sub
    End Class

    Partial Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            AcceptsReturn = True
            TextWrapping = TextWrapping.Wrap
            Caja.VerticalScrollBarVisibility = ScrollBarVisibility.Auto
            Caja.VerticalContentAlignment = VerticalAlignment.Top
            Caja.MinHeight = 60
        End Sub
    End Class

    ''' <summary>A text editor with buttons (ButtonInfo) on its right.</summary>
    <ContentProperty("Buttons")>
    Partial Public Class ButtonEdit
        Inherits TextEdit

        Private ReadOnly botones As New StackPanel With {.Orientation = Orientation.Horizontal}

        Public Sub New()
            Dim dp As New DockPanel
            DockPanel.SetDock(botones, Dock.Right)
            ' Only the ButtonInfo items in Buttons are shown, and no default button is ever added;
            ' DevExpress's ButtonEdit adds a default button unless AllowDefaultButton is False.
            Raiz = Nothing
            dp.Children.Add(botones)
            dp.Children.Add(Caja)
            Raiz = dp
            AddHandler Buttons.CollectionChanged, Sub()
                                                      botones.Children.Clear()
                                                      For Each b In Buttons
                                                          botones.Children.Add(b.CrearBoton(Me))
                                                      Next
                                                  End Sub
        End Sub

        Public ReadOnly Property Buttons As New ObservableCollection(Of ButtonInfo)
    End Class

    ''' <summary>A button of a ButtonEdit or of ButtonEditSettings; Click is raised when it is pressed.</summary>
    Partial Public Class ButtonInfo
        Inherits FrameworkContentElement

        Public Property GlyphKind As GlyphKind = GlyphKind.Regular
        Public Property Content As Object
        Public Property Command As ICommand
        Public Event Click As RoutedEventHandler

        ''' <summary>Builds a WPF button for this ButtonInfo; the data context is that of where it is shown.</summary>
        Friend Function CrearBoton(Optional fuente As Object = Nothing) As Button
            Dim b As New Button With {.Padding = New Thickness(4, 0, 4, 0), .Focusable = False, .ToolTip = ToolTip}
            b.Content = If(Content, TextoGlyph())
            AddHandler b.Click, Sub(s, e)
                                    If Command IsNot Nothing AndAlso Command.CanExecute(Nothing) Then Command.Execute(Nothing)
                                    RaiseEvent Click(Me, New RoutedEventArgs(ButtonBase.ClickEvent, b))
                                End Sub
            Return b
        End Function

        Private Function TextoGlyph() As String
            Select Case GlyphKind
                Case GlyphKind.Cancel : Return "✕"
                Case GlyphKind.Edit : Return "✎"
                Case GlyphKind.Plus : Return "+"
                Case GlyphKind.Minus : Return "−"
                Case GlyphKind.Apply : Return "✓"
                Case GlyphKind.DropDown : Return "▾"
                Case GlyphKind.Search : Return "🔍"
                Case Else : Return "…"
            End Select
        End Function
    End Class

    Partial Public Class DateEdit
        Inherits BaseEdit

        Protected ReadOnly Fecha As New DatePicker

        Public Sub New()
            AddHandler Fecha.SelectedDateChanged, Sub()
                                                      If Not Sincronizando Then ValorDesdeEditor(Fecha.SelectedDate)
                                                  End Sub
            Raiz = Fecha
        End Sub

        Protected Overrides Sub MostrarValor(valor As Object)
            Dim d As Date? = Nothing
            If valor IsNot Nothing AndAlso Not (TypeOf valor Is String AndAlso CStr(valor) = "") Then
                Try
                    d = System.Convert.ToDateTime(valor, CultureInfo.CurrentCulture)
                Catch
                End Try
            End If
            Fecha.SelectedDate = d
        End Sub

        Protected Overrides Sub OnIsReadOnlyChanged()
            ' Read-only is shown by disabling the DatePicker, so the date cannot be focused or
            ' copied and it is drawn greyed; a read-only DevExpress editor stays enabled and can
            ' be focused.
            Fecha.IsEnabled = Not IsReadOnly
        End Sub
    End Class

    Partial Public Class CheckEdit
        Inherits BaseEdit

        Protected ReadOnly Casilla As New CheckBox With {.VerticalAlignment = VerticalAlignment.Center}

        Public Shared ReadOnly IsCheckedProperty As DependencyProperty = DependencyProperty.Register("IsChecked", GetType(Boolean?), GetType(CheckEdit),
            New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, Sub(d, e) CType(d, CheckEdit).OnIsCheckedChanged(CType(e.NewValue, Boolean?))))
        Public Shared ReadOnly ContentProperty As DependencyProperty = ContentControl.ContentProperty.AddOwner(GetType(CheckEdit))

        Public Event Checked As RoutedEventHandler
        Public Event Unchecked As RoutedEventHandler

        Public Sub New()
            Casilla.SetBinding(ToggleButton.IsCheckedProperty, New Binding("IsChecked") With {.Source = Me, .Mode = BindingMode.TwoWay})
            EnlazarA(Casilla, ContentControl.ContentProperty, "Content")
            SetCurrentValue(EditValueProperty, False)
            Raiz = Casilla
        End Sub

        Public Property IsChecked As Boolean?
            Get
                Return CType(GetValue(IsCheckedProperty), Boolean?)
            End Get
            Set(value As Boolean?)
                SetValue(IsCheckedProperty, value)
            End Set
        End Property

        Public Property Content As Object
            Get
                Return GetValue(ContentProperty)
            End Get
            Set(value As Object)
                SetValue(ContentProperty, value)
            End Set
        End Property

        Private Sub OnIsCheckedChanged(v As Boolean?)
            If Not Sincronizando Then ValorDesdeEditor(v)
            If v.HasValue Then
                If v.Value Then
                    RaiseEvent Checked(Me, New RoutedEventArgs(ToggleButton.CheckedEvent, Me))
                Else
                    RaiseEvent Unchecked(Me, New RoutedEventArgs(ToggleButton.UncheckedEvent, Me))
                End If
            End If
        End Sub

        Protected Overrides Sub MostrarValor(valor As Object)
            Dim b As Boolean? = Nothing
            If valor IsNot Nothing AndAlso Not (TypeOf valor Is String AndAlso CStr(valor) = "") Then
                Try
                    b = System.Convert.ToBoolean(valor)
                Catch
                End Try
            End If
            SetCurrentValue(IsCheckedProperty, b)
        End Sub

        Protected Overrides Sub OnIsReadOnlyChanged()
            ' As in DateEdit, read-only disables the check box rather than only blocking changes,
            ' unlike DevExpress.
            Casilla.IsEnabled = Not IsReadOnly
        End Sub
    End Class

    Partial Public Class BaseEditStyleSettings
        Inherits DependencyObject
    End Class

    Partial Public Class ComboBoxRadioStyleSettings
        Inherits BaseEditStyleSettings
    End Class

    ''' <summary>A drop-down list; EditValue is the ValueMember of the selected item (or the item itself).</summary>
    Partial Public Class ComboBoxEdit
        Inherits BaseEdit

        Protected ReadOnly Lista As New ComboBox With {.VerticalContentAlignment = VerticalAlignment.Center}

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(ComboBoxEdit),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, ComboBoxEdit).OnItemsSourceChanged()))
        Public Shared ReadOnly DisplayMemberProperty As DependencyProperty = DependencyProperty.Register("DisplayMember", GetType(String), GetType(ComboBoxEdit),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, ComboBoxEdit).Lista.DisplayMemberPath = CStr(e.NewValue)))
        Public Shared ReadOnly ValueMemberProperty As DependencyProperty = DependencyProperty.Register("ValueMember", GetType(String), GetType(ComboBoxEdit),
            New PropertyMetadata(Nothing, Sub(d, e) CType(d, ComboBoxEdit).OnItemsSourceChanged()))

        Public Sub New()
            AddHandler Lista.SelectionChanged, Sub()
                                                   If Not Sincronizando AndAlso (Lista.IsDropDownOpen OrElse Lista.IsKeyboardFocusWithin) Then ValorDesdeEditor(ValorSeleccionado())
                                               End Sub
            Raiz = Lista
        End Sub

        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return CStr(GetValue(DisplayMemberProperty))
            End Get
            Set(value As String)
                SetValue(DisplayMemberProperty, value)
            End Set
        End Property

        Public Property ValueMember As String
            Get
                Return CStr(GetValue(ValueMemberProperty))
            End Get
            Set(value As String)
                SetValue(ValueMemberProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' IsTextEditable is not passed on to the WPF ComboBox, which stays non-editable, so the
        ''' user can never type; in DevExpress, where it defaults to True, the user can type in the
        ''' box.
        ''' </summary>
        Public Property IsTextEditable As Boolean = True
        Public Property AutoComplete As Boolean
        ''' <summary>
        ''' StyleSettings is only stored. Even with ComboBoxRadioStyleSettings the editor is still
        ''' drawn as a drop-down here, while DevExpress then shows the items as radio buttons.
        ''' </summary>
        Public Property StyleSettings As BaseEditStyleSettings

        Public Property PopupMaxHeight As Double
            Get
                Return Lista.MaxDropDownHeight
            End Get
            Set(value As Double)
                Lista.MaxDropDownHeight = value
            End Set
        End Property

        Private Function ValorSeleccionado() As Object
            If Lista.SelectedItem Is Nothing Then Return Nothing
            Return If(String.IsNullOrEmpty(ValueMember), Lista.SelectedItem, LeerValor(Lista.SelectedItem, ValueMember))
        End Function

        Private Sub OnItemsSourceChanged()
            Lista.ItemsSource = ComoLista(ItemsSource)
            Lista.SelectedValuePath = ValueMember
            Resincronizar()
        End Sub

        Protected Overrides Sub MostrarValor(valor As Object)
            Dim v = If(valor Is Nothing, Nothing, valor.ToString())
            Lista.SelectedItem = If(valor Is Nothing OrElse Lista.ItemsSource Is Nothing, Nothing, Lista.Items.Cast(Of Object)().FirstOrDefault(
                Function(i) If(String.IsNullOrEmpty(ValueMember), Object.Equals(i, valor), Object.Equals(LeerValor(i, ValueMember), valor) OrElse v = String.Format("{0}", LeerValor(i, ValueMember)))))
        End Sub

        Protected Overrides Sub OnIsReadOnlyChanged()
            ' Disabled rather than read-only, as in DateEdit, so a read-only list cannot be
            ' focused; DevExpress keeps it enabled.
            Lista.IsEnabled = Not IsReadOnly
        End Sub
    End Class

    Partial Public Class PasswordBoxEdit
        Inherits BaseEdit

        Protected ReadOnly Clave As New PasswordBox With {.VerticalContentAlignment = VerticalAlignment.Center}

        Public Sub New()
            AddHandler Clave.PasswordChanged, Sub()
                                                  If Not Sincronizando Then ValorDesdeEditor(Clave.Password)
                                              End Sub
            Raiz = Clave
        End Sub

        Protected Overrides Sub MostrarValor(valor As Object)
            Dim s = If(valor Is Nothing, "", valor.ToString())
            If Clave.Password <> s Then Clave.Password = s
        End Sub

        Protected Overrides Sub OnIsReadOnlyChanged()
            ' Read-only disables the PasswordBox here, unlike DevExpress, which leaves a read-only
            ' editor enabled.
            Clave.IsEnabled = Not IsReadOnly
        End Sub
    End Class

End Namespace

Namespace DevExpress.Xpf.Editors.Settings

    ''' <summary>Editor description used by grid columns and bar items; the grid builds the cell editor from it.</summary>
    Partial Public Class BaseEditSettings
        Inherits FrameworkContentElement
        Public Property NullText As String
    End Class

    Partial Public Class TextEditSettings
        Inherits BaseEditSettings
    End Class

    Partial Public Class ButtonEditSettings
        Inherits TextEditSettings
        Public ReadOnly Property Buttons As New ObservableCollection(Of ButtonInfo)
        Public Property AllowDefaultButton As Boolean = True
        Public Property IsTextEditable As Boolean = True
    End Class

    Partial Public Class ComboBoxEditSettings
        Inherits ButtonEditSettings

        Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register("ItemsSource", GetType(Object), GetType(ComboBoxEditSettings))

        Public Property ItemsSource As Object
            Get
                Return GetValue(ItemsSourceProperty)
            End Get
            Set(value As Object)
                SetValue(ItemsSourceProperty, value)
            End Set
        End Property

        Public Property DisplayMember As String
        Public Property ValueMember As String
        Public Property AutoComplete As Boolean
        Public Property IncrementalFiltering As Boolean?
        Public Property FilterCondition As DevExpress.Data.Filtering.FilterCondition?
    End Class

End Namespace
