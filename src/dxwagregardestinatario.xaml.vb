Imports DevExpress.Xpf.Core
Imports DevExpress.Xpf.Editors
Imports DevExpress.Xpf.Grid
Imports DevExpress.Xpf.Core.TypeConverters
Imports tsWPF
Imports System.Windows

Partial Public Class dxwAgregarDestinatario

    Dim _bd As bdBELTERIA.gestioncacoaEntities
    Dim _Existentes As List(Of Integer)

    ''' <summary>
    ''' Until the user accepts, this holds every person flagged ReceptorRegistroEntrada, sorted by
    ''' ApellidosNombre. After Aceptar it holds only the selected people, so callers read it once
    ''' DialogResult is True.
    ''' </summary>
    Friend lp As List(Of bdBELTERIA.personas)
    Private Sub dxwAgregar_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Try

            lp = _bd.personas.Where(Function(x) x.ReceptorRegistroEntrada).ToList.OrderBy(Function(x) x.ApellidosNombre).ToList

            lp = lp.OrderBy(Function(x) x.ApellidosNombre).ToList

            gc.ItemsSource = lp

            Dim Fila As Integer
            ' Fila counts positions in lp, and people whose idPersona is in _Existentes start
            ' selected. Each list index is turned into a row handle because grid order can differ
            ' from lp, so item Fila 2 need not be visual row 2.
            For Each Participante In lp
                If _Existentes.Any(Function(x) x = Participante.idPersona) Then
                    Dim rh = gc.GetRowHandleByListIndex(Fila)

                    gc.SelectItem(rh)

                End If

                Fila = Fila + 1
            Next


        Catch ex As Exception
            DXMessageBox.Show(ex.Message, "Error")
        Finally
            Try
                ' Errors from closing the splash screen are swallowed, so load failures still end
                ' here quietly.
                DXSplashScreen.Close()
            Catch
            End Try
        End Try
    End Sub

    Public Sub New(bd As bdBELTERIA.gestioncacoaEntities, Existentes As List(Of Integer))
        MyBase.New()
        Me.InitializeComponent()
        _bd = bd
        _Existentes = Existentes
    End Sub

    Private Sub btAceptar_Click(sender As Object, e As RoutedEventArgs)
        lp = gc.ElementosSeleccionados.Cast(Of bdBELTERIA.personas).ToList

        Me.DialogResult = True
        Me.Close()

    End Sub


    Private Sub btCancelar_Click(sender As Object, e As RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()

    End Sub
End Class
