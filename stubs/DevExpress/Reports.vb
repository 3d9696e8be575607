' Stand-in for the outside library DevExpress XtraReports (report engine and designer). The engine is a product of
' its own and is not rebuilt: a report keeps the layout bytes it is given and its DataSource, and hands them back.
Imports System.IO

Namespace DevExpress.XtraReports.UI

    Partial Public Class XtraReport
        Private layout As Byte()

        Public Property DataSource As Object
        Public Property DisplayName As String

        ''' <summary>Reads the whole layout from the start of the stream.</summary>
        Public Sub LoadLayout(stream As Stream)
            If stream.CanSeek Then stream.Position = 0
            Using ms As New MemoryStream
                stream.CopyTo(ms)
                layout = ms.ToArray()
            End Using
        End Sub

        ''' <summary>Writes the layout that was loaded (nothing for a new, empty report).</summary>
        Public Sub SaveLayout(stream As Stream)
            If layout IsNot Nothing Then stream.Write(layout, 0, layout.Length)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraReports.UserDesigner

    ''' <summary>The report designer controller (the screen only declares one).</summary>
    Partial Public Class XRDesignMdiController
    End Class

End Namespace

Namespace DevExpress.Xpf.Printing

    ''' <summary>The document preview: a window listing the rows the report was given (the layout engine is not rebuilt).</summary>
    Public NotInheritable Class PrintHelper
        Public Shared Function ShowPrintPreview(owner As System.Windows.FrameworkElement, report As DevExpress.XtraReports.UI.XtraReport) As System.Windows.Window
            Dim w As New System.Windows.Window With {.Title = If(report.DisplayName, "Vista previa"), .Owner = System.Windows.Window.GetWindow(owner),
                .Content = New System.Windows.Controls.DataGrid With {.ItemsSource = TryCast(report.DataSource, IEnumerable), .IsReadOnly = True}}
            w.Show()
            Return w
        End Function
    End Class

End Namespace
