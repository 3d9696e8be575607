''' <summary>
''' Serializable pair of values holding a database server name and its port number.
''' </summary>
<Serializable>
Public Class ConfiguracionAP
    Public Property ServidorBD As String
    Public Property PuertoBD As Integer
End Class
