' Modal picker listing the componentesentidades rows of one entity that have no FechaBaja, and
' reporting the chosen row's idComponente. The caller builds it with a context and entity id,
' shows it, and reads idComponente after a True DialogResult. The button and a double-click both
' run the same accept handler, and loading also closes any open DevExpress splash screen.
Imports System.ComponentModel
Imports System.Windows
Imports bdBELTERIA
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid

Public Class dxwSeleccionaDepartamentooPersona

    Private _bd As gestioncacoaEntities
    Private _idEntidad As Integer

    ''' <summary>
    ''' Set only when the dialog is accepted with a current row; otherwise it keeps the Integer
    ''' default of 0.
    ''' </summary>
    Friend idComponente As Integer

    Private Sub dxwSeleccionaDepartamentooPersona_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            Try
                ' The query is deferred, so it runs against _bd only when the grid enumerates it.
                gc.ItemsSource = From x In _bd.componentesentidades Where (x.idEntidad.Equals(_idEntidad)) AndAlso (Not x.FechaBaja.HasValue)
            Catch ex As Exception
                DXMessageBox.Show(ex.Message, "Error")
            End Try
        Finally
            Try
                ' Any error from closing the splash screen is ignored, so the load handler cannot
                ' fail at this step.
                DXSplashScreen.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub New(bd As gestioncacoaEntities, idEntidad As Integer)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _bd = bd
        _idEntidad = idEntidad
    End Sub

    Private Sub btAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' Without a current row there is nothing to accept.
        If gc.CurrentItem Is Nothing Then Return
        idComponente = CType(gc.CurrentItem, componentesentidades).idComponente
        DialogResult = True
        Close()
    End Sub

    Private Sub btCancelar_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False
        Close()
    End Sub

    Private Sub gc_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        ' The event arguments are not used by the accept handler, so passing Nothing is enough.
        btAceptar_Click(Nothing, Nothing)
    End Sub
End Class
