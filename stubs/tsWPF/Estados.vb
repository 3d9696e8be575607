' Stand-in for the outside framework tsWPF: the states of a screen. Names that mean the same state
' share one value, so every screen sees the state it tests whatever name it uses.
Namespace tsWPF

    Public Enum EstadosCablin
        Nuevo = 1
        Alta = 1
        NU = 1
        Inserccion = 1
        NuevoCabPreDefinido = 1
        NuevoExplorador = 1
        Edicion = 2
        Editar = 2
        Editando = 2
        ED = 2
        Consulta = 3
        Lectura = 3
    End Enum

    ''' <summary>Holds the states of a tsUserControl application (tsWPF.Comun.EstadosAplicacion).</summary>
    Public NotInheritable Class Comun
        Private Sub New()
        End Sub

        Public Enum EstadosAplicacion
            Inicial
            Normal
            Correcto
            Nuevo
            SoloLectura
        End Enum
    End Class

End Namespace
