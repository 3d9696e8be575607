' Stand-in for the outside library PKICOAS (the maker's PKI client): SHA-256 file/data hashes,
' the coded exception TSException, and the connection call to the PKI server, which is not rebuilt.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Namespace PKICOAS

    Public Class PKI_COAS
        ''' <summary>SHA-256 of the file's bytes, lower-case hex.</summary>
        Public Shared Function CalcularHashSHA256(RutaFichero As String) As String
            Using f = File.OpenRead(RutaFichero), h = SHA256.Create
                Return Hex(h.ComputeHash(f))
            End Using
        End Function

        Friend Shared Function Hex(b As Byte()) As String
            Return String.Concat(b.Select(Function(x) x.ToString("x2")))
        End Function
    End Class

    Public Class PKI_SOLDEREL
        Public Enum LocalizacionEnum
            Servidor_PKI
        End Enum

        Public Shared Sub Conectar(Referencia As Byte(), Localizacion As LocalizacionEnum, Parametros As Object)
        End Sub

        ''' <summary>SHA-256 of the data, lower-case hex (same form as PKI_COAS.CalcularHashSHA256).</summary>
        Public Shared Function CalcularHashSHA256(Datos As Byte()) As String
            Using h = SHA256.Create
                Return PKI_COAS.Hex(h.ComputeHash(Datos))
            End Using
        End Function
    End Class

    ''' <summary>An exception with a code such as "ERROR_SIMPLE.DATOS_OBLIGATORIOS"; Message is the text shown to the user.</summary>
    Public Class TSException
        Inherits Exception

        Public Enum ModoBusquedaEnum
            ''' <summary>Equality, ignoring case, where "*" stands for any run of characters ("ERROR_COMUN.*").</summary>
            Comodin
            ExpresionRegular
        End Enum

        Public ReadOnly Property Codigo As String

        Public Sub New(Mensaje As String, Codigo As String)
            MyBase.New(Mensaje)
            Me.Codigo = Codigo
        End Sub

        ''' <summary>True when ex or one of its inner exceptions is a TSException whose code matches Patron.</summary>
        Public Shared Function Es(ex As Exception, Patron As String, Optional Modo As ModoBusquedaEnum = ModoBusquedaEnum.Comodin) As Boolean
            Dim re = If(Modo = ModoBusquedaEnum.ExpresionRegular, Patron, "^" & Regex.Escape(Patron).Replace("\*", ".*") & "$")
            Do While ex IsNot Nothing
                Dim t = TryCast(ex, TSException)
                If t IsNot Nothing AndAlso Regex.IsMatch(If(t.Codigo, ""), re, RegexOptions.IgnoreCase) Then Return True
                ex = ex.InnerException
            Loop
            Return False
        End Function
    End Class

End Namespace
