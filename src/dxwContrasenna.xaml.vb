' Dialog window that closes with DialogResult True from its first button and False from its
' second, and puts keyboard focus in pbeContrasenna on load so typing starts there.
Imports System.Windows

Public Class dxwContrasenna

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        DialogResult = True
        Close()
    End Sub

    Private Sub Button2_Click(sender As Object, e As RoutedEventArgs) Handles Button2.Click
        DialogResult = False
        Close()
    End Sub

    Private Sub dxwContrasenna_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        pbeContrasenna.Focus()
    End Sub
End Class
