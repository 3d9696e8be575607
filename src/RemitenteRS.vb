''' <summary>
''' Plain data holder with an integer, a string and two nullable dates that stay Nothing until
''' assigned.
''' </summary>
Public Class RemitenteRS
    Public Property idPersona As Integer
    Public Property ApellidosNombre As String
    Public Property FechaValidacion As Nullable(Of Date)
    Public Property FechaEnvioCorreoAviso As Nullable(Of Date)

End Class
