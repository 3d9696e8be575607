' Modal picker for an entidades row: it shows the list passed to the constructor or, when none was
' given, every entity in the context without a FechaBaja. After a True DialogResult the caller
' reads the selection from Ent, and a double-click runs the accept handler. Loading also closes
' any DevExpress splash screen, ignoring errors from that close.
Imports System.ComponentModel
Imports System.Windows
Imports bdBELTERIA
Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Grid

Public Class dxwSeleccionaEntidad

    Private _bd As gestioncacoaEntities
    Private _Ents As List(Of entidades)

    ''' <summary>
    ''' Stays Nothing unless the dialog is accepted with a current row.
    ''' </summary>
    Friend Ent As entidades

    Private Sub dxwSeleccionaEntidad_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try
            ' An empty supplied list is still shown as is; only Nothing falls back to the query.
            If _Ents Is Nothing Then
                gc.ItemsSource = From x In _bd.entidades Where (Not x.FechaBaja.HasValue)
            Else
                gc.ItemsSource = _Ents
            End If
        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        Finally
            Try
                DXSplashScreen.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub New(bd As gestioncacoaEntities, Optional ByVal Ents As List(Of entidades) = Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _bd = bd
        _Ents = Ents

    End Sub

    Private Sub btAceptar_Click(sender As Object, e As RoutedEventArgs)
        ' Without a current row there is nothing to accept.
        If gc.CurrentItem Is Nothing Then Return
        Ent = CType(gc.CurrentItem, entidades)

        DialogResult = True
        Close()
    End Sub

    Private Sub btCancelar_Click(sender As Object, e As RoutedEventArgs)
        DialogResult = False
        Close()
    End Sub

    Private Sub gc_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        btAceptar_Click(Nothing, Nothing)
    End Sub
End Class
