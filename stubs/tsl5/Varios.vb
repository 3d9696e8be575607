' Stand-in for the outside library tsl5: hashing (tsl5.crypt), database helpers (tsl5.bbdd),
' enum-to-list items (tsl5.DescripcionValor) and extension methods (tsl5.Extensiones).
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace tsl5

    Public NotInheritable Class crypt
        ''' <summary>SHA-1 of the UTF-8 text, as lower-case hex (the form MySQL's SHA1() gives).</summary>
        Public Shared Function SHA1(Texto As String) As String
            Using h = Security.Cryptography.SHA1.Create
                Return String.Concat(h.ComputeHash(Encoding.UTF8.GetBytes(Texto)).Select(Function(b) b.ToString("x2")))
            End Using
        End Function
    End Class

    Public NotInheritable Class bbdd
        ''' <summary>The database server's current time, through the given context.</summary>
        Public Shared Function AhoraMysql(ctx As Data.Objects.ObjectContext) As Date
            Return ctx.ExecuteStoreQuery(Of Date)("SELECT NOW()").First
        End Function
    End Class

    Public Class DescripcionValor
        Public Property Valor As Integer
        Public Property Descripcion As String

        ''' <summary>One item per value of the enum (Descripcion = its name with "_" as spaces), leaving out ValoresExcluidos.</summary>
        Public Shared Function EnumADescripcionValor(TipoEnum As Type, Optional ValoresExcluidos As IEnumerable(Of Integer) = Nothing) As List(Of DescripcionValor)
            Return (From v In [Enum].GetValues(TipoEnum).Cast(Of Object)
                    Let n = Convert.ToInt32(v)
                    Where ValoresExcluidos Is Nothing OrElse Not ValoresExcluidos.Contains(n)
                    Select New DescripcionValor With {.Valor = n, .Descripcion = [Enum].GetName(TipoEnum, v).Replace("_", " ")}).ToList
        End Function
    End Class

End Namespace

Namespace tsl5.Extensiones

    Public Module StringExtensions
        <Extension>
        Public Function NothingAVacio(s As String) As String
            Return If(s, "")
        End Function

        ''' <summary>Letters without accents or diaeresis (á → a, ü → u, ñ → n).</summary>
        <Extension>
        Public Function ReemplazarAcentos(s As String) As String
            Return String.Concat(If(s, "").Normalize(NormalizationForm.FormD).Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark)).Normalize(NormalizationForm.FormC)
        End Function

        ''' <summary>Only letters, digits and the spaces between words.</summary>
        <Extension>
        Public Function SoloLetrasYNumeros(s As String) As String
            Return String.Concat(If(s, "").Where(Function(c) Char.IsLetterOrDigit(c) OrElse c = " "c))
        End Function

        <Extension>
        Public Function EsEmailValido(s As String) As Boolean
            Return s IsNot Nothing AndAlso RegularExpressions.Regex.IsMatch(s.Trim, "^[^@\s;,]+@[^@\s;,]+\.[^@\s;,.]+$")
        End Function

        ''' <summary>True when every address of a list separated by ";" or "," is valid (at least one).</summary>
        <Extension>
        Public Function EsListaEmailsValida(s As String) As Boolean
            Dim l = If(s, "").Split({";"c, ","c}).Select(Function(x) x.Trim).Where(Function(x) x <> "").ToList
            Return l.Count > 0 AndAlso l.All(Function(x) x.EsEmailValido)
        End Function
    End Module

    Public Module ObjetExtensions
        Public Function ObjetoNothingAVacio(o As Object) As String
            Return If(o Is Nothing, "", o.ToString)
        End Function
    End Module

End Namespace
