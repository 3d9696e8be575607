' Stand-in for the outside library DevExpress rich text editor (DevExpress.Xpf.RichEdit, DevExpress.XtraRichEdit).
' The editor engine is a product of its own and is not rebuilt: the control keeps the document bytes it loads and
' writes them back; a plain-text document is shown and edited in a WPF TextBox.
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports DevExpress.Xpf.Core
Imports DevExpress.XtraRichEdit

Namespace DevExpress.XtraRichEdit

    Public Enum DocumentFormat
        Undefined
        PlainText
        Rtf
        Html
        OpenXml
        Mht
        WordML
        OpenDocument
        Doc
    End Enum

End Namespace

Namespace DevExpress.Xpf.RichEdit

    Partial Public Class DXRichEditMailMergeOptions
        Public Property DataSource As Object
    End Class

    Partial Public Class DXRichEditControlOptions
        Public ReadOnly Property MailMerge As New DXRichEditMailMergeOptions
    End Class

    Partial Public Class RichEditControl
        Inherits Control
        Implements IAnfitrion

        Private Shared ReadOnly plantillaEditor As ControlTemplate = Plantilla(GetType(RichEditControl))
        Private ReadOnly caja As New TextBox With {.AcceptsReturn = True, .TextWrapping = TextWrapping.Wrap, .VerticalScrollBarVisibility = ScrollBarVisibility.Auto}
        Private documento As Byte()
        Private formato As DocumentFormat = DocumentFormat.PlainText

        Public Sub New()
            Template = plantillaEditor
        End Sub

        Private ReadOnly Property RaizAnfitrion As UIElement Implements IAnfitrion.Raiz
            Get
                Return caja
            End Get
        End Property

        Public ReadOnly Property Options As New DXRichEditControlOptions

        ''' <summary>Keeps the document; only plain text can be shown and edited here.</summary>
        Public Sub LoadDocument(stream As Stream, documentFormat As DocumentFormat)
            Using ms As New MemoryStream
                stream.CopyTo(ms)
                documento = ms.ToArray()
            End Using
            formato = documentFormat
            Dim texto = formato = DocumentFormat.PlainText OrElse formato = DocumentFormat.Html OrElse formato = DocumentFormat.Rtf
            caja.IsReadOnly = Not texto
            caja.Text = If(texto, Encoding.UTF8.GetString(documento), String.Format("[{0}: {1} bytes]", formato, documento.Length))
        End Sub

        ''' <summary>Writes the document: the edited text for a text document, else the bytes that were loaded.</summary>
        Public Sub SaveDocument(stream As Stream, documentFormat As DocumentFormat)
            Dim datos = If(caja.IsReadOnly, If(documento, New Byte() {}), Encoding.UTF8.GetBytes(caja.Text))
            stream.Write(datos, 0, datos.Length)
        End Sub
    End Class

End Namespace
