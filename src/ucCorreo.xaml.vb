Imports DevExpress.XtraReports.UI
Imports tsl5
Imports tsWPF
Imports DevExpress.Xpf.Bars
Imports System.Data.Objects.SqlClient
Imports System.Windows

Partial Public Class ucCorreo
    Inherits tsUserControl

    Private bd As bdBELTERIA.gestioncacoaEntities
    ''' <summary>
    ''' Id of the mail to show. If it is Nothing, EstableceDCPrincipal refuses to load, because the
    ''' control only displays existing mails.
    ''' </summary>
    Private _idCorreo As Integer?
    Public Sub New(Optional idCorreo As Integer? = Nothing)
        MyBase.New()
        _idCorreo = idCorreo


        ' Llamada necesaria para el diseñador.
        InitializeComponent()


        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub
    Private ra As bdBELTERIA.correos
    ''' <summary>
    ''' bd is assigned only in ObtieneBD, so ObtieneBD must run before this method. First throws if
    ''' no mail has the id, and the state is always read-only.
    ''' </summary>
    Public Overrides Function EstableceDCPrincipal(Optional Background As Boolean = False, Optional FuerzaNuevo As Boolean = False, Optional Refrescar As Boolean = False) As tsWPF.Comun.EstadosAplicacion

        If FuerzaNuevo OrElse _idCorreo Is Nothing Then
            Throw New Exception("Aplicación de solo lectura")
        End If
        ra = bd.correos.First(Function(x) x.idCorreo = _idCorreo)
        Estado = tsWPF.Comun.EstadosAplicacion.SoloLectura
        Me.DataContext = ra
        Return tsWPF.Comun.EstadosAplicacion.SoloLectura
    End Function
    Public Overrides Sub EstableceDataContextSecundarios(Optional Background As Boolean = False)
    End Sub
    Public Overrides Sub EstableceTitulo()
        ' ra is set only on the read-only path. For example, id 42 gives the caption "Correo Nº
        ' 42" and the tag "Correo.42".
        If Estado = tsWPF.Comun.EstadosAplicacion.SoloLectura Then
            docpanel.Caption = "Correo Nº " & ra.idCorreo.ToString
            docpanel.Tag = "Correo." & ra.idCorreo.ToString
        Else
            docpanel.Caption = "Correo Nueva"
            docpanel.Tag = "Correo.Nueva"
        End If

    End Sub
    Public Overrides ReadOnly Property idRegistroAplicacionActual As String
        Get

            If Estado = tsWPF.Comun.EstadosAplicacion.Nuevo Then
                Return "Correos.Nuevo"
            Else
                ' Outside the Nuevo state, the id is read from the DataContext, which must already
                ' be a correos row.
                Return "Correos." & DirectCast(Me.DataContext, bdBELTERIA.correos).idCorreo.ToString
            End If
        End Get

    End Property
    Public Overrides ReadOnly Property NombreTablaBase As String
        Get
            Return "Correos"

        End Get

    End Property
    Public Overrides ReadOnly Property DescripcionRegistro As String
        Get
            Return "Correo"
        End Get
    End Property

    Public Overrides Function ObtieneBD() As Object
        bd = bdBELTERIA.Utilidades.NuevaConexion(False, False, "", Nothing)
        Return bd
    End Function

    Public Overrides Function ObtienePermisos() As Permisos
        Return New Permisos With {.Consultar = True}
    End Function
    Private Sub ucCorreo_DespuesGuardar(sender As Object, e As ItemClickEventArgs, OpcionGuardado As Integer) Handles Me.DespuesGuardar
        ' Keeps _idCorreo in step with the saved row, so a reload finds the same mail.
        _idCorreo = ra.idCorreo
    End Sub

#Region "NEW_UC_CORREOS"


    ''' <summary>
    ''' The linked file's bytes are written into a random folder and passed to Process.Start.
    ''' Nothing happens when Fichero is Nothing.
    ''' </summary>
    Private Sub biVerFicheroid_Click(sender As Object, e As RoutedEventArgs)
        Try
            With ra.ficheros
                If .Fichero IsNot Nothing Then
                    Dim Directorio = tsl5.Utilidades.ObtieneDirectorioAleatorio("GestionSOLDEREL")
                    ' GetFileName drops any folder part, so "a\b\doc.pdf" becomes
                    ' Directorio\doc.pdf. The check below exits silently unless the resolved
                    ' folder equals Directorio, compared case-insensitively without the trailing
                    ' backslash.
                    Dim Nf = Directorio & "\" & System.IO.Path.GetFileName(.NombreFichero)
                    Dim DirectorioFichero = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(Nf))
                    If Not String.Equals(DirectorioFichero, System.IO.Path.GetFullPath(Directorio).TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
                        Exit Sub
                    End If
                    tsl5.Utilidades.ByteArrayAFichero(.Fichero, Nf, True)
                    Process.Start(Nf)

                End If
            End With
        Catch ex As Exception
            ' A missing ficheros row or a failure to write or launch the file is reported here.
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error")
        End Try


    End Sub

#End Region

    Public Overrides Sub Cargado()
    End Sub
End Class
