' Stand-in for the outside framework tsWPF: its dialogs (saved grid layouts, rich-text template editor,
' report designer panel, splash window), built in code on WPF and the DevExpress stand-in.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports DevExpress.Xpf.RichEdit
Imports DevExpress.XtraRichEdit

Namespace tsWPF

    Friend Module Ventanas
        Function Boton(texto As String, accion As Action) As Button
            Dim b As New Button With {.Content = texto, .Margin = New Thickness(4), .Padding = New Thickness(10, 2, 10, 2)}
            AddHandler b.Click, Sub() accion()
            Return b
        End Function
        ''' <summary>A row of buttons docked at the bottom (or top) of a DockPanel.</summary>
        Function Botonera(dp As DockPanel, arriba As Boolean, ParamArray botones As Button()) As StackPanel
            Dim sp As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = If(arriba, HorizontalAlignment.Left, HorizontalAlignment.Right)}
            For Each b In botones
                sp.Children.Add(b)
            Next
            DockPanel.SetDock(sp, If(arriba, Dock.Top, Dock.Bottom))
            dp.Children.Add(sp)
            Return sp
        End Function
    End Module

    ''' <summary>
    ''' Chooses a saved grid layout (ModoRecuperar) or names the layout to save (a new name, or an existing
    ''' design to overwrite), with "all users"; it can delete a design through EliminarDiseño.
    ''' On OK: _IdDiseño (Nothing for a new name), _Descripcion and _TodosLosUsuarios.
    ''' </summary>
    Public Class dxwDiseñoColumnas
        Inherits Window
        Public _IdDiseño As Integer?
        Public _Descripcion As String
        Public _TodosLosUsuarios As Boolean
        Private ReadOnly lista As New ListBox With {.DisplayMemberPath = "Descripcion", .MinHeight = 150}
        Private ReadOnly tbNombre As New TextBox With {.Margin = New Thickness(0, 4, 0, 4)}
        Private ReadOnly cbTodos As New CheckBox With {.Content = "Disponible para todos los usuarios"}
        Private ReadOnly Recuperar As Boolean
        Private ReadOnly Diseños As List(Of DiseñoGuardado)

        Public Sub New(CodigoAplicacion As String, DescripcionDiseño As String, TodosUsuarios As Boolean, ModoRecuperar As Boolean, Diseños As List(Of DiseñoGuardado), EliminarDiseño As Action(Of Integer))
            Recuperar = ModoRecuperar
            Me.Diseños = If(Diseños, New List(Of DiseñoGuardado)).Where(Function(d) Not String.IsNullOrEmpty(d.Descripcion)).ToList
            Title = If(ModoRecuperar, "Recuperar diseño", "Guardar diseño como") & " - " & CodigoAplicacion
            Width = 380 : Height = 360 : WindowStartupLocation = WindowStartupLocation.CenterScreen
            tbNombre.Text = DescripcionDiseño : cbTodos.IsChecked = TodosUsuarios
            lista.ItemsSource = Me.Diseños
            AddHandler lista.SelectionChanged, Sub()
                                                   Dim d = TryCast(lista.SelectedItem, DiseñoGuardado)
                                                   If d IsNot Nothing Then tbNombre.Text = d.Descripcion : cbTodos.IsChecked = d.TodosLosUsuarios
                                               End Sub
            AddHandler lista.MouseDoubleClick, Sub() Aceptar()
            Dim dp As New DockPanel With {.Margin = New Thickness(8)}
            Botonera(dp, False, Boton("Aceptar", AddressOf Aceptar), Boton("Eliminar", Sub() Eliminar(EliminarDiseño)), Boton("Cancelar", Sub() DialogResult = False))
            If Not ModoRecuperar Then
                DockPanel.SetDock(cbTodos, Dock.Bottom) : dp.Children.Add(cbTodos)
                DockPanel.SetDock(tbNombre, Dock.Bottom) : dp.Children.Add(tbNombre)
            End If
            dp.Children.Add(lista)
            Content = dp
        End Sub

        Private Sub Aceptar()
            If Recuperar Then
                Dim d = TryCast(lista.SelectedItem, DiseñoGuardado)
                If d Is Nothing Then Return
                _IdDiseño = d.idDiseño : _Descripcion = d.Descripcion : _TodosLosUsuarios = d.TodosLosUsuarios
            Else
                If tbNombre.Text.Trim = "" Then
                    MessageBox.Show("Escriba un nombre para el diseño.", Title) : Return
                End If
                _Descripcion = tbNombre.Text.Trim : _TodosLosUsuarios = cbTodos.IsChecked = True
                Dim ex = Diseños.FirstOrDefault(Function(x) String.Equals(x.Descripcion, _Descripcion, StringComparison.CurrentCultureIgnoreCase))
                _IdDiseño = If(ex Is Nothing, CType(Nothing, Integer?), ex.idDiseño)
            End If
            DialogResult = True
        End Sub

        Private Sub Eliminar(EliminarDiseño As Action(Of Integer))
            Dim d = TryCast(lista.SelectedItem, DiseñoGuardado)
            If d Is Nothing OrElse EliminarDiseño Is Nothing Then Return
            If MessageBox.Show("¿Eliminar el diseño """ & d.Descripcion & """?", Title, MessageBoxButton.YesNo) <> MessageBoxResult.Yes Then Return
            EliminarDiseño(d.idDiseño)
            Diseños.Remove(d)
            lista.Items.Refresh()
        End Sub
    End Class

    ''' <summary>
    ''' The template editor: loads the document into a RichEditControl (FormatoCarga), lets CargaDatos set it up
    ''' (mail-merge source), and on "Guardar" hands the document saved in FormatoGuardado to Guardar.
    ''' </summary>
    Public Class dxwEditor
        Inherits Window
        Private ReadOnly rec As New RichEditControl
        Private ReadOnly FormatoGuardado As DocumentFormat

        Public Sub New(Documento As Stream, Guardar As Action(Of MemoryStream), CargaDatos As Action(Of RichEditControl), SoloLectura As Boolean)
            Me.New(Documento, DocumentFormat.OpenXml, DocumentFormat.OpenXml, Guardar, CargaDatos, SoloLectura)
        End Sub

        Public Sub New(Documento As Stream, FormatoCarga As DocumentFormat, FormatoGuardado As DocumentFormat, Guardar As Action(Of MemoryStream), CargaDatos As Action(Of RichEditControl), SoloLectura As Boolean)
            Me.FormatoGuardado = FormatoGuardado
            Title = "Editor de plantillas" : Width = 900 : Height = 700 : WindowStartupLocation = WindowStartupLocation.CenterScreen
            If Documento IsNot Nothing Then rec.LoadDocument(Documento, FormatoCarga)
            If CargaDatos IsNot Nothing Then CargaDatos(rec)
            Dim dp As New DockPanel
            If Not SoloLectura Then
                Botonera(dp, True, Boton("Guardar", Sub()
                                                         Dim ms As New MemoryStream
                                                         rec.SaveDocument(ms, Me.FormatoGuardado)
                                                         ms.Position = 0
                                                         If Guardar IsNot Nothing Then Guardar(ms)
                                                     End Sub), Boton("Cerrar", AddressOf Close))
            End If
            dp.Children.Add(rec)
            Content = dp
        End Sub
    End Class

    ''' <summary>
    ''' The report designer panel of a template: shows the report layout (as text) and on "Guardar" hands the
    ''' layout saved by the report to Guardar with the template id.
    ''' </summary>
    Public Class ucDiseñadorInformes
        Inherits UserControl
        Private ReadOnly Informe As DevExpress.XtraReports.UI.XtraReport
        Private ReadOnly tb As New TextBox With {.AcceptsReturn = True, .AcceptsTab = True, .FontFamily = New System.Windows.Media.FontFamily("Consolas"),
            .VerticalScrollBarVisibility = ScrollBarVisibility.Auto, .HorizontalScrollBarVisibility = ScrollBarVisibility.Auto}

        Public Sub New(Informe As DevExpress.XtraReports.UI.XtraReport, idPlantilla As Integer, Guardar As IRS.Guardar)
            Me.Informe = Informe
            Using ms As New MemoryStream
                Informe.SaveLayout(ms)
                tb.Text = System.Text.Encoding.UTF8.GetString(ms.ToArray)
            End Using
            Dim dp As New DockPanel
            Botonera(dp, True, Boton("Guardar", Sub()
                                                     Me.Informe.LoadLayout(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(tb.Text)))
                                                     Using ms As New MemoryStream
                                                         Me.Informe.SaveLayout(ms)
                                                         Guardar?.Invoke(ms.ToArray, idPlantilla)
                                                     End Using
                                                 End Sub))
            dp.Children.Add(tb)
            Content = dp
        End Sub
    End Class

    ''' <summary>The splash window shown by DXSplashScreen.Show(Of SplashScreenJalberen) during long loads; shows the state given by SetState (its DataContext).</summary>
    Public Class SplashScreenJalberen
        Inherits Window
        Public Sub New()
            WindowStyle = WindowStyle.None : ResizeMode = ResizeMode.NoResize : ShowInTaskbar = False : Topmost = True
            SizeToContent = SizeToContent.WidthAndHeight : WindowStartupLocation = WindowStartupLocation.CenterScreen
            Dim sp As New StackPanel
            Dim tb As New TextBlock With {.FontSize = 16}
            tb.SetBinding(TextBlock.TextProperty, New System.Windows.Data.Binding With {.TargetNullValue = "Cargando..."})
            sp.Children.Add(tb)
            sp.Children.Add(New ProgressBar With {.IsIndeterminate = True, .Height = 8, .Width = 220, .Margin = New Thickness(0, 10, 0, 0)})
            Content = New Border With {.Padding = New Thickness(30), .Background = System.Windows.Media.Brushes.White, .BorderBrush = System.Windows.Media.Brushes.SteelBlue, .BorderThickness = New Thickness(2), .Child = sp}
        End Sub
    End Class

End Namespace
