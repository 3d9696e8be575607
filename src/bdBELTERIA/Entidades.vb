' Members of the entity classes that are not columns: wrappers and texts the screens bind to, and the log writer.
Imports System.Xml.Serialization

Partial Public Class registroentrada
    ''' <summary>idOrgano with Nothing in place of 0, for the organ combo (an unset organ is Nothing; setting Nothing leaves it).</summary>
    <XmlIgnore>
    Public Property idOrgano_Nulable As Integer?
        Get
            Return If(idOrgano = 0, CType(Nothing, Integer?), idOrgano)
        End Get
        Set(value As Integer?)
            If value.HasValue Then idOrgano = value.Value
            OnPropertyChanged("idOrgano_Nulable")
        End Set
    End Property

    ' The type picker sets idOrgano; the organ combo shows idOrgano_Nulable.
    Protected Overrides Sub OnPropertyChanged(p As String)
        MyBase.OnPropertyChanged(p)
        If p = "idOrgano" Then MyBase.OnPropertyChanged("idOrgano_Nulable")
    End Sub
End Class

Partial Public Class registrosalida
    ''' <summary>idOrgano with Nothing in place of 0, for the organ combo (an unset organ is Nothing; setting Nothing leaves it).</summary>
    <XmlIgnore>
    Public Property idOrgano_Nulable As Integer?
        Get
            Return If(idOrgano = 0, CType(Nothing, Integer?), idOrgano)
        End Get
        Set(value As Integer?)
            If value.HasValue Then idOrgano = value.Value
            OnPropertyChanged("idOrgano_Nulable")
        End Set
    End Property

    ' The type picker sets idOrgano; the organ combo shows idOrgano_Nulable.
    Protected Overrides Sub OnPropertyChanged(p As String)
        MyBase.OnPropertyChanged(p)
        If p = "idOrgano" Then MyBase.OnPropertyChanged("idOrgano_Nulable")
    End Sub
End Class

Partial Public Class correos
    ''' <summary>Kind of register the mail was sent for ("" when none).</summary>
    Public ReadOnly Property Tipo As String
        Get
            If registrosalida.Any Then Return "REGISTRO SALIDA"
            If destinatariosregent.Any Then Return "REGISTRO ENTRADA"
            Return ""
        End Get
    End Property

    ''' <summary>Number of that register.</summary>
    Public ReadOnly Property NumeroRegistro As String
        Get
            If registrosalida.Any Then Return registrosalida.First.NumeroRegistro
            If destinatariosregent.Any Then Return destinatariosregent.First.registroentrada.NumeroRegistro
            Return Nothing
        End Get
    End Property

    ''' <summary>Organ of that register.</summary>
    Public ReadOnly Property idOrgano As Integer?
        Get
            If registrosalida.Any Then Return registrosalida.First.idOrgano
            If destinatariosregent.Any Then Return destinatariosregent.First.registroentrada.idOrgano
            Return Nothing
        End Get
    End Property
End Class

Partial Public Class logs
    ''' <summary>
    ''' Writes and saves a log row (server time, session user, this machine's address) through bd and returns its idLog,
    ''' so that the next rows can name it as idRelacionado.
    ''' </summary>
    Public Shared Function GeneraLog(bd As gestioncacoaEntities, Aplicacion As String, id As Integer, Optional idRelacionado As Integer? = Nothing, Optional Accion As String = "", Optional LogXML As String = "") As Integer
        Dim l As New logs With {.Aplicacion = Aplicacion, .id = id, .idRelacionado = idRelacionado, .Accion = Accion, .LogXML = LogXML,
                                .FechaAccion = tsl5.bbdd.AhoraMysql(bd), .idUsuarioAccion = Utilidades.idusuario, .ip = bd.ip}
        bd.logs.AddObject(l)
        bd.SaveChanges()
        Return l.idLog
    End Function
End Class
