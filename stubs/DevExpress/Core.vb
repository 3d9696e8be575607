' Stand-in for the outside library DevExpress WPF (DevExpress.Xpf.Core): windows, message box, splash screen,
' tab control, theme helper and the collection type, built on WPF's own controls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace DevExpress.Xpf.Core

    Partial Public Class DXWindow
        Inherits Window
    End Class

    Partial Public Class DXTabControl
        Inherits TabControl
    End Class

    Partial Public Class DXTabItem
        Inherits TabItem
    End Class

    Partial Public Class ObservableCollectionCore(Of T)
        Inherits ObservableCollection(Of T)
    End Class

    Partial Public Class ApplicationThemeHelper
        ' Only kept: the stand-in draws with the system theme.
        Public Shared Property ApplicationThemeName As String
    End Class

    Partial Public Class DXMessageBox
        Public Shared Function Show(messageBoxText As String, Optional caption As String = "", Optional button As MessageBoxButton = MessageBoxButton.OK, Optional icon As MessageBoxImage = MessageBoxImage.None) As MessageBoxResult
            Dim owner = If(Application.Current Is Nothing, Nothing, Application.Current.Windows.OfType(Of Window)().FirstOrDefault(Function(w) w.IsActive))
            If owner Is Nothing Then Return MessageBox.Show(messageBoxText, caption, button, icon)
            Return MessageBox.Show(owner, messageBoxText, caption, button, icon)
        End Function
    End Class

    Public Enum SplashScreenClosingMode
        [Default]
        OnParentClosed
        ManualClose
    End Enum

    ''' <summary>Legacy static splash screen API: one window of type T shown on the UI thread; SetState hands the state to its DataContext.</summary>
    Partial Public Class DXSplashScreen
        Private Shared ventana As Window

        Public Shared ReadOnly Property IsActive As Boolean
            Get
                Return ventana IsNot Nothing
            End Get
        End Property

        Public Shared Sub Show(Of T As Window)(Optional startupLocation As WindowStartupLocation = WindowStartupLocation.CenterScreen, Optional owner As Window = Nothing, Optional closingMode As SplashScreenClosingMode = SplashScreenClosingMode.Default)
            Close()
            Dim w = CType(Activator.CreateInstance(GetType(T)), Window)
            w.WindowStartupLocation = If(owner Is Nothing AndAlso startupLocation = WindowStartupLocation.CenterOwner, WindowStartupLocation.CenterScreen, startupLocation)
            If owner IsNot Nothing Then w.Owner = owner
            w.ShowInTaskbar = False
            w.Topmost = True
            ventana = w
            w.Show()
            Refrescar()
        End Sub

        Public Shared Sub SetState(state As Object)
            If ventana Is Nothing Then Return
            ventana.DataContext = state
            Refrescar()
        End Sub

        Public Shared Sub Close()
            Dim w = ventana
            ventana = Nothing
            If w IsNot Nothing Then w.Close()
        End Sub

        ' Lets the splash paint while the caller keeps the UI thread busy.
        Private Shared Sub Refrescar()
            Try
                ventana.Dispatcher.Invoke(Sub()
                                          End Sub, Threading.DispatcherPriority.Background)
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>Helpers shared by the stand-in controls.</summary>
    Friend Interface IAnfitrion
        ReadOnly Property Raiz As UIElement
    End Interface

    ''' <summary>Root of the default template of the stand-in controls: shows the element its templated parent builds in code.</summary>
    Friend Class Anfitrion
        Inherits Decorator
        Protected Overrides Function MeasureOverride(constraint As Size) As Size
            If Child Is Nothing AndAlso TypeOf TemplatedParent Is IAnfitrion Then
                Dim r = CType(TemplatedParent, IAnfitrion).Raiz
                Dim anterior = TryCast(LogicalTreeHelper.GetParent(r), Decorator)
                If anterior IsNot Nothing Then anterior.Child = Nothing
                Child = r
            End If
            Return MyBase.MeasureOverride(constraint)
        End Function
    End Class

    Friend Module Util
        Function Plantilla(tipo As Type) As ControlTemplate
            Dim t As New ControlTemplate(tipo) With {.VisualTree = New FrameworkElementFactory(GetType(Anfitrion))}
            t.Seal()
            Return t
        End Function

        ''' <summary>A data source as an enumerable (IListSource such as an EF ObjectQuery is unwrapped).</summary>
        Function ComoLista(o As Object) As IEnumerable
            If TypeOf o Is IListSource Then Return CType(o, IListSource).GetList()
            Return TryCast(o, IEnumerable)
        End Function

        Private Function Propiedad(t As Type, nombre As String) As PropertyInfo
            Return t.GetProperty(nombre, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        End Function

        ''' <summary>Reads a dotted property path from an object (case-insensitive); Nothing when a step is missing.</summary>
        Function LeerValor(obj As Object, ruta As String) As Object
            If String.IsNullOrEmpty(ruta) Then Return obj
            For Each parte In ruta.Split("."c)
                If obj Is Nothing Then Return Nothing
                Dim p = Propiedad(obj.GetType(), parte)
                If p Is Nothing Then Return Nothing
                obj = p.GetValue(obj, Nothing)
            Next
            Return obj
        End Function

        ''' <summary>Writes a dotted property path, converting the value to the property's type.</summary>
        Sub EscribirValor(obj As Object, ruta As String, valor As Object)
            Dim i = ruta.LastIndexOf("."c)
            If i > 0 Then obj = LeerValor(obj, ruta.Substring(0, i)) : ruta = ruta.Substring(i + 1)
            If obj Is Nothing Then Return
            Dim p = Propiedad(obj.GetType(), ruta)
            If p Is Nothing OrElse Not p.CanWrite Then Return
            p.SetValue(obj, Convertir(valor, p.PropertyType), Nothing)
        End Sub

        Function Convertir(valor As Object, tipo As Type) As Object
            Dim baseT = If(Nullable.GetUnderlyingType(tipo), tipo)
            If valor Is Nothing OrElse (TypeOf valor Is String AndAlso CStr(valor) = "" AndAlso baseT IsNot GetType(String)) Then
                Return If(tipo.IsValueType AndAlso Nullable.GetUnderlyingType(tipo) Is Nothing, Activator.CreateInstance(tipo), Nothing)
            End If
            If baseT.IsInstanceOfType(valor) Then Return valor
            If baseT.IsEnum Then Return [Enum].ToObject(baseT, valor)
            Return System.Convert.ChangeType(valor, baseT, Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>Type of a dotted property path on an item type, or Nothing.</summary>
        Function TipoRuta(t As Type, ruta As String) As Type
            If t Is Nothing OrElse String.IsNullOrEmpty(ruta) Then Return Nothing
            For Each parte In ruta.Split("."c)
                Dim p = Propiedad(t, parte)
                If p Is Nothing Then Return Nothing
                t = p.PropertyType
            Next
            Return t
        End Function

        ''' <summary>True when the last property of a dotted path has no setter.</summary>
        Function SoloLectura(t As Type, ruta As String) As Boolean
            If t Is Nothing OrElse String.IsNullOrEmpty(ruta) Then Return False
            Dim padre = If(ruta.Contains("."), TipoRuta(t, ruta.Substring(0, ruta.LastIndexOf("."c))), t)
            Dim p = If(padre Is Nothing, Nothing, Propiedad(padre, ruta.Substring(ruta.LastIndexOf("."c) + 1)))
            Return p IsNot Nothing AndAlso Not p.CanWrite
        End Function
    End Module

End Namespace
