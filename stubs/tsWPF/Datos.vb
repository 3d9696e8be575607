' Stand-in for the outside framework tsWPF: the data types the screens exchange with it
' (permissions, templates, saved grid layouts, validation errors, actions) and the search helper.
Namespace tsWPF

    ''' <summary>What the user may do in a screen; the hosts enable their buttons from it.</summary>
    Public Class Permisos
        Public Property Consultar As Boolean
        Public Property Nuevos As Boolean
        Public Property Modificar As Boolean
        Public Property Eliminar As Boolean
        Public Property Impresion As Boolean
        Public Property Exportar As Boolean
        Public Property Otros As Boolean
    End Class

    ''' <summary>A printable template offered in the print list of a screen.</summary>
    Public Class Plantilla
        Public Property idPlantilla As Integer
        Public Property Descripcion As String
    End Class

    ''' <summary>A named grid layout saved by a user (or for all users).</summary>
    Public Class DiseñoGuardado
        Public Property idDiseño As Integer
        Public Property Descripcion As String
        Public Property TodosLosUsuarios As Boolean
    End Class

    ''' <summary>What the layout callback (the app's Comun.Diseño) is asked to do. ELIMINAR deletes the user's working layout.</summary>
    Public Enum OperacionDiseñoEnum
        DESERIALIZAGRID
        GRABAR
        GRABARCOMO
        RECUPERAR
        ELIMINAR
    End Enum

    ''' <summary>A validation error raised against a control; Clave identifies it for EliminaError.</summary>
    Public Class ErrorValidacion
        Public Property Clave As String
        Public Property Control As Object
        Public Property Mensaje As String

        Public Sub New(Clave As String, Control As Object, Mensaje As String, Optional Datos As Object = Nothing, Optional Tipo As DevExpress.XtraEditors.DXErrorProvider.ErrorType = DevExpress.XtraEditors.DXErrorProvider.ErrorType.Critical)
            Me.Clave = Clave : Me.Control = Control : Me.Mensaje = Mensaje
        End Sub
    End Class

    ''' <summary>An item of the actions list (cbAcciones) of a screen's toolbar.</summary>
    Public Class Accion
        Public Property idAccion As Integer
        Public Property Descripcion As String
        Public Overrides Function ToString() As String
            Return Descripcion
        End Function
    End Class

End Namespace

Namespace tsWPF.IRS
    ''' <summary>Hands the saved report layout of a template back to the app.</summary>
    Public Delegate Sub Guardar(b As Byte(), idPlantilla As Integer)
End Namespace

Namespace tsWPF.Utilidades
    Public Class Varias
        ''' <summary>
        ''' Builds a System.Linq.Dynamic predicate that looks for every word of Texto: a word matches when any
        ''' of CamposTexto contains it or any of CamposPalabra equals it; the words are joined with Operador
        ''' ("and" unless given). The words go in as string literals, so no parameter values are needed.
        ''' p2 and p5 are not used by the app (it passes Nothing).
        ''' </summary>
        Public Shared Function GeneraExpresionBusqueda(Texto As String, Optional p2 As Object = Nothing, Optional CamposTexto As String() = Nothing, Optional CamposPalabra As String() = Nothing, Optional p5 As Object = Nothing, Optional Operador As String = "and") As String
            If String.IsNullOrEmpty(Operador) Then Operador = "and"
            Dim grupos As New List(Of String)
            For Each w In If(Texto, "").Replace("""", " ").Split({" "c, vbTab(0), vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)
                Dim lit = """" & w & """"
                Dim c As New List(Of String)
                If CamposTexto IsNot Nothing Then c.AddRange(CamposTexto.Select(Function(f) f & ".Contains(" & lit & ")"))
                If CamposPalabra IsNot Nothing Then c.AddRange(CamposPalabra.Select(Function(f) f & " = " & lit))
                If c.Count > 0 Then grupos.Add("(" & String.Join(" or ", c) & ")")
            Next
            If grupos.Count = 0 Then Return "true"
            Return String.Join(" " & Operador.Trim & " ", grupos)
        End Function
    End Class
End Namespace
