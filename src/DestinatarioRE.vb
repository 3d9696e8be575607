''' <summary>
''' Plain data holder with no logic; idCorreo and FechaEnvio are nullable.
''' </summary>
Public Class DestinatarioRE
    Public Property idPersona As Integer
    Public Property idCorreo As Integer?
    Public Property ApellidosNombre As String
    Public Property CorreoElectronico As String
    Public Property FechaEnvio As Date?
End Class
