' Binding converter whose Convert yields Nothing for every input, since the local it returns is
' never assigned, and whose ConvertBack hands the bound value back unchanged.
Imports System.Globalization
Imports System.Windows.Data

Public Class ValidezCertificadosConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim resultado As Object
        Return resultado
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
