' Stand-in for the outside library tsl5 (namespace tsl5.Datos): the configuration, connection and
' session objects that the program hands to every screen. Only the members its callers use.
Namespace tsl5.Datos

    Public Class DatosConfiguracionCliente
    End Class

    Public Class DatosConexionCliente
    End Class

    Public Class DatosSesionCliente
        Public Property idUsuario As Integer
    End Class

End Namespace
