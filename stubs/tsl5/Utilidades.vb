' Stand-in for the outside library tsl5 (namespace tsl5.Utilidades): general routines.
' tsl5.Utilidades is a namespace (not a type) so that the app's bare "Utilidades." binds to bdBELTERIA.Utilidades.
Imports System.IO
Imports System.Xml.Serialization

Namespace tsl5.Utilidades

    Public Module Rutinas

        ''' <summary>XML of an object (EF entity or list of them) with XmlSerializer.</summary>
        Public Function Serializar(Objeto As Object) As String
            Using sw As New StringWriter
                Call New XmlSerializer(Objeto.GetType).Serialize(sw, Objeto)
                Return sw.ToString
            End Using
        End Function

        Public Function deserializar(Xml As String, Tipo As Type) As Object
            Using sr As New StringReader(Xml)
                Return New XmlSerializer(Tipo).Deserialize(sr)
            End Using
        End Function

        ''' <summary>Value of "ETIQUETA=valor" in a text of such pairs joined by Separador; "" when missing.</summary>
        Public Function Ttagi(Texto As String, Etiqueta As String, Separador As String) As String
            For Each p In If(Texto, "").Split({Separador}, StringSplitOptions.None)
                Dim i = p.IndexOf("="c)
                If i >= 0 AndAlso String.Equals(p.Substring(0, i).Trim, Etiqueta, StringComparison.OrdinalIgnoreCase) Then Return p.Substring(i + 1)
            Next
            Return ""
        End Function

        ''' <summary>The type named Nombre (full or short name, any case) among the loaded assemblies; Nothing if none.</summary>
        Public Function FindType(Nombre As String) As Type
            Dim asms = AppDomain.CurrentDomain.GetAssemblies
            For Each a In asms
                Dim t = a.GetType(Nombre, False, True)
                If t IsNot Nothing Then Return t
            Next
            For Each a In asms
                Dim ts As Type()
                Try
                    ts = a.GetTypes
                Catch ex As Reflection.ReflectionTypeLoadException
                    ts = ex.Types
                End Try
                For Each t In ts
                    If t IsNot Nothing AndAlso String.Equals(t.Name, Nombre, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>A new, empty folder under the temp path (Prefijo\random), already created.</summary>
        Public Function ObtieneDirectorioAleatorio(Prefijo As String) As String
            Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath, Prefijo, Guid.NewGuid.ToString("N"))).FullName
        End Function

        Public Sub ByteArrayAFichero(Datos As Byte(), Ruta As String, Optional Sobreescribir As Boolean = True)
            If Not Sobreescribir AndAlso File.Exists(Ruta) Then Exit Sub
            File.WriteAllBytes(Ruta, Datos)
        End Sub

        ''' <summary>
        ''' Spanish identity document with its control character: DNI (digits + letter), NIE (X/Y/Z + 7 digits + letter)
        ''' or CIF (letter + 7 digits + digit or letter). Upper-cased, spaces and dashes removed; anything else is returned as that.
        ''' </summary>
        Public Function CalculoLetraCif(Documento As String) As String
            Dim s = Text.RegularExpressions.Regex.Replace(If(Documento, "").ToUpperInvariant, "[\s\-\.]", "")
            Dim m = Text.RegularExpressions.Regex.Match(s, "^([XYZ]?)(\d{1,8})[A-Z]?$")
            If m.Success AndAlso (m.Groups(1).Value = "" OrElse m.Groups(2).Value.Length = 7) Then
                Dim pre = m.Groups(1).Value
                Dim n = Long.Parse(If(pre = "", "", "XYZ".IndexOf(pre).ToString) & m.Groups(2).Value)
                Return pre & m.Groups(2).Value & "TRWAGMYFPDXBNJZSQVHLCKE"(CInt(n Mod 23))
            End If
            m = Text.RegularExpressions.Regex.Match(s, "^([ABCDEFGHJKLMNPQRSUVW])(\d{7})([0-9A-J]?)$")
            If m.Success Then
                Dim d = m.Groups(2).Value, suma = 0
                For i = 0 To 6
                    Dim v = (AscW(d(i)) - 48) * If(i Mod 2 = 0, 2, 1)
                    suma += v \ 10 + v Mod 10
                Next
                Dim c = (10 - suma Mod 10) Mod 10
                Dim letra = "JABCDEFGHI"(c)
                ' Organisation types P, Q, R, S, N, W and K take the letter; A, B, E and H the digit; the rest either (the typed one is kept).
                Dim control As String = If("PQRSNWK".Contains(m.Groups(1).Value), letra.ToString,
                    If("ABEH".Contains(m.Groups(1).Value) OrElse m.Groups(3).Value <> letra.ToString, c.ToString, letra.ToString))
                Return m.Groups(1).Value & d & control
            End If
            Return s
        End Function

    End Module

End Namespace
