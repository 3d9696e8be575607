' Turns a byte array into a frozen WPF BitmapImage for display, and turns a BitmapImage back into
' bytes by reading its source MemoryStream. Convert swallows any failure and yields Nothing, while
' ConvertBack rethrows failures wrapped with the same message.
Imports System.Windows.Data
Imports System.IO
Imports System.Windows.Media.Imaging

Namespace Convertidores
    Public Class ImagenConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            Try
                If value Is Nothing Then Return Nothing

                Dim ms As New MemoryStream(DirectCast(value, Byte()))
                Dim bmp As New BitmapImage()
                bmp.BeginInit()
                bmp.StreamSource = ms
                ' OnLoad decodes the whole stream during EndInit, so closing the stream afterwards
                ' does not lose the image.
                bmp.CacheOption = BitmapCacheOption.OnLoad
                bmp.EndInit()
                ' Freezing makes the bitmap read-only and usable across threads.
                bmp.Freeze()

                ms.Close()
                ms.Dispose()

                Return bmp
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            Try
                If value Is Nothing Then Return Nothing

                Dim bmp As BitmapImage = DirectCast(value, BitmapImage)
                Dim ms As MemoryStream = DirectCast(bmp.StreamSource, MemoryStream)

                Return ms.ToArray()
            Catch ex As Exception
                Throw New Exception(ex.Message, ex)
            End Try
        End Function
    End Class
End Namespace
