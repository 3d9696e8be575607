' Row types of the mail-merge data sources the template editor is given (ucPlantillas); it starts them empty.
Namespace CombinacionCorrespondencia

    Public Class CombinacionCorrespondenciaAcuseRecibo
    End Class

    Public Class CombinacionCorrespondenciaAcuseReciboDescarga
    End Class

    Public Class CombinacionCorrespondenciaJustificanteNoDescarga
    End Class

    Public Class CombinacionCorrespondenciaCostesProduccion
    End Class

    Public Class CombinacionCorrespondenciaCostesProduccionSimplificado
    End Class

    Public Class CombinacionCorrespondenciaURBAND
    End Class

    Public Class CombinacionCorrespondenciaURBANDSimp
    End Class

End Namespace
