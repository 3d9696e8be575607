' Stand-in for the outside library Sellador (the maker's PDF register stamper), written over the public
' PDFsharp package: it draws the register stamp on the first page of a PDF and saves the copy.
' Fonts: PDFsharp 6 has no system fonts of its own; on Windows it uses the Windows fonts (Arial), and
' elsewhere the fallback resolver below hands it the Segoe WP fonts that ship inside the PDFsharp package.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf.IO

Namespace Sellador

    Public Class Sellador

        ''' <summary>Corner of the stamp (same values as the program's Comun.Esquinas).</summary>
        Public Enum Esquinas
            INFERIOR_IZQUIERDA
            INFERIOR_DERECHA
            SUPERIOR_IZQUIERDA
            SUPERIOR_DERECHA
        End Enum

        Private Class FuentesPaquete
            Implements IFontResolver
            Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo(If(bold, "SegoeWPBold", "SegoeWP"), False, italic)
            End Function
            Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
                Return If(faceName = "SegoeWPBold", PdfSharp.WPFonts.FontDataHelper.SegoeWPBold, PdfSharp.WPFonts.FontDataHelper.SegoeWP)
            End Function
        End Class

        Shared Sub New()
            GlobalFontSettings.UseWindowsFontsUnderWindows = True
            If GlobalFontSettings.FallbackFontResolver Is Nothing Then GlobalFontSettings.FallbackFontResolver = New FuentesPaquete
        End Sub

        ''' <summary>
        ''' Writes to RutaDestino a copy of RutaOrigen whose first page carries, at the corner Esquina and X, Y points
        ''' in from its edges, a framed stamp (blue for outgoing, red for incoming registers): "REGISTRO DE " Tipo, organ, date and number, the annulled register
        ''' when given, Leyenda1, Leyenda2 and the signers ("name|position|certificate" each). LeyendaUrl and
        ''' LeyendaPie go centred at the foot of that page.
        ''' </summary>
        Public Shared Sub SellaRegistro(EsSalida As Boolean, RutaOrigen As String, RutaDestino As String, Tipo As String, CodigoOrgano As String,
                                        Fecha As Date, NumeroRegistro As String, FechaRegistroAnulado As Date?, NumeroRegistroAnulado As String,
                                        X As Integer, Y As Integer, Esquina As Esquinas, Leyenda1 As String, Leyenda2 As String,
                                        Firmantes As String(), LeyendaPie As String, LeyendaUrl As String)
            Dim doc = PdfReader.Open(RutaOrigen, PdfDocumentOpenMode.Modify)
            Dim pag = doc.Pages(0)
            Using g = XGraphics.FromPdfPage(pag, XGraphicsPdfPageOptions.Append)
                Dim f As New XFont("Arial", 7), fn As New XFont("Arial", 8, XFontStyleEx.Bold)
                Dim lineas As New List(Of String) From {"Órgano: " & CodigoOrgano, "Fecha: " & Fecha.ToString("dd/MM/yyyy HH:mm:ss"), "Nº Registro: " & NumeroRegistro}
                If FechaRegistroAnulado.HasValue OrElse Not String.IsNullOrEmpty(NumeroRegistroAnulado) Then
                    lineas.Add("Anula al registro " & NumeroRegistroAnulado & If(FechaRegistroAnulado.HasValue, " de " & FechaRegistroAnulado.Value.ToString("dd/MM/yyyy"), ""))
                End If
                For Each l In {Leyenda1, Leyenda2}.Concat(If(Firmantes, {}).Select(Function(s) String.Join(" - ", If(s, "").Split("|"c))))
                    If Not String.IsNullOrEmpty(l) Then lineas.AddRange(Parte(g, l, f, 250))
                Next
                Dim titulo = "REGISTRO DE " & Tipo, color = If(EsSalida, XColors.DarkBlue, XColors.DarkRed)
                Dim alto = f.GetHeight, w = Math.Max(g.MeasureString(titulo, fn).Width, lineas.Max(Function(l) g.MeasureString(l, f).Width)) + 8
                Dim h = fn.GetHeight + alto * lineas.Count + 8
                Dim izq = If(Esquina = Esquinas.INFERIOR_IZQUIERDA OrElse Esquina = Esquinas.SUPERIOR_IZQUIERDA, X, pag.Width.Point - X - w)
                Dim arr = If(Esquina = Esquinas.SUPERIOR_IZQUIERDA OrElse Esquina = Esquinas.SUPERIOR_DERECHA, Y, pag.Height.Point - Y - h)
                g.DrawRectangle(New XPen(color, 0.8), XBrushes.White, izq, arr, w, h)
                g.DrawString(titulo, fn, New XSolidBrush(color), izq + 4, arr + 4, XStringFormats.TopLeft)
                For i = 0 To lineas.Count - 1
                    g.DrawString(lineas(i), f, XBrushes.Black, izq + 4, arr + 4 + fn.GetHeight + alto * i, XStringFormats.TopLeft)
                Next
                Dim pie = {LeyendaUrl, LeyendaPie}.Where(Function(s) Not String.IsNullOrEmpty(s)).ToList
                For i = 0 To pie.Count - 1
                    g.DrawString(pie(i), New XFont("Arial", 6), XBrushes.Black, New XRect(0, pag.Height.Point - 8 - 9 * (pie.Count - i), pag.Width.Point, 9), XStringFormats.Center)
                Next
            End Using
            doc.Save(RutaDestino)
        End Sub

        ''' <summary>The text cut at spaces into lines no wider than Ancho points.</summary>
        Private Shared Function Parte(g As XGraphics, Texto As String, f As XFont, Ancho As Double) As List(Of String)
            Dim r As New List(Of String), l = ""
            For Each p In Texto.Split(" "c)
                If l <> "" AndAlso g.MeasureString(l & " " & p, f).Width > Ancho Then r.Add(l) : l = p Else l = If(l = "", p, l & " " & p)
            Next
            r.Add(l)
            Return r
        End Function

    End Class

End Namespace
