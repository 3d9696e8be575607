' Entity Data Model classes of the database gestioncacoa (EF4 ObjectContext, EntityObject code-generation style).
' The metadata gestioncacoa.csdl/.ssdl/.msl embedded in this assembly describes the same types.
Imports System.Data.EntityClient
Imports System.Data.Metadata.Edm
Imports System.Data.Objects
Imports System.Data.Objects.DataClasses
Imports System.Xml.Serialization
Imports bdBELTERIA.Seguridad

<Assembly: EdmSchema>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_usuarios_idGrupo", "gruposusuarios", RelationshipMultiplicity.ZeroOrOne, GetType(gruposusuarios), "usuarios", RelationshipMultiplicity.Many, GetType(usuarios), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_usuarios_idTema", "enumeraciones", RelationshipMultiplicity.ZeroOrOne, GetType(enumeraciones), "usuarios", RelationshipMultiplicity.Many, GetType(usuarios), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_personas_idUsuario", "usuarios", RelationshipMultiplicity.ZeroOrOne, GetType(usuarios), "personas", RelationshipMultiplicity.Many, GetType(personas), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_firmantesregistro_idPersona", "personas", RelationshipMultiplicity.One, GetType(personas), "firmantesregistro", RelationshipMultiplicity.Many, GetType(firmantesregistro), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_certificados_idPersona", "personas", RelationshipMultiplicity.ZeroOrOne, GetType(personas), "certificados", RelationshipMultiplicity.Many, GetType(certificados), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_organos_idCuenta", "cuentascorreo", RelationshipMultiplicity.ZeroOrOne, GetType(cuentascorreo), "organos", RelationshipMultiplicity.Many, GetType(organos), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registroentrada_idOrgano", "organos", RelationshipMultiplicity.One, GetType(organos), "registroentrada", RelationshipMultiplicity.Many, GetType(registroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registroentrada_idUsuarioModificador", "usuarios", RelationshipMultiplicity.ZeroOrOne, GetType(usuarios), "registroentrada", RelationshipMultiplicity.Many, GetType(registroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registroentrada_idRegistroAlQueAnula", "RegistroAlQueAnula", RelationshipMultiplicity.ZeroOrOne, GetType(registroentrada), "registroentrada", RelationshipMultiplicity.Many, GetType(registroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_remitentesregistroentrada_idRegistroEntrada", "registroentrada", RelationshipMultiplicity.One, GetType(registroentrada), "remitentesregistroentrada", RelationshipMultiplicity.Many, GetType(remitentesregistroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_remitentesregistroentrada_idComunicante", "entidades", RelationshipMultiplicity.One, GetType(entidades), "remitentesregistroentrada", RelationshipMultiplicity.Many, GetType(remitentesregistroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_remitentesregistroentrada_idDepartamentoOPersona", "componentesentidades", RelationshipMultiplicity.ZeroOrOne, GetType(componentesentidades), "remitentesregistroentrada", RelationshipMultiplicity.Many, GetType(remitentesregistroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariosregent_idRegistroEntrada", "registroentrada", RelationshipMultiplicity.One, GetType(registroentrada), "destinatariosregent", RelationshipMultiplicity.Many, GetType(destinatariosregent), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariosregent_idPersona", "personas", RelationshipMultiplicity.One, GetType(personas), "destinatariosregent", RelationshipMultiplicity.Many, GetType(destinatariosregent), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariosregent_idCorreo", "correos", RelationshipMultiplicity.ZeroOrOne, GetType(correos), "destinatariosregent", RelationshipMultiplicity.Many, GetType(destinatariosregent), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registrosalida_idOrgano", "organos", RelationshipMultiplicity.One, GetType(organos), "registrosalida", RelationshipMultiplicity.Many, GetType(registrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registrosalida_idCorreo", "correos", RelationshipMultiplicity.ZeroOrOne, GetType(correos), "registrosalida", RelationshipMultiplicity.Many, GetType(registrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registrosalida_idUsuarioModificador", "usuarios", RelationshipMultiplicity.ZeroOrOne, GetType(usuarios), "registrosalida", RelationshipMultiplicity.Many, GetType(registrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_registrosalida_idRegistroAlQueAnula", "RegistroAlQueAnula", RelationshipMultiplicity.ZeroOrOne, GetType(registrosalida), "registrosalida", RelationshipMultiplicity.Many, GetType(registrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_validadoresregistrosalida_idRegistroSalida", "registrosalida", RelationshipMultiplicity.One, GetType(registrosalida), "validadoresregistrosalida", RelationshipMultiplicity.Many, GetType(validadoresregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_validadoresregistrosalida_idFirmante", "firmantesregistro", RelationshipMultiplicity.One, GetType(firmantesregistro), "validadoresregistrosalida", RelationshipMultiplicity.Many, GetType(validadoresregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_validadoresregistrosalida_idCorreo", "correos", RelationshipMultiplicity.ZeroOrOne, GetType(correos), "validadoresregistrosalida", RelationshipMultiplicity.Many, GetType(validadoresregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariosregistrosalida_idRegistroSalida", "registrosalida", RelationshipMultiplicity.One, GetType(registrosalida), "destinatariosregistrosalida", RelationshipMultiplicity.Many, GetType(destinatariosregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariosregistrosalida_idComunicante", "entidades", RelationshipMultiplicity.One, GetType(entidades), "destinatariosregistrosalida", RelationshipMultiplicity.Many, GetType(destinatariosregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariosregistrosalida_idDepartamentoOPersona", "componentesentidades", RelationshipMultiplicity.ZeroOrOne, GetType(componentesentidades), "destinatariosregistrosalida", RelationshipMultiplicity.Many, GetType(destinatariosregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_remitentestiposregistroentrada_idTipoRegistroEntrada", "tiposregistroentrada", RelationshipMultiplicity.One, GetType(tiposregistroentrada), "remitentestiposregistroentrada", RelationshipMultiplicity.Many, GetType(remitentestiposregistroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_remitentestiposregistroentrada_idComunicante", "entidades", RelationshipMultiplicity.One, GetType(entidades), "remitentestiposregistroentrada", RelationshipMultiplicity.Many, GetType(remitentestiposregistroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_remitentestiposregistroentrada_idDepartamentoOPersona", "componentesentidades", RelationshipMultiplicity.ZeroOrOne, GetType(componentesentidades), "remitentestiposregistroentrada", RelationshipMultiplicity.Many, GetType(remitentestiposregistroentrada), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariostiporegent_idTipoRegistroEntrada", "tiposregistroentrada", RelationshipMultiplicity.One, GetType(tiposregistroentrada), "destinatariostiporegent", RelationshipMultiplicity.Many, GetType(destinatariostiporegent), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariostiporegent_idPersona", "personas", RelationshipMultiplicity.One, GetType(personas), "destinatariostiporegent", RelationshipMultiplicity.Many, GetType(destinatariostiporegent), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariostiposregistrosalida_idTipoRegistroSalida", "tiposregistrosalida", RelationshipMultiplicity.One, GetType(tiposregistrosalida), "destinatariostiposregistrosalida", RelationshipMultiplicity.Many, GetType(destinatariostiposregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariostiposregistrosalida_idComunicante", "entidades", RelationshipMultiplicity.One, GetType(entidades), "destinatariostiposregistrosalida", RelationshipMultiplicity.Many, GetType(destinatariostiposregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_destinatariostiposregistrosalida_idDepartamentoOPersona", "componentesentidades", RelationshipMultiplicity.ZeroOrOne, GetType(componentesentidades), "destinatariostiposregistrosalida", RelationshipMultiplicity.Many, GetType(destinatariostiposregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_validadorestiposregistrosalida_idTipoRegistroSalida", "tiposregistrosalida", RelationshipMultiplicity.One, GetType(tiposregistrosalida), "validadorestiposregistrosalida", RelationshipMultiplicity.Many, GetType(validadorestiposregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_validadorestiposregistrosalida_idFirmante", "firmantesregistro", RelationshipMultiplicity.One, GetType(firmantesregistro), "validadorestiposregistrosalida", RelationshipMultiplicity.Many, GetType(validadorestiposregistrosalida), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_componentesentidades_idEntidad", "entidades", RelationshipMultiplicity.One, GetType(entidades), "componentesentidades", RelationshipMultiplicity.Many, GetType(componentesentidades), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_correos_idFichero", "ficheros", RelationshipMultiplicity.ZeroOrOne, GetType(ficheros), "correos", RelationshipMultiplicity.Many, GetType(correos), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_plantillas_idGrupo", "enumeraciones", RelationshipMultiplicity.ZeroOrOne, GetType(enumeraciones), "plantillas", RelationshipMultiplicity.Many, GetType(plantillas), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_plantillas_idPermiso", "permisos", RelationshipMultiplicity.ZeroOrOne, GetType(permisos), "plantillas", RelationshipMultiplicity.Many, GetType(plantillas), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_plantillas_idFichero", "ficheros", RelationshipMultiplicity.ZeroOrOne, GetType(ficheros), "plantillas", RelationshipMultiplicity.Many, GetType(plantillas), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_enumeraciones_idGrupoEnumeracion", "gruposenumeraciones", RelationshipMultiplicity.One, GetType(gruposenumeraciones), "enumeraciones", RelationshipMultiplicity.Many, GetType(enumeraciones), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_autorizacionesgrupos_idPermiso", "permisos", RelationshipMultiplicity.One, GetType(permisos), "autorizacionesgrupos", RelationshipMultiplicity.Many, GetType(autorizacionesgrupos), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_autorizacionesusuarios_idPermiso", "permisos", RelationshipMultiplicity.One, GetType(permisos), "autorizacionesusuarios", RelationshipMultiplicity.Many, GetType(autorizacionesusuarios), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_codigospostales_idMunicipio", "municipios", RelationshipMultiplicity.One, GetType(municipios), "codigospostales", RelationshipMultiplicity.Many, GetType(codigospostales), True)>
<Assembly: EdmRelationship("gestioncacoaModel", "FK_municipios_idProvincia", "provincias", RelationshipMultiplicity.One, GetType(provincias), "municipios", RelationshipMultiplicity.Many, GetType(municipios), True)>

''' <summary>Context of the database gestioncacoa: one ObjectSet for each table or view.</summary>
Partial Public Class gestioncacoaEntities
    Inherits ObjectContext

    ''' <summary>Uses the connection string gestioncacoaEntities of the application's configuration file.</summary>
    Public Sub New()
        MyBase.New("name=gestioncacoaEntities", "gestioncacoaEntities")
        ContextOptions.LazyLoadingEnabled = True
    End Sub

    Public Sub New(connectionString As String)
        MyBase.New(connectionString, "gestioncacoaEntities")
        ContextOptions.LazyLoadingEnabled = True
    End Sub

    Public Sub New(connection As EntityConnection)
        MyBase.New(connection, "gestioncacoaEntities")
        ContextOptions.LazyLoadingEnabled = True
    End Sub

    Public ReadOnly Property autorizacionesgrupos As ObjectSet(Of autorizacionesgrupos)
        Get
            If _autorizacionesgrupos Is Nothing Then _autorizacionesgrupos = CreateObjectSet(Of autorizacionesgrupos)("autorizacionesgrupos")
            Return _autorizacionesgrupos
        End Get
    End Property
    Private _autorizacionesgrupos As ObjectSet(Of autorizacionesgrupos)

    Public ReadOnly Property autorizacionesusuarios As ObjectSet(Of autorizacionesusuarios)
        Get
            If _autorizacionesusuarios Is Nothing Then _autorizacionesusuarios = CreateObjectSet(Of autorizacionesusuarios)("autorizacionesusuarios")
            Return _autorizacionesusuarios
        End Get
    End Property
    Private _autorizacionesusuarios As ObjectSet(Of autorizacionesusuarios)

    Public ReadOnly Property certificados As ObjectSet(Of certificados)
        Get
            If _certificados Is Nothing Then _certificados = CreateObjectSet(Of certificados)("certificados")
            Return _certificados
        End Get
    End Property
    Private _certificados As ObjectSet(Of certificados)

    Public ReadOnly Property codigospostales As ObjectSet(Of codigospostales)
        Get
            If _codigospostales Is Nothing Then _codigospostales = CreateObjectSet(Of codigospostales)("codigospostales")
            Return _codigospostales
        End Get
    End Property
    Private _codigospostales As ObjectSet(Of codigospostales)

    Public ReadOnly Property componentesentidades As ObjectSet(Of componentesentidades)
        Get
            If _componentesentidades Is Nothing Then _componentesentidades = CreateObjectSet(Of componentesentidades)("componentesentidades")
            Return _componentesentidades
        End Get
    End Property
    Private _componentesentidades As ObjectSet(Of componentesentidades)

    Public ReadOnly Property correos As ObjectSet(Of correos)
        Get
            If _correos Is Nothing Then _correos = CreateObjectSet(Of correos)("correos")
            Return _correos
        End Get
    End Property
    Private _correos As ObjectSet(Of correos)

    Public ReadOnly Property cuentascorreo As ObjectSet(Of cuentascorreo)
        Get
            If _cuentascorreo Is Nothing Then _cuentascorreo = CreateObjectSet(Of cuentascorreo)("cuentascorreo")
            Return _cuentascorreo
        End Get
    End Property
    Private _cuentascorreo As ObjectSet(Of cuentascorreo)

    Public ReadOnly Property destinatariosregent As ObjectSet(Of destinatariosregent)
        Get
            If _destinatariosregent Is Nothing Then _destinatariosregent = CreateObjectSet(Of destinatariosregent)("destinatariosregent")
            Return _destinatariosregent
        End Get
    End Property
    Private _destinatariosregent As ObjectSet(Of destinatariosregent)

    Public ReadOnly Property destinatariosregistrosalida As ObjectSet(Of destinatariosregistrosalida)
        Get
            If _destinatariosregistrosalida Is Nothing Then _destinatariosregistrosalida = CreateObjectSet(Of destinatariosregistrosalida)("destinatariosregistrosalida")
            Return _destinatariosregistrosalida
        End Get
    End Property
    Private _destinatariosregistrosalida As ObjectSet(Of destinatariosregistrosalida)

    Public ReadOnly Property destinatariostiporegent As ObjectSet(Of destinatariostiporegent)
        Get
            If _destinatariostiporegent Is Nothing Then _destinatariostiporegent = CreateObjectSet(Of destinatariostiporegent)("destinatariostiporegent")
            Return _destinatariostiporegent
        End Get
    End Property
    Private _destinatariostiporegent As ObjectSet(Of destinatariostiporegent)

    Public ReadOnly Property destinatariostiposregistrosalida As ObjectSet(Of destinatariostiposregistrosalida)
        Get
            If _destinatariostiposregistrosalida Is Nothing Then _destinatariostiposregistrosalida = CreateObjectSet(Of destinatariostiposregistrosalida)("destinatariostiposregistrosalida")
            Return _destinatariostiposregistrosalida
        End Get
    End Property
    Private _destinatariostiposregistrosalida As ObjectSet(Of destinatariostiposregistrosalida)

    Public ReadOnly Property entidades As ObjectSet(Of entidades)
        Get
            If _entidades Is Nothing Then _entidades = CreateObjectSet(Of entidades)("entidades")
            Return _entidades
        End Get
    End Property
    Private _entidades As ObjectSet(Of entidades)

    Public ReadOnly Property enumeraciones As ObjectSet(Of enumeraciones)
        Get
            If _enumeraciones Is Nothing Then _enumeraciones = CreateObjectSet(Of enumeraciones)("enumeraciones")
            Return _enumeraciones
        End Get
    End Property
    Private _enumeraciones As ObjectSet(Of enumeraciones)

    Public ReadOnly Property ficheros As ObjectSet(Of ficheros)
        Get
            If _ficheros Is Nothing Then _ficheros = CreateObjectSet(Of ficheros)("ficheros")
            Return _ficheros
        End Get
    End Property
    Private _ficheros As ObjectSet(Of ficheros)

    Public ReadOnly Property ficherosconfiguracion As ObjectSet(Of ficherosconfiguracion)
        Get
            If _ficherosconfiguracion Is Nothing Then _ficherosconfiguracion = CreateObjectSet(Of ficherosconfiguracion)("ficherosconfiguracion")
            Return _ficherosconfiguracion
        End Get
    End Property
    Private _ficherosconfiguracion As ObjectSet(Of ficherosconfiguracion)

    Public ReadOnly Property firmantesregistro As ObjectSet(Of firmantesregistro)
        Get
            If _firmantesregistro Is Nothing Then _firmantesregistro = CreateObjectSet(Of firmantesregistro)("firmantesregistro")
            Return _firmantesregistro
        End Get
    End Property
    Private _firmantesregistro As ObjectSet(Of firmantesregistro)

    Public ReadOnly Property gruposenumeraciones As ObjectSet(Of gruposenumeraciones)
        Get
            If _gruposenumeraciones Is Nothing Then _gruposenumeraciones = CreateObjectSet(Of gruposenumeraciones)("gruposenumeraciones")
            Return _gruposenumeraciones
        End Get
    End Property
    Private _gruposenumeraciones As ObjectSet(Of gruposenumeraciones)

    Public ReadOnly Property gruposmenus As ObjectSet(Of gruposmenus)
        Get
            If _gruposmenus Is Nothing Then _gruposmenus = CreateObjectSet(Of gruposmenus)("gruposmenus")
            Return _gruposmenus
        End Get
    End Property
    Private _gruposmenus As ObjectSet(Of gruposmenus)

    Public ReadOnly Property gruposusuarios As ObjectSet(Of gruposusuarios)
        Get
            If _gruposusuarios Is Nothing Then _gruposusuarios = CreateObjectSet(Of gruposusuarios)("gruposusuarios")
            Return _gruposusuarios
        End Get
    End Property
    Private _gruposusuarios As ObjectSet(Of gruposusuarios)

    Public ReadOnly Property logs As ObjectSet(Of logs)
        Get
            If _logs Is Nothing Then _logs = CreateObjectSet(Of logs)("logs")
            Return _logs
        End Get
    End Property
    Private _logs As ObjectSet(Of logs)

    Public ReadOnly Property municipios As ObjectSet(Of municipios)
        Get
            If _municipios Is Nothing Then _municipios = CreateObjectSet(Of municipios)("municipios")
            Return _municipios
        End Get
    End Property
    Private _municipios As ObjectSet(Of municipios)

    Public ReadOnly Property organos As ObjectSet(Of organos)
        Get
            If _organos Is Nothing Then _organos = CreateObjectSet(Of organos)("organos")
            Return _organos
        End Get
    End Property
    Private _organos As ObjectSet(Of organos)

    Public ReadOnly Property palabrasenpdf As ObjectSet(Of palabrasenpdf)
        Get
            If _palabrasenpdf Is Nothing Then _palabrasenpdf = CreateObjectSet(Of palabrasenpdf)("palabrasenpdf")
            Return _palabrasenpdf
        End Get
    End Property
    Private _palabrasenpdf As ObjectSet(Of palabrasenpdf)

    Public ReadOnly Property permisos As ObjectSet(Of permisos)
        Get
            If _permisos Is Nothing Then _permisos = CreateObjectSet(Of permisos)("permisos")
            Return _permisos
        End Get
    End Property
    Private _permisos As ObjectSet(Of permisos)

    Public ReadOnly Property personas As ObjectSet(Of personas)
        Get
            If _personas Is Nothing Then _personas = CreateObjectSet(Of personas)("personas")
            Return _personas
        End Get
    End Property
    Private _personas As ObjectSet(Of personas)

    Public ReadOnly Property plantillas As ObjectSet(Of plantillas)
        Get
            If _plantillas Is Nothing Then _plantillas = CreateObjectSet(Of plantillas)("plantillas")
            Return _plantillas
        End Get
    End Property
    Private _plantillas As ObjectSet(Of plantillas)

    Public ReadOnly Property provincias As ObjectSet(Of provincias)
        Get
            If _provincias Is Nothing Then _provincias = CreateObjectSet(Of provincias)("provincias")
            Return _provincias
        End Get
    End Property
    Private _provincias As ObjectSet(Of provincias)

    Public ReadOnly Property registroentrada As ObjectSet(Of registroentrada)
        Get
            If _registroentrada Is Nothing Then _registroentrada = CreateObjectSet(Of registroentrada)("registroentrada")
            Return _registroentrada
        End Get
    End Property
    Private _registroentrada As ObjectSet(Of registroentrada)

    Public ReadOnly Property registrosalida As ObjectSet(Of registrosalida)
        Get
            If _registrosalida Is Nothing Then _registrosalida = CreateObjectSet(Of registrosalida)("registrosalida")
            Return _registrosalida
        End Get
    End Property
    Private _registrosalida As ObjectSet(Of registrosalida)

    Public ReadOnly Property remitentesregistroentrada As ObjectSet(Of remitentesregistroentrada)
        Get
            If _remitentesregistroentrada Is Nothing Then _remitentesregistroentrada = CreateObjectSet(Of remitentesregistroentrada)("remitentesregistroentrada")
            Return _remitentesregistroentrada
        End Get
    End Property
    Private _remitentesregistroentrada As ObjectSet(Of remitentesregistroentrada)

    Public ReadOnly Property remitentestiposregistroentrada As ObjectSet(Of remitentestiposregistroentrada)
        Get
            If _remitentestiposregistroentrada Is Nothing Then _remitentestiposregistroentrada = CreateObjectSet(Of remitentestiposregistroentrada)("remitentestiposregistroentrada")
            Return _remitentestiposregistroentrada
        End Get
    End Property
    Private _remitentestiposregistroentrada As ObjectSet(Of remitentestiposregistroentrada)

    Public ReadOnly Property tiposregistroentrada As ObjectSet(Of tiposregistroentrada)
        Get
            If _tiposregistroentrada Is Nothing Then _tiposregistroentrada = CreateObjectSet(Of tiposregistroentrada)("tiposregistroentrada")
            Return _tiposregistroentrada
        End Get
    End Property
    Private _tiposregistroentrada As ObjectSet(Of tiposregistroentrada)

    Public ReadOnly Property tiposregistrosalida As ObjectSet(Of tiposregistrosalida)
        Get
            If _tiposregistrosalida Is Nothing Then _tiposregistrosalida = CreateObjectSet(Of tiposregistrosalida)("tiposregistrosalida")
            Return _tiposregistrosalida
        End Get
    End Property
    Private _tiposregistrosalida As ObjectSet(Of tiposregistrosalida)

    Public ReadOnly Property usuarios As ObjectSet(Of usuarios)
        Get
            If _usuarios Is Nothing Then _usuarios = CreateObjectSet(Of usuarios)("usuarios")
            Return _usuarios
        End Get
    End Property
    Private _usuarios As ObjectSet(Of usuarios)

    Public ReadOnly Property v_registroentradaextendido As ObjectSet(Of v_registroentradaextendido)
        Get
            If _v_registroentradaextendido Is Nothing Then _v_registroentradaextendido = CreateObjectSet(Of v_registroentradaextendido)("v_registroentradaextendido")
            Return _v_registroentradaextendido
        End Get
    End Property
    Private _v_registroentradaextendido As ObjectSet(Of v_registroentradaextendido)

    Public ReadOnly Property v_registrosalidaextendido As ObjectSet(Of v_registrosalidaextendido)
        Get
            If _v_registrosalidaextendido Is Nothing Then _v_registrosalidaextendido = CreateObjectSet(Of v_registrosalidaextendido)("v_registrosalidaextendido")
            Return _v_registrosalidaextendido
        End Get
    End Property
    Private _v_registrosalidaextendido As ObjectSet(Of v_registrosalidaextendido)

    Public ReadOnly Property validadoresregistrosalida As ObjectSet(Of validadoresregistrosalida)
        Get
            If _validadoresregistrosalida Is Nothing Then _validadoresregistrosalida = CreateObjectSet(Of validadoresregistrosalida)("validadoresregistrosalida")
            Return _validadoresregistrosalida
        End Get
    End Property
    Private _validadoresregistrosalida As ObjectSet(Of validadoresregistrosalida)

    Public ReadOnly Property validadorestiposregistrosalida As ObjectSet(Of validadorestiposregistrosalida)
        Get
            If _validadorestiposregistrosalida Is Nothing Then _validadorestiposregistrosalida = CreateObjectSet(Of validadorestiposregistrosalida)("validadorestiposregistrosalida")
            Return _validadorestiposregistrosalida
        End Get
    End Property
    Private _validadorestiposregistrosalida As ObjectSet(Of validadorestiposregistrosalida)

    Public Sub AddToficherosconfiguracion(ficherosconfiguracion As ficherosconfiguracion)
        MyBase.AddObject("ficherosconfiguracion", ficherosconfiguracion)
    End Sub

    Public Sub AddToregistroentrada(registroentrada As registroentrada)
        MyBase.AddObject("registroentrada", registroentrada)
    End Sub

    Public Sub AddToregistrosalida(registrosalida As registrosalida)
        MyBase.AddObject("registrosalida", registrosalida)
    End Sub

End Class

Friend Module ModeloDatos

    Friend Function Relaciones(e As IEntityWithRelationships) As RelationshipManager
        Return e.RelationshipManager
    End Function

End Module

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="autorizacionesgrupos")>
Partial Public Class autorizacionesgrupos
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idAutorizacionGrupo As Integer
        Get
            Return _idAutorizacionGrupo
        End Get
        Set(value As Integer)
            If _idAutorizacionGrupo <> value Then ReportPropertyChanging("idAutorizacionGrupo") : _idAutorizacionGrupo = value : ReportPropertyChanged("idAutorizacionGrupo")
        End Set
    End Property
    Private _idAutorizacionGrupo As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idGrupo As Integer
        Get
            Return _idGrupo
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idGrupo") : _idGrupo = value : ReportPropertyChanged("idGrupo")
        End Set
    End Property
    Private _idGrupo As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idPermiso As Integer
        Get
            Return _idPermiso
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idPermiso") : _idPermiso = value : ReportPropertyChanged("idPermiso")
        End Set
    End Property
    Private _idPermiso As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirConsultas As Boolean
        Get
            Return _PermitirConsultas
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirConsultas") : _PermitirConsultas = value : ReportPropertyChanged("PermitirConsultas")
        End Set
    End Property
    Private _PermitirConsultas As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirNuevos As Boolean
        Get
            Return _PermitirNuevos
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirNuevos") : _PermitirNuevos = value : ReportPropertyChanged("PermitirNuevos")
        End Set
    End Property
    Private _PermitirNuevos As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirModificaciones As Boolean
        Get
            Return _PermitirModificaciones
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirModificaciones") : _PermitirModificaciones = value : ReportPropertyChanged("PermitirModificaciones")
        End Set
    End Property
    Private _PermitirModificaciones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirEliminaciones As Boolean
        Get
            Return _PermitirEliminaciones
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirEliminaciones") : _PermitirEliminaciones = value : ReportPropertyChanged("PermitirEliminaciones")
        End Set
    End Property
    Private _PermitirEliminaciones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirImpresiones As Boolean
        Get
            Return _PermitirImpresiones
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirImpresiones") : _PermitirImpresiones = value : ReportPropertyChanged("PermitirImpresiones")
        End Set
    End Property
    Private _PermitirImpresiones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property OtrosPermisos As Boolean
        Get
            Return _OtrosPermisos
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("OtrosPermisos") : _OtrosPermisos = value : ReportPropertyChanged("OtrosPermisos")
        End Set
    End Property
    Private _OtrosPermisos As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirExportar As Boolean
        Get
            Return _PermitirExportar
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirExportar") : _PermitirExportar = value : ReportPropertyChanged("PermitirExportar")
        End Set
    End Property
    Private _PermitirExportar As Boolean

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_autorizacionesgrupos_idPermiso", "permisos")>
    Public Property permisos As permisos
        Get
            Return Relaciones(Me).GetRelatedReference(Of permisos)("gestioncacoaModel.FK_autorizacionesgrupos_idPermiso", "permisos").Value
        End Get
        Set(value As permisos)
            Relaciones(Me).GetRelatedReference(Of permisos)("gestioncacoaModel.FK_autorizacionesgrupos_idPermiso", "permisos").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="autorizacionesusuarios")>
Partial Public Class autorizacionesusuarios
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idAutorizacionUsuario As Integer
        Get
            Return _idAutorizacionUsuario
        End Get
        Set(value As Integer)
            If _idAutorizacionUsuario <> value Then ReportPropertyChanging("idAutorizacionUsuario") : _idAutorizacionUsuario = value : ReportPropertyChanged("idAutorizacionUsuario")
        End Set
    End Property
    Private _idAutorizacionUsuario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idUsuario As Integer
        Get
            Return _idUsuario
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idUsuario") : _idUsuario = value : ReportPropertyChanged("idUsuario")
        End Set
    End Property
    Private _idUsuario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idPermiso As Integer
        Get
            Return _idPermiso
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idPermiso") : _idPermiso = value : ReportPropertyChanged("idPermiso")
        End Set
    End Property
    Private _idPermiso As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirConsultas As Boolean
        Get
            Return _PermitirConsultas
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirConsultas") : _PermitirConsultas = value : ReportPropertyChanged("PermitirConsultas")
        End Set
    End Property
    Private _PermitirConsultas As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirNuevos As Boolean
        Get
            Return _PermitirNuevos
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirNuevos") : _PermitirNuevos = value : ReportPropertyChanged("PermitirNuevos")
        End Set
    End Property
    Private _PermitirNuevos As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirModificaciones As Boolean
        Get
            Return _PermitirModificaciones
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirModificaciones") : _PermitirModificaciones = value : ReportPropertyChanged("PermitirModificaciones")
        End Set
    End Property
    Private _PermitirModificaciones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirEliminaciones As Boolean
        Get
            Return _PermitirEliminaciones
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirEliminaciones") : _PermitirEliminaciones = value : ReportPropertyChanged("PermitirEliminaciones")
        End Set
    End Property
    Private _PermitirEliminaciones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirImpresiones As Boolean
        Get
            Return _PermitirImpresiones
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirImpresiones") : _PermitirImpresiones = value : ReportPropertyChanged("PermitirImpresiones")
        End Set
    End Property
    Private _PermitirImpresiones As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property OtrosPermisos As Boolean
        Get
            Return _OtrosPermisos
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("OtrosPermisos") : _OtrosPermisos = value : ReportPropertyChanged("OtrosPermisos")
        End Set
    End Property
    Private _OtrosPermisos As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PermitirExportar As Boolean
        Get
            Return _PermitirExportar
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("PermitirExportar") : _PermitirExportar = value : ReportPropertyChanged("PermitirExportar")
        End Set
    End Property
    Private _PermitirExportar As Boolean

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_autorizacionesusuarios_idPermiso", "permisos")>
    Public Property permisos As permisos
        Get
            Return Relaciones(Me).GetRelatedReference(Of permisos)("gestioncacoaModel.FK_autorizacionesusuarios_idPermiso", "permisos").Value
        End Get
        Set(value As permisos)
            Relaciones(Me).GetRelatedReference(Of permisos)("gestioncacoaModel.FK_autorizacionesusuarios_idPermiso", "permisos").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="certificados")>
Partial Public Class certificados
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idCertificado As Integer
        Get
            Return _idCertificado
        End Get
        Set(value As Integer)
            If _idCertificado <> value Then ReportPropertyChanging("idCertificado") : _idCertificado = value : ReportPropertyChanged("idCertificado")
        End Set
    End Property
    Private _idCertificado As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idPersona As Integer?
        Get
            Return _idPersona
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idPersona") : _idPersona = value : ReportPropertyChanged("idPersona")
        End Set
    End Property
    Private _idPersona As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Apellidos As String
        Get
            Return _Apellidos
        End Get
        Set(value As String)
            ReportPropertyChanging("Apellidos") : _Apellidos = value : ReportPropertyChanged("Apellidos")
        End Set
    End Property
    Private _Apellidos As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            ReportPropertyChanging("Codigo") : _Codigo = value : ReportPropertyChanged("Codigo")
        End Set
    End Property
    Private _Codigo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenedor_Claves As Byte()
        Get
            Return StructuralObject.GetValidValue(_Contenedor_Claves)
        End Get
        Set(value As Byte())
            ReportPropertyChanging("Contenedor_Claves") : _Contenedor_Claves = StructuralObject.SetValidValue(value, True) : ReportPropertyChanged("Contenedor_Claves")
        End Set
    End Property
    Private _Contenedor_Claves As Byte()

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property DNI As String
        Get
            Return _DNI
        End Get
        Set(value As String)
            ReportPropertyChanging("DNI") : _DNI = value : ReportPropertyChanged("DNI")
        End Set
    End Property
    Private _DNI As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CERT_ID As String
        Get
            Return _CERT_ID
        End Get
        Set(value As String)
            ReportPropertyChanging("CERT_ID") : _CERT_ID = value : ReportPropertyChanged("CERT_ID")
        End Set
    End Property
    Private _CERT_ID As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Fecha_Caducidad As Date
        Get
            Return _Fecha_Caducidad
        End Get
        Set(value As Date)
            ReportPropertyChanging("Fecha_Caducidad") : _Fecha_Caducidad = value : ReportPropertyChanged("Fecha_Caducidad")
        End Set
    End Property
    Private _Fecha_Caducidad As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Fecha_Creacion As Date
        Get
            Return _Fecha_Creacion
        End Get
        Set(value As Date)
            ReportPropertyChanging("Fecha_Creacion") : _Fecha_Creacion = value : ReportPropertyChanged("Fecha_Creacion")
        End Set
    End Property
    Private _Fecha_Creacion As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Fecha_Validez As Date
        Get
            Return _Fecha_Validez
        End Get
        Set(value As Date)
            ReportPropertyChanging("Fecha_Validez") : _Fecha_Validez = value : ReportPropertyChanged("Fecha_Validez")
        End Set
    End Property
    Private _Fecha_Validez As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ip_Expendedor As String
        Get
            Return _Ip_Expendedor
        End Get
        Set(value As String)
            ReportPropertyChanging("Ip_Expendedor") : _Ip_Expendedor = value : ReportPropertyChanged("Ip_Expendedor")
        End Set
    End Property
    Private _Ip_Expendedor As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Login_Expendedor As String
        Get
            Return _Login_Expendedor
        End Get
        Set(value As String)
            ReportPropertyChanging("Login_Expendedor") : _Login_Expendedor = value : ReportPropertyChanged("Login_Expendedor")
        End Set
    End Property
    Private _Login_Expendedor As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Numero_Personal As String
        Get
            Return _Numero_Personal
        End Get
        Set(value As String)
            ReportPropertyChanging("Numero_Personal") : _Numero_Personal = value : ReportPropertyChanged("Numero_Personal")
        End Set
    End Property
    Private _Numero_Personal As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(value As String)
            ReportPropertyChanging("Tipo") : _Tipo = value : ReportPropertyChanged("Tipo")
        End Set
    End Property
    Private _Tipo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Tipo_Contenido As String
        Get
            Return _Tipo_Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Tipo_Contenido") : _Tipo_Contenido = value : ReportPropertyChanged("Tipo_Contenido")
        End Set
    End Property
    Private _Tipo_Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Titulo As String
        Get
            Return _Titulo
        End Get
        Set(value As String)
            ReportPropertyChanging("Titulo") : _Titulo = value : ReportPropertyChanged("Titulo")
        End Set
    End Property
    Private _Titulo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Observaciones As String
        Get
            Return _Observaciones
        End Get
        Set(value As String)
            ReportPropertyChanging("Observaciones") : _Observaciones = value : ReportPropertyChanged("Observaciones")
        End Set
    End Property
    Private _Observaciones As String

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="codigospostales")>
Partial Public Class codigospostales
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idCodigoPostal As Integer
        Get
            Return _idCodigoPostal
        End Get
        Set(value As Integer)
            If _idCodigoPostal <> value Then ReportPropertyChanging("idCodigoPostal") : _idCodigoPostal = value : ReportPropertyChanged("idCodigoPostal")
        End Set
    End Property
    Private _idCodigoPostal As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CodigoPostal As String
        Get
            Return _CodigoPostal
        End Get
        Set(value As String)
            ReportPropertyChanging("CodigoPostal") : _CodigoPostal = value : ReportPropertyChanged("CodigoPostal")
        End Set
    End Property
    Private _CodigoPostal As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idMunicipio As Integer
        Get
            Return _idMunicipio
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idMunicipio") : _idMunicipio = value : ReportPropertyChanged("idMunicipio")
        End Set
    End Property
    Private _idMunicipio As Integer

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_codigospostales_idMunicipio", "municipios")>
    Public Property municipios As municipios
        Get
            Return Relaciones(Me).GetRelatedReference(Of municipios)("gestioncacoaModel.FK_codigospostales_idMunicipio", "municipios").Value
        End Get
        Set(value As municipios)
            Relaciones(Me).GetRelatedReference(Of municipios)("gestioncacoaModel.FK_codigospostales_idMunicipio", "municipios").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="componentesentidades")>
Partial Public Class componentesentidades
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idComponente As Integer
        Get
            Return _idComponente
        End Get
        Set(value As Integer)
            If _idComponente <> value Then ReportPropertyChanging("idComponente") : _idComponente = value : ReportPropertyChanged("idComponente")
        End Set
    End Property
    Private _idComponente As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idEntidad As Integer
        Get
            Return _idEntidad
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idEntidad") : _idEntidad = value : ReportPropertyChanged("idEntidad")
        End Set
    End Property
    Private _idEntidad As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CorreoElectronico As String
        Get
            Return _CorreoElectronico
        End Get
        Set(value As String)
            ReportPropertyChanging("CorreoElectronico") : _CorreoElectronico = value : ReportPropertyChanged("CorreoElectronico")
        End Set
    End Property
    Private _CorreoElectronico As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="correos")>
Partial Public Class correos
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idCorreo As Integer
        Get
            Return _idCorreo
        End Get
        Set(value As Integer)
            If _idCorreo <> value Then ReportPropertyChanging("idCorreo") : _idCorreo = value : ReportPropertyChanged("idCorreo")
        End Set
    End Property
    Private _idCorreo As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCuenta As Integer?
        Get
            Return _idCuenta
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCuenta") : _idCuenta = value : ReportPropertyChanged("idCuenta")
        End Set
    End Property
    Private _idCuenta As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idFichero As Integer?
        Get
            Return _idFichero
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idFichero") : _idFichero = value : ReportPropertyChanged("idFichero")
        End Set
    End Property
    Private _idFichero As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Remitente As String
        Get
            Return _Remitente
        End Get
        Set(value As String)
            ReportPropertyChanging("Remitente") : _Remitente = value : ReportPropertyChanged("Remitente")
        End Set
    End Property
    Private _Remitente As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property DireccionRespuesta As String
        Get
            Return _DireccionRespuesta
        End Get
        Set(value As String)
            ReportPropertyChanging("DireccionRespuesta") : _DireccionRespuesta = value : ReportPropertyChanged("DireccionRespuesta")
        End Set
    End Property
    Private _DireccionRespuesta As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Destinatario As String
        Get
            Return _Destinatario
        End Get
        Set(value As String)
            ReportPropertyChanging("Destinatario") : _Destinatario = value : ReportPropertyChanged("Destinatario")
        End Set
    End Property
    Private _Destinatario As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CopiaOculta As String
        Get
            Return _CopiaOculta
        End Get
        Set(value As String)
            ReportPropertyChanging("CopiaOculta") : _CopiaOculta = value : ReportPropertyChanged("CopiaOculta")
        End Set
    End Property
    Private _CopiaOculta As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Asunto As String
        Get
            Return _Asunto
        End Get
        Set(value As String)
            ReportPropertyChanging("Asunto") : _Asunto = value : ReportPropertyChanged("Asunto")
        End Set
    End Property
    Private _Asunto As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Cuerpo As String
        Get
            Return _Cuerpo
        End Get
        Set(value As String)
            ReportPropertyChanging("Cuerpo") : _Cuerpo = value : ReportPropertyChanged("Cuerpo")
        End Set
    End Property
    Private _Cuerpo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaCreacion As Date
        Get
            Return _FechaCreacion
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaCreacion") : _FechaCreacion = value : ReportPropertyChanged("FechaCreacion")
        End Set
    End Property
    Private _FechaCreacion As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaEnvio As Date?
        Get
            Return _FechaEnvio
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaEnvio") : _FechaEnvio = value : ReportPropertyChanged("FechaEnvio")
        End Set
    End Property
    Private _FechaEnvio As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregent_idCorreo", "destinatariosregent")>
    Public Property destinatariosregent As EntityCollection(Of destinatariosregent)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of destinatariosregent)("gestioncacoaModel.FK_destinatariosregent_idCorreo", "destinatariosregent")
        End Get
        Set(value As EntityCollection(Of destinatariosregent))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of destinatariosregent)("gestioncacoaModel.FK_destinatariosregent_idCorreo", "destinatariosregent", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registrosalida_idCorreo", "registrosalida")>
    Public Property registrosalida As EntityCollection(Of registrosalida)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of registrosalida)("gestioncacoaModel.FK_registrosalida_idCorreo", "registrosalida")
        End Get
        Set(value As EntityCollection(Of registrosalida))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of registrosalida)("gestioncacoaModel.FK_registrosalida_idCorreo", "registrosalida", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_correos_idFichero", "ficheros")>
    Public Property ficheros As ficheros
        Get
            Return Relaciones(Me).GetRelatedReference(Of ficheros)("gestioncacoaModel.FK_correos_idFichero", "ficheros").Value
        End Get
        Set(value As ficheros)
            Relaciones(Me).GetRelatedReference(Of ficheros)("gestioncacoaModel.FK_correos_idFichero", "ficheros").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="cuentascorreo")>
Partial Public Class cuentascorreo
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idCuenta As Integer
        Get
            Return _idCuenta
        End Get
        Set(value As Integer)
            If _idCuenta <> value Then ReportPropertyChanging("idCuenta") : _idCuenta = value : ReportPropertyChanged("idCuenta")
        End Set
    End Property
    Private _idCuenta As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            ReportPropertyChanging("Codigo") : _Codigo = value : ReportPropertyChanged("Codigo")
        End Set
    End Property
    Private _Codigo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CuentaCorreo As String
        Get
            Return _CuentaCorreo
        End Get
        Set(value As String)
            ReportPropertyChanging("CuentaCorreo") : _CuentaCorreo = value : ReportPropertyChanged("CuentaCorreo")
        End Set
    End Property
    Private _CuentaCorreo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Remitente As String
        Get
            Return _Remitente
        End Get
        Set(value As String)
            ReportPropertyChanging("Remitente") : _Remitente = value : ReportPropertyChanged("Remitente")
        End Set
    End Property
    Private _Remitente As String

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="destinatariosregent")>
Partial Public Class destinatariosregent
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idDestinatario As Integer
        Get
            Return _idDestinatario
        End Get
        Set(value As Integer)
            If _idDestinatario <> value Then ReportPropertyChanging("idDestinatario") : _idDestinatario = value : ReportPropertyChanged("idDestinatario")
        End Set
    End Property
    Private _idDestinatario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idRegistroEntrada As Integer
        Get
            Return _idRegistroEntrada
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idRegistroEntrada") : _idRegistroEntrada = value : ReportPropertyChanged("idRegistroEntrada")
        End Set
    End Property
    Private _idRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idPersona As Integer
        Get
            Return _idPersona
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idPersona") : _idPersona = value : ReportPropertyChanged("idPersona")
        End Set
    End Property
    Private _idPersona As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CorreoElectronico As String
        Get
            Return _CorreoElectronico
        End Get
        Set(value As String)
            ReportPropertyChanging("CorreoElectronico") : _CorreoElectronico = value : ReportPropertyChanged("CorreoElectronico")
        End Set
    End Property
    Private _CorreoElectronico As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaVisto As Date?
        Get
            Return _FechaVisto
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaVisto") : _FechaVisto = value : ReportPropertyChanged("FechaVisto")
        End Set
    End Property
    Private _FechaVisto As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCorreo As Integer?
        Get
            Return _idCorreo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCorreo") : _idCorreo = value : ReportPropertyChanged("idCorreo")
        End Set
    End Property
    Private _idCorreo As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregent_idRegistroEntrada", "registroentrada")>
    Public Property registroentrada As registroentrada
        Get
            Return Relaciones(Me).GetRelatedReference(Of registroentrada)("gestioncacoaModel.FK_destinatariosregent_idRegistroEntrada", "registroentrada").Value
        End Get
        Set(value As registroentrada)
            Relaciones(Me).GetRelatedReference(Of registroentrada)("gestioncacoaModel.FK_destinatariosregent_idRegistroEntrada", "registroentrada").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregent_idPersona", "personas")>
    Public Property personas As personas
        Get
            Return Relaciones(Me).GetRelatedReference(Of personas)("gestioncacoaModel.FK_destinatariosregent_idPersona", "personas").Value
        End Get
        Set(value As personas)
            Relaciones(Me).GetRelatedReference(Of personas)("gestioncacoaModel.FK_destinatariosregent_idPersona", "personas").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregent_idCorreo", "correos")>
    Public Property correos As correos
        Get
            Return Relaciones(Me).GetRelatedReference(Of correos)("gestioncacoaModel.FK_destinatariosregent_idCorreo", "correos").Value
        End Get
        Set(value As correos)
            Relaciones(Me).GetRelatedReference(Of correos)("gestioncacoaModel.FK_destinatariosregent_idCorreo", "correos").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="destinatariosregistrosalida")>
Partial Public Class destinatariosregistrosalida
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idDestinatario As Integer
        Get
            Return _idDestinatario
        End Get
        Set(value As Integer)
            If _idDestinatario <> value Then ReportPropertyChanging("idDestinatario") : _idDestinatario = value : ReportPropertyChanged("idDestinatario")
        End Set
    End Property
    Private _idDestinatario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idRegistroSalida As Integer
        Get
            Return _idRegistroSalida
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idRegistroSalida") : _idRegistroSalida = value : ReportPropertyChanged("idRegistroSalida")
        End Set
    End Property
    Private _idRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idComunicante As Integer
        Get
            Return _idComunicante
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idComunicante") : _idComunicante = value : ReportPropertyChanged("idComunicante")
        End Set
    End Property
    Private _idComunicante As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idDepartamentoOPersona As Integer?
        Get
            Return _idDepartamentoOPersona
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idDepartamentoOPersona") : _idDepartamentoOPersona = value : ReportPropertyChanged("idDepartamentoOPersona")
        End Set
    End Property
    Private _idDepartamentoOPersona As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregistrosalida_idRegistroSalida", "registrosalida")>
    Public Property registrosalida As registrosalida
        Get
            Return Relaciones(Me).GetRelatedReference(Of registrosalida)("gestioncacoaModel.FK_destinatariosregistrosalida_idRegistroSalida", "registrosalida").Value
        End Get
        Set(value As registrosalida)
            Relaciones(Me).GetRelatedReference(Of registrosalida)("gestioncacoaModel.FK_destinatariosregistrosalida_idRegistroSalida", "registrosalida").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregistrosalida_idComunicante", "entidades")>
    Public Property entidades As entidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_destinatariosregistrosalida_idComunicante", "entidades").Value
        End Get
        Set(value As entidades)
            Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_destinatariosregistrosalida_idComunicante", "entidades").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregistrosalida_idDepartamentoOPersona", "componentesentidades")>
    Public Property componentesentidades As componentesentidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_destinatariosregistrosalida_idDepartamentoOPersona", "componentesentidades").Value
        End Get
        Set(value As componentesentidades)
            Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_destinatariosregistrosalida_idDepartamentoOPersona", "componentesentidades").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="destinatariostiporegent")>
Partial Public Class destinatariostiporegent
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idDestinatario As Integer
        Get
            Return _idDestinatario
        End Get
        Set(value As Integer)
            If _idDestinatario <> value Then ReportPropertyChanging("idDestinatario") : _idDestinatario = value : ReportPropertyChanged("idDestinatario")
        End Set
    End Property
    Private _idDestinatario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idTipoRegistroEntrada As Integer
        Get
            Return _idTipoRegistroEntrada
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idTipoRegistroEntrada") : _idTipoRegistroEntrada = value : ReportPropertyChanged("idTipoRegistroEntrada")
        End Set
    End Property
    Private _idTipoRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idPersona As Integer
        Get
            Return _idPersona
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idPersona") : _idPersona = value : ReportPropertyChanged("idPersona")
        End Set
    End Property
    Private _idPersona As Integer

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariostiporegent_idPersona", "personas")>
    Public Property personas As personas
        Get
            Return Relaciones(Me).GetRelatedReference(Of personas)("gestioncacoaModel.FK_destinatariostiporegent_idPersona", "personas").Value
        End Get
        Set(value As personas)
            Relaciones(Me).GetRelatedReference(Of personas)("gestioncacoaModel.FK_destinatariostiporegent_idPersona", "personas").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="destinatariostiposregistrosalida")>
Partial Public Class destinatariostiposregistrosalida
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idDestinatario As Integer
        Get
            Return _idDestinatario
        End Get
        Set(value As Integer)
            If _idDestinatario <> value Then ReportPropertyChanging("idDestinatario") : _idDestinatario = value : ReportPropertyChanged("idDestinatario")
        End Set
    End Property
    Private _idDestinatario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idTipoRegistroSalida As Integer
        Get
            Return _idTipoRegistroSalida
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idTipoRegistroSalida") : _idTipoRegistroSalida = value : ReportPropertyChanged("idTipoRegistroSalida")
        End Set
    End Property
    Private _idTipoRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idComunicante As Integer
        Get
            Return _idComunicante
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idComunicante") : _idComunicante = value : ReportPropertyChanged("idComunicante")
        End Set
    End Property
    Private _idComunicante As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idDepartamentoOPersona As Integer?
        Get
            Return _idDepartamentoOPersona
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idDepartamentoOPersona") : _idDepartamentoOPersona = value : ReportPropertyChanged("idDepartamentoOPersona")
        End Set
    End Property
    Private _idDepartamentoOPersona As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariostiposregistrosalida_idComunicante", "entidades")>
    Public Property entidades As entidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_destinatariostiposregistrosalida_idComunicante", "entidades").Value
        End Get
        Set(value As entidades)
            Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_destinatariostiposregistrosalida_idComunicante", "entidades").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariostiposregistrosalida_idDepartamentoOPersona", "componentesentidades")>
    Public Property componentesentidades As componentesentidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_destinatariostiposregistrosalida_idDepartamentoOPersona", "componentesentidades").Value
        End Get
        Set(value As componentesentidades)
            Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_destinatariostiposregistrosalida_idDepartamentoOPersona", "componentesentidades").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="entidades")>
Partial Public Class entidades
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idEntidad As Integer
        Get
            Return _idEntidad
        End Get
        Set(value As Integer)
            If _idEntidad <> value Then ReportPropertyChanging("idEntidad") : _idEntidad = value : ReportPropertyChanged("idEntidad")
        End Set
    End Property
    Private _idEntidad As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property RazonSocial As String
        Get
            Return _RazonSocial
        End Get
        Set(value As String)
            ReportPropertyChanging("RazonSocial") : _RazonSocial = value : ReportPropertyChanged("RazonSocial")
        End Set
    End Property
    Private _RazonSocial As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CIF As String
        Get
            Return _CIF
        End Get
        Set(value As String)
            ReportPropertyChanging("CIF") : _CIF = value : ReportPropertyChanged("CIF")
        End Set
    End Property
    Private _CIF As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CIFRepresentante As String
        Get
            Return _CIFRepresentante
        End Get
        Set(value As String)
            ReportPropertyChanging("CIFRepresentante") : _CIFRepresentante = value : ReportPropertyChanged("CIFRepresentante")
        End Set
    End Property
    Private _CIFRepresentante As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Domicilio As String
        Get
            Return _Domicilio
        End Get
        Set(value As String)
            ReportPropertyChanging("Domicilio") : _Domicilio = value : ReportPropertyChanged("Domicilio")
        End Set
    End Property
    Private _Domicilio As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idTipoDomicilio As Integer?
        Get
            Return _idTipoDomicilio
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idTipoDomicilio") : _idTipoDomicilio = value : ReportPropertyChanged("idTipoDomicilio")
        End Set
    End Property
    Private _idTipoDomicilio As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CodigoPostal As String
        Get
            Return _CodigoPostal
        End Get
        Set(value As String)
            ReportPropertyChanging("CodigoPostal") : _CodigoPostal = value : ReportPropertyChanged("CodigoPostal")
        End Set
    End Property
    Private _CodigoPostal As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Poblacion As String
        Get
            Return _Poblacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Poblacion") : _Poblacion = value : ReportPropertyChanged("Poblacion")
        End Set
    End Property
    Private _Poblacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Provincia As String
        Get
            Return _Provincia
        End Get
        Set(value As String)
            ReportPropertyChanging("Provincia") : _Provincia = value : ReportPropertyChanged("Provincia")
        End Set
    End Property
    Private _Provincia As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Telefono1 As String
        Get
            Return _Telefono1
        End Get
        Set(value As String)
            ReportPropertyChanging("Telefono1") : _Telefono1 = value : ReportPropertyChanged("Telefono1")
        End Set
    End Property
    Private _Telefono1 As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            ReportPropertyChanging("Email") : _Email = value : ReportPropertyChanged("Email")
        End Set
    End Property
    Private _Email As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentesregistroentrada_idComunicante", "remitentesregistroentrada")>
    Public Property registrosentrada As EntityCollection(Of remitentesregistroentrada)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of remitentesregistroentrada)("gestioncacoaModel.FK_remitentesregistroentrada_idComunicante", "remitentesregistroentrada")
        End Get
        Set(value As EntityCollection(Of remitentesregistroentrada))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of remitentesregistroentrada)("gestioncacoaModel.FK_remitentesregistroentrada_idComunicante", "remitentesregistroentrada", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregistrosalida_idComunicante", "destinatariosregistrosalida")>
    Public Property registrossalida As EntityCollection(Of destinatariosregistrosalida)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of destinatariosregistrosalida)("gestioncacoaModel.FK_destinatariosregistrosalida_idComunicante", "destinatariosregistrosalida")
        End Get
        Set(value As EntityCollection(Of destinatariosregistrosalida))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of destinatariosregistrosalida)("gestioncacoaModel.FK_destinatariosregistrosalida_idComunicante", "destinatariosregistrosalida", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_componentesentidades_idEntidad", "componentesentidades")>
    Public Property componentesentidades As EntityCollection(Of componentesentidades)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of componentesentidades)("gestioncacoaModel.FK_componentesentidades_idEntidad", "componentesentidades")
        End Get
        Set(value As EntityCollection(Of componentesentidades))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of componentesentidades)("gestioncacoaModel.FK_componentesentidades_idEntidad", "componentesentidades", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="enumeraciones")>
Partial Public Class enumeraciones
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idEnumeracion As Integer
        Get
            Return _idEnumeracion
        End Get
        Set(value As Integer)
            If _idEnumeracion <> value Then ReportPropertyChanging("idEnumeracion") : _idEnumeracion = value : ReportPropertyChanged("idEnumeracion")
        End Set
    End Property
    Private _idEnumeracion As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idGrupoEnumeracion As Integer
        Get
            Return _idGrupoEnumeracion
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idGrupoEnumeracion") : _idGrupoEnumeracion = value : ReportPropertyChanged("idGrupoEnumeracion")
        End Set
    End Property
    Private _idGrupoEnumeracion As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            ReportPropertyChanging("Codigo") : _Codigo = value : ReportPropertyChanged("Codigo")
        End Set
    End Property
    Private _Codigo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ValorAlfabetico1 As String
        Get
            Return _ValorAlfabetico1
        End Get
        Set(value As String)
            ReportPropertyChanging("ValorAlfabetico1") : _ValorAlfabetico1 = value : ReportPropertyChanged("ValorAlfabetico1")
        End Set
    End Property
    Private _ValorAlfabetico1 As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ValorAlfabeticoLargo As String
        Get
            Return _ValorAlfabeticoLargo
        End Get
        Set(value As String)
            ReportPropertyChanging("ValorAlfabeticoLargo") : _ValorAlfabeticoLargo = value : ReportPropertyChanged("ValorAlfabeticoLargo")
        End Set
    End Property
    Private _ValorAlfabeticoLargo As String

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_enumeraciones_idGrupoEnumeracion", "gruposenumeraciones")>
    Public Property gruposenumeraciones As gruposenumeraciones
        Get
            Return Relaciones(Me).GetRelatedReference(Of gruposenumeraciones)("gestioncacoaModel.FK_enumeraciones_idGrupoEnumeracion", "gruposenumeraciones").Value
        End Get
        Set(value As gruposenumeraciones)
            Relaciones(Me).GetRelatedReference(Of gruposenumeraciones)("gestioncacoaModel.FK_enumeraciones_idGrupoEnumeracion", "gruposenumeraciones").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="ficheros")>
Partial Public Class ficheros
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idFichero As Integer
        Get
            Return _idFichero
        End Get
        Set(value As Integer)
            If _idFichero <> value Then ReportPropertyChanging("idFichero") : _idFichero = value : ReportPropertyChanged("idFichero")
        End Set
    End Property
    Private _idFichero As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idTipo As Integer
        Get
            Return _idTipo
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idTipo") : _idTipo = value : ReportPropertyChanged("idTipo")
        End Set
    End Property
    Private _idTipo As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NombreFichero As String
        Get
            Return _NombreFichero
        End Get
        Set(value As String)
            ReportPropertyChanging("NombreFichero") : _NombreFichero = value : ReportPropertyChanged("NombreFichero")
        End Set
    End Property
    Private _NombreFichero As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaCreacion As Date
        Get
            Return _FechaCreacion
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaCreacion") : _FechaCreacion = value : ReportPropertyChanged("FechaCreacion")
        End Set
    End Property
    Private _FechaCreacion As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Fichero As Byte()
        Get
            Return StructuralObject.GetValidValue(_Fichero)
        End Get
        Set(value As Byte())
            ReportPropertyChanging("Fichero") : _Fichero = StructuralObject.SetValidValue(value, True) : ReportPropertyChanged("Fichero")
        End Set
    End Property
    Private _Fichero As Byte()

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="ficherosconfiguracion")>
Partial Public Class ficherosconfiguracion
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idFicheroConfiguracion As Integer
        Get
            Return _idFicheroConfiguracion
        End Get
        Set(value As Integer)
            If _idFicheroConfiguracion <> value Then ReportPropertyChanging("idFicheroConfiguracion") : _idFicheroConfiguracion = value : ReportPropertyChanged("idFicheroConfiguracion")
        End Set
    End Property
    Private _idFicheroConfiguracion As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            ReportPropertyChanging("Codigo") : _Codigo = value : ReportPropertyChanged("Codigo")
        End Set
    End Property
    Private _Codigo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Tipo As String
        Get
            Return _Tipo
        End Get
        Set(value As String)
            ReportPropertyChanging("Tipo") : _Tipo = value : ReportPropertyChanged("Tipo")
        End Set
    End Property
    Private _Tipo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idUsuario As Integer?
        Get
            Return _idUsuario
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idUsuario") : _idUsuario = value : ReportPropertyChanged("idUsuario")
        End Set
    End Property
    Private _idUsuario As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Configuracion As Byte()
        Get
            Return StructuralObject.GetValidValue(_Configuracion)
        End Get
        Set(value As Byte())
            ReportPropertyChanging("Configuracion") : _Configuracion = StructuralObject.SetValidValue(value, True) : ReportPropertyChanged("Configuracion")
        End Set
    End Property
    Private _Configuracion As Byte()

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="firmantesregistro")>
Partial Public Class firmantesregistro
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idFirmante As Integer
        Get
            Return _idFirmante
        End Get
        Set(value As Integer)
            If _idFirmante <> value Then ReportPropertyChanging("idFirmante") : _idFirmante = value : ReportPropertyChanged("idFirmante")
        End Set
    End Property
    Private _idFirmante As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idPersona As Integer
        Get
            Return _idPersona
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idPersona") : _idPersona = value : ReportPropertyChanged("idPersona")
        End Set
    End Property
    Private _idPersona As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ApellidosNombre As String
        Get
            Return _ApellidosNombre
        End Get
        Set(value As String)
            ReportPropertyChanging("ApellidosNombre") : _ApellidosNombre = value : ReportPropertyChanged("ApellidosNombre")
        End Set
    End Property
    Private _ApellidosNombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCuenta As Integer?
        Get
            Return _idCuenta
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCuenta") : _idCuenta = value : ReportPropertyChanged("idCuenta")
        End Set
    End Property
    Private _idCuenta As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Cargo As String
        Get
            Return _Cargo
        End Get
        Set(value As String)
            ReportPropertyChanging("Cargo") : _Cargo = value : ReportPropertyChanged("Cargo")
        End Set
    End Property
    Private _Cargo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_firmantesregistro_idPersona", "personas")>
    Public Property personas As personas
        Get
            Return Relaciones(Me).GetRelatedReference(Of personas)("gestioncacoaModel.FK_firmantesregistro_idPersona", "personas").Value
        End Get
        Set(value As personas)
            Relaciones(Me).GetRelatedReference(Of personas)("gestioncacoaModel.FK_firmantesregistro_idPersona", "personas").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="gruposenumeraciones")>
Partial Public Class gruposenumeraciones
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idGrupoEnumeracion As Integer
        Get
            Return _idGrupoEnumeracion
        End Get
        Set(value As Integer)
            If _idGrupoEnumeracion <> value Then ReportPropertyChanging("idGrupoEnumeracion") : _idGrupoEnumeracion = value : ReportPropertyChanged("idGrupoEnumeracion")
        End Set
    End Property
    Private _idGrupoEnumeracion As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Grupo As String
        Get
            Return _Grupo
        End Get
        Set(value As String)
            ReportPropertyChanging("Grupo") : _Grupo = value : ReportPropertyChanged("Grupo")
        End Set
    End Property
    Private _Grupo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Oculto As Boolean
        Get
            Return _Oculto
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("Oculto") : _Oculto = value : ReportPropertyChanged("Oculto")
        End Set
    End Property
    Private _Oculto As Boolean

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_enumeraciones_idGrupoEnumeracion", "enumeraciones")>
    Public Property enumeraciones As EntityCollection(Of enumeraciones)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of enumeraciones)("gestioncacoaModel.FK_enumeraciones_idGrupoEnumeracion", "enumeraciones")
        End Get
        Set(value As EntityCollection(Of enumeraciones))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of enumeraciones)("gestioncacoaModel.FK_enumeraciones_idGrupoEnumeracion", "enumeraciones", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="gruposmenus")>
Partial Public Class gruposmenus
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idGrupoMenu As Integer
        Get
            Return _idGrupoMenu
        End Get
        Set(value As Integer)
            If _idGrupoMenu <> value Then ReportPropertyChanging("idGrupoMenu") : _idGrupoMenu = value : ReportPropertyChanged("idGrupoMenu")
        End Set
    End Property
    Private _idGrupoMenu As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="gruposusuarios")>
Partial Public Class gruposusuarios
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idGrupo As Integer
        Get
            Return _idGrupo
        End Get
        Set(value As Integer)
            If _idGrupo <> value Then ReportPropertyChanging("idGrupo") : _idGrupo = value : ReportPropertyChanged("idGrupo")
        End Set
    End Property
    Private _idGrupo As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idGrupoMenu As Integer?
        Get
            Return _idGrupoMenu
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idGrupoMenu") : _idGrupoMenu = value : ReportPropertyChanged("idGrupoMenu")
        End Set
    End Property
    Private _idGrupoMenu As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_usuarios_idGrupo", "usuarios")>
    Public Property usuarios As EntityCollection(Of usuarios)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of usuarios)("gestioncacoaModel.FK_usuarios_idGrupo", "usuarios")
        End Get
        Set(value As EntityCollection(Of usuarios))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of usuarios)("gestioncacoaModel.FK_usuarios_idGrupo", "usuarios", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="logs")>
Partial Public Class logs
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idLog As Integer
        Get
            Return _idLog
        End Get
        Set(value As Integer)
            If _idLog <> value Then ReportPropertyChanging("idLog") : _idLog = value : ReportPropertyChanged("idLog")
        End Set
    End Property
    Private _idLog As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Aplicacion As String
        Get
            Return _Aplicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Aplicacion") : _Aplicacion = value : ReportPropertyChanged("Aplicacion")
        End Set
    End Property
    Private _Aplicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property id As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            ReportPropertyChanging("id") : _id = value : ReportPropertyChanged("id")
        End Set
    End Property
    Private _id As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idRelacionado As Integer?
        Get
            Return _idRelacionado
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idRelacionado") : _idRelacionado = value : ReportPropertyChanged("idRelacionado")
        End Set
    End Property
    Private _idRelacionado As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Accion As String
        Get
            Return _Accion
        End Get
        Set(value As String)
            ReportPropertyChanging("Accion") : _Accion = value : ReportPropertyChanged("Accion")
        End Set
    End Property
    Private _Accion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaAccion As Date
        Get
            Return _FechaAccion
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaAccion") : _FechaAccion = value : ReportPropertyChanged("FechaAccion")
        End Set
    End Property
    Private _FechaAccion As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idUsuarioAccion As Integer?
        Get
            Return _idUsuarioAccion
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idUsuarioAccion") : _idUsuarioAccion = value : ReportPropertyChanged("idUsuarioAccion")
        End Set
    End Property
    Private _idUsuarioAccion As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ip As String
        Get
            Return _ip
        End Get
        Set(value As String)
            ReportPropertyChanging("ip") : _ip = value : ReportPropertyChanged("ip")
        End Set
    End Property
    Private _ip As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property LogXML As String
        Get
            Return _LogXML
        End Get
        Set(value As String)
            ReportPropertyChanging("LogXML") : _LogXML = value : ReportPropertyChanged("LogXML")
        End Set
    End Property
    Private _LogXML As String

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="municipios")>
Partial Public Class municipios
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idMunicipio As Integer
        Get
            Return _idMunicipio
        End Get
        Set(value As Integer)
            If _idMunicipio <> value Then ReportPropertyChanging("idMunicipio") : _idMunicipio = value : ReportPropertyChanged("idMunicipio")
        End Set
    End Property
    Private _idMunicipio As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idProvincia As Integer
        Get
            Return _idProvincia
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idProvincia") : _idProvincia = value : ReportPropertyChanged("idProvincia")
        End Set
    End Property
    Private _idProvincia As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CodigoMunicipio As String
        Get
            Return _CodigoMunicipio
        End Get
        Set(value As String)
            ReportPropertyChanging("CodigoMunicipio") : _CodigoMunicipio = value : ReportPropertyChanged("CodigoMunicipio")
        End Set
    End Property
    Private _CodigoMunicipio As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_municipios_idProvincia", "provincias")>
    Public Property provincias As provincias
        Get
            Return Relaciones(Me).GetRelatedReference(Of provincias)("gestioncacoaModel.FK_municipios_idProvincia", "provincias").Value
        End Get
        Set(value As provincias)
            Relaciones(Me).GetRelatedReference(Of provincias)("gestioncacoaModel.FK_municipios_idProvincia", "provincias").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="organos")>
Partial Public Class organos
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idOrgano As Integer
        Get
            Return _idOrgano
        End Get
        Set(value As Integer)
            If _idOrgano <> value Then ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            ReportPropertyChanging("Codigo") : _Codigo = value : ReportPropertyChanged("Codigo")
        End Set
    End Property
    Private _Codigo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCuenta As Integer?
        Get
            Return _idCuenta
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCuenta") : _idCuenta = value : ReportPropertyChanged("idCuenta")
        End Set
    End Property
    Private _idCuenta As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaInicioRegistro As Date?
        Get
            Return _FechaInicioRegistro
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaInicioRegistro") : _FechaInicioRegistro = value : ReportPropertyChanged("FechaInicioRegistro")
        End Set
    End Property
    Private _FechaInicioRegistro As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_organos_idCuenta", "cuentascorreo")>
    Public Property cuentascorreo As cuentascorreo
        Get
            Return Relaciones(Me).GetRelatedReference(Of cuentascorreo)("gestioncacoaModel.FK_organos_idCuenta", "cuentascorreo").Value
        End Get
        Set(value As cuentascorreo)
            Relaciones(Me).GetRelatedReference(Of cuentascorreo)("gestioncacoaModel.FK_organos_idCuenta", "cuentascorreo").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="palabrasenpdf")>
Partial Public Class palabrasenpdf
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idPalabra As Integer
        Get
            Return _idPalabra
        End Get
        Set(value As Integer)
            If _idPalabra <> value Then ReportPropertyChanging("idPalabra") : _idPalabra = value : ReportPropertyChanged("idPalabra")
        End Set
    End Property
    Private _idPalabra As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Aplicacion As Integer
        Get
            Return _Aplicacion
        End Get
        Set(value As Integer)
            ReportPropertyChanging("Aplicacion") : _Aplicacion = value : ReportPropertyChanged("Aplicacion")
        End Set
    End Property
    Private _Aplicacion As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idAplicacion As Integer?
        Get
            Return _idAplicacion
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idAplicacion") : _idAplicacion = value : ReportPropertyChanged("idAplicacion")
        End Set
    End Property
    Private _idAplicacion As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Palabra As String
        Get
            Return _Palabra
        End Get
        Set(value As String)
            ReportPropertyChanging("Palabra") : _Palabra = value : ReportPropertyChanged("Palabra")
        End Set
    End Property
    Private _Palabra As String

End Class

' Not in namespace bdBELTERIA itself: there a bare Permisos in a file that imports bdBELTERIA and tsWPF would be ambiguous (EF4 maps no nested types, so a module cannot hold it).
Namespace Seguridad
    <EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="permisos")>
    Partial Public Class permisos
        Inherits EntityObject

        <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
        Public Property idPermiso As Integer
            Get
                Return _idPermiso
            End Get
            Set(value As Integer)
                If _idPermiso <> value Then ReportPropertyChanging("idPermiso") : _idPermiso = value : ReportPropertyChanged("idPermiso")
            End Set
        End Property
        Private _idPermiso As Integer

        <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
        Public Property CodigoPermiso As String
            Get
                Return _CodigoPermiso
            End Get
            Set(value As String)
                ReportPropertyChanging("CodigoPermiso") : _CodigoPermiso = value : ReportPropertyChanged("CodigoPermiso")
            End Set
        End Property
        Private _CodigoPermiso As String

        <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
        Public Property idTipo As Integer?
            Get
                Return _idTipo
            End Get
            Set(value As Integer?)
                ReportPropertyChanging("idTipo") : _idTipo = value : ReportPropertyChanged("idTipo")
            End Set
        End Property
        Private _idTipo As Integer?

        <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_autorizacionesgrupos_idPermiso", "autorizacionesgrupos")>
        Public Property autorizacionesgrupos As EntityCollection(Of autorizacionesgrupos)
            Get
                Return Relaciones(Me).GetRelatedCollection(Of autorizacionesgrupos)("gestioncacoaModel.FK_autorizacionesgrupos_idPermiso", "autorizacionesgrupos")
            End Get
            Set(value As EntityCollection(Of autorizacionesgrupos))
                If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of autorizacionesgrupos)("gestioncacoaModel.FK_autorizacionesgrupos_idPermiso", "autorizacionesgrupos", value)
            End Set
        End Property

        <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_autorizacionesusuarios_idPermiso", "autorizacionesusuarios")>
        Public Property autorizacionesusuarios As EntityCollection(Of autorizacionesusuarios)
            Get
                Return Relaciones(Me).GetRelatedCollection(Of autorizacionesusuarios)("gestioncacoaModel.FK_autorizacionesusuarios_idPermiso", "autorizacionesusuarios")
            End Get
            Set(value As EntityCollection(Of autorizacionesusuarios))
                If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of autorizacionesusuarios)("gestioncacoaModel.FK_autorizacionesusuarios_idPermiso", "autorizacionesusuarios", value)
            End Set
        End Property

    End Class

End Namespace

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="personas")>
Partial Public Class personas
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idPersona As Integer
        Get
            Return _idPersona
        End Get
        Set(value As Integer)
            If _idPersona <> value Then ReportPropertyChanging("idPersona") : _idPersona = value : ReportPropertyChanged("idPersona")
        End Set
    End Property
    Private _idPersona As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Apellidos As String
        Get
            Return _Apellidos
        End Get
        Set(value As String)
            ReportPropertyChanging("Apellidos") : _Apellidos = value : ReportPropertyChanged("Apellidos")
        End Set
    End Property
    Private _Apellidos As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ApellidosNombre As String
        Get
            Return _ApellidosNombre
        End Get
        Set(value As String)
            ReportPropertyChanging("ApellidosNombre") : _ApellidosNombre = value : ReportPropertyChanged("ApellidosNombre")
        End Set
    End Property
    Private _ApellidosNombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property TipoDocumento As Integer?
        Get
            Return _TipoDocumento
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("TipoDocumento") : _TipoDocumento = value : ReportPropertyChanged("TipoDocumento")
        End Set
    End Property
    Private _TipoDocumento As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property DocumentoIdentidad As String
        Get
            Return _DocumentoIdentidad
        End Get
        Set(value As String)
            ReportPropertyChanging("DocumentoIdentidad") : _DocumentoIdentidad = value : ReportPropertyChanged("DocumentoIdentidad")
        End Set
    End Property
    Private _DocumentoIdentidad As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CorreoElectronico As String
        Get
            Return _CorreoElectronico
        End Get
        Set(value As String)
            ReportPropertyChanging("CorreoElectronico") : _CorreoElectronico = value : ReportPropertyChanged("CorreoElectronico")
        End Set
    End Property
    Private _CorreoElectronico As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idOrgano As Integer?
        Get
            Return _idOrgano
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idUsuario As Integer?
        Get
            Return _idUsuario
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idUsuario") : _idUsuario = value : ReportPropertyChanged("idUsuario")
        End Set
    End Property
    Private _idUsuario As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property AccesoAlPrograma As Boolean
        Get
            Return _AccesoAlPrograma
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("AccesoAlPrograma") : _AccesoAlPrograma = value : ReportPropertyChanged("AccesoAlPrograma")
        End Set
    End Property
    Private _AccesoAlPrograma As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property ReceptorRegistroEntrada As Boolean
        Get
            Return _ReceptorRegistroEntrada
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("ReceptorRegistroEntrada") : _ReceptorRegistroEntrada = value : ReportPropertyChanged("ReceptorRegistroEntrada")
        End Set
    End Property
    Private _ReceptorRegistroEntrada As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Habitual As Boolean
        Get
            Return _Habitual
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("Habitual") : _Habitual = value : ReportPropertyChanged("Habitual")
        End Set
    End Property
    Private _Habitual As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaAlta As Date
        Get
            Return _FechaAlta
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaAlta") : _FechaAlta = value : ReportPropertyChanged("FechaAlta")
        End Set
    End Property
    Private _FechaAlta As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_personas_idUsuario", "usuarios")>
    Public Property usuarios As usuarios
        Get
            Return Relaciones(Me).GetRelatedReference(Of usuarios)("gestioncacoaModel.FK_personas_idUsuario", "usuarios").Value
        End Get
        Set(value As usuarios)
            Relaciones(Me).GetRelatedReference(Of usuarios)("gestioncacoaModel.FK_personas_idUsuario", "usuarios").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_firmantesregistro_idPersona", "firmantesregistro")>
    Public Property firmantesregistro As EntityCollection(Of firmantesregistro)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of firmantesregistro)("gestioncacoaModel.FK_firmantesregistro_idPersona", "firmantesregistro")
        End Get
        Set(value As EntityCollection(Of firmantesregistro))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of firmantesregistro)("gestioncacoaModel.FK_firmantesregistro_idPersona", "firmantesregistro", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_certificados_idPersona", "certificados")>
    Public Property certificados As EntityCollection(Of certificados)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of certificados)("gestioncacoaModel.FK_certificados_idPersona", "certificados")
        End Get
        Set(value As EntityCollection(Of certificados))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of certificados)("gestioncacoaModel.FK_certificados_idPersona", "certificados", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="plantillas")>
Partial Public Class plantillas
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idPlantilla As Integer
        Get
            Return _idPlantilla
        End Get
        Set(value As Integer)
            If _idPlantilla <> value Then ReportPropertyChanging("idPlantilla") : _idPlantilla = value : ReportPropertyChanged("idPlantilla")
        End Set
    End Property
    Private _idPlantilla As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Codigo As String
        Get
            Return _Codigo
        End Get
        Set(value As String)
            ReportPropertyChanging("Codigo") : _Codigo = value : ReportPropertyChanged("Codigo")
        End Set
    End Property
    Private _Codigo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idGrupo As Integer?
        Get
            Return _idGrupo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idGrupo") : _idGrupo = value : ReportPropertyChanged("idGrupo")
        End Set
    End Property
    Private _idGrupo As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idPermiso As Integer?
        Get
            Return _idPermiso
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idPermiso") : _idPermiso = value : ReportPropertyChanged("idPermiso")
        End Set
    End Property
    Private _idPermiso As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idFichero As Integer?
        Get
            Return _idFichero
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idFichero") : _idFichero = value : ReportPropertyChanged("idFichero")
        End Set
    End Property
    Private _idFichero As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property TipoListado As Boolean
        Get
            Return _TipoListado
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("TipoListado") : _TipoListado = value : ReportPropertyChanged("TipoListado")
        End Set
    End Property
    Private _TipoListado As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property Oculta As Boolean
        Get
            Return _Oculta
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("Oculta") : _Oculta = value : ReportPropertyChanged("Oculta")
        End Set
    End Property
    Private _Oculta As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Observaciones As String
        Get
            Return _Observaciones
        End Get
        Set(value As String)
            ReportPropertyChanging("Observaciones") : _Observaciones = value : ReportPropertyChanged("Observaciones")
        End Set
    End Property
    Private _Observaciones As String

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_plantillas_idGrupo", "enumeraciones")>
    Public Property enumeraciones As enumeraciones
        Get
            Return Relaciones(Me).GetRelatedReference(Of enumeraciones)("gestioncacoaModel.FK_plantillas_idGrupo", "enumeraciones").Value
        End Get
        Set(value As enumeraciones)
            Relaciones(Me).GetRelatedReference(Of enumeraciones)("gestioncacoaModel.FK_plantillas_idGrupo", "enumeraciones").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_plantillas_idPermiso", "permisos")>
    Public Property permisos As permisos
        Get
            Return Relaciones(Me).GetRelatedReference(Of permisos)("gestioncacoaModel.FK_plantillas_idPermiso", "permisos").Value
        End Get
        Set(value As permisos)
            Relaciones(Me).GetRelatedReference(Of permisos)("gestioncacoaModel.FK_plantillas_idPermiso", "permisos").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_plantillas_idFichero", "ficheros")>
    Public Property ficheros As ficheros
        Get
            Return Relaciones(Me).GetRelatedReference(Of ficheros)("gestioncacoaModel.FK_plantillas_idFichero", "ficheros").Value
        End Get
        Set(value As ficheros)
            Relaciones(Me).GetRelatedReference(Of ficheros)("gestioncacoaModel.FK_plantillas_idFichero", "ficheros").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="provincias")>
Partial Public Class provincias
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idProvincia As Integer
        Get
            Return _idProvincia
        End Get
        Set(value As Integer)
            If _idProvincia <> value Then ReportPropertyChanging("idProvincia") : _idProvincia = value : ReportPropertyChanged("idProvincia")
        End Set
    End Property
    Private _idProvincia As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="registroentrada")>
Partial Public Class registroentrada
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idRegistroEntrada As Integer
        Get
            Return _idRegistroEntrada
        End Get
        Set(value As Integer)
            If _idRegistroEntrada <> value Then ReportPropertyChanging("idRegistroEntrada") : _idRegistroEntrada = value : ReportPropertyChanged("idRegistroEntrada")
        End Set
    End Property
    Private _idRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idOrgano As Integer
        Get
            Return _idOrgano
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idTipoRegistroEntrada As Integer?
        Get
            Return _idTipoRegistroEntrada
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idTipoRegistroEntrada") : _idTipoRegistroEntrada = value : ReportPropertyChanged("idTipoRegistroEntrada")
        End Set
    End Property
    Private _idTipoRegistroEntrada As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NumeroRegistro As String
        Get
            Return _NumeroRegistro
        End Get
        Set(value As String)
            ReportPropertyChanging("NumeroRegistro") : _NumeroRegistro = value : ReportPropertyChanged("NumeroRegistro")
        End Set
    End Property
    Private _NumeroRegistro As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaEntrada As Date
        Get
            Return _FechaEntrada
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaEntrada") : _FechaEntrada = value : ReportPropertyChanged("FechaEntrada")
        End Set
    End Property
    Private _FechaEntrada As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaDocumento As Date
        Get
            Return _FechaDocumento
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaDocumento") : _FechaDocumento = value : ReportPropertyChanged("FechaDocumento")
        End Set
    End Property
    Private _FechaDocumento As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PosicionSello As Integer
        Get
            Return _PosicionSello
        End Get
        Set(value As Integer)
            ReportPropertyChanging("PosicionSello") : _PosicionSello = value : ReportPropertyChanged("PosicionSello")
        End Set
    End Property
    Private _PosicionSello As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenido As String
        Get
            Return _Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Contenido") : _Contenido = value : ReportPropertyChanged("Contenido")
        End Set
    End Property
    Private _Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ubicacion As String
        Get
            Return _Ubicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Ubicacion") : _Ubicacion = value : ReportPropertyChanged("Ubicacion")
        End Set
    End Property
    Private _Ubicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NombreFichero As String
        Get
            Return _NombreFichero
        End Get
        Set(value As String)
            ReportPropertyChanging("NombreFichero") : _NombreFichero = value : ReportPropertyChanged("NombreFichero")
        End Set
    End Property
    Private _NombreFichero As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property RecibidoPorSedeDigital As Boolean
        Get
            Return _RecibidoPorSedeDigital
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("RecibidoPorSedeDigital") : _RecibidoPorSedeDigital = value : ReportPropertyChanged("RecibidoPorSedeDigital")
        End Set
    End Property
    Private _RecibidoPorSedeDigital As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaPreparacion As Date?
        Get
            Return _FechaPreparacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaPreparacion") : _FechaPreparacion = value : ReportPropertyChanged("FechaPreparacion")
        End Set
    End Property
    Private _FechaPreparacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property SHA256FicheroPendienteFirma As String
        Get
            Return _SHA256FicheroPendienteFirma
        End Get
        Set(value As String)
            ReportPropertyChanging("SHA256FicheroPendienteFirma") : _SHA256FicheroPendienteFirma = value : ReportPropertyChanged("SHA256FicheroPendienteFirma")
        End Set
    End Property
    Private _SHA256FicheroPendienteFirma As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property SHA256RegistroAnterior As String
        Get
            Return _SHA256RegistroAnterior
        End Get
        Set(value As String)
            ReportPropertyChanging("SHA256RegistroAnterior") : _SHA256RegistroAnterior = value : ReportPropertyChanged("SHA256RegistroAnterior")
        End Set
    End Property
    Private _SHA256RegistroAnterior As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaRegistro As Date?
        Get
            Return _FechaRegistro
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaRegistro") : _FechaRegistro = value : ReportPropertyChanged("FechaRegistro")
        End Set
    End Property
    Private _FechaRegistro As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaError As Date?
        Get
            Return _FechaError
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaError") : _FechaError = value : ReportPropertyChanged("FechaError")
        End Set
    End Property
    Private _FechaError As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ErrorEnRegistro As String
        Get
            Return _ErrorEnRegistro
        End Get
        Set(value As String)
            ReportPropertyChanging("ErrorEnRegistro") : _ErrorEnRegistro = value : ReportPropertyChanged("ErrorEnRegistro")
        End Set
    End Property
    Private _ErrorEnRegistro As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaAnulacion As Date?
        Get
            Return _FechaAnulacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaAnulacion") : _FechaAnulacion = value : ReportPropertyChanged("FechaAnulacion")
        End Set
    End Property
    Private _FechaAnulacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idRegistroAlQueAnula As Integer?
        Get
            Return _idRegistroAlQueAnula
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idRegistroAlQueAnula") : _idRegistroAlQueAnula = value : ReportPropertyChanged("idRegistroAlQueAnula")
        End Set
    End Property
    Private _idRegistroAlQueAnula As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idRegistroCorregido As Integer?
        Get
            Return _idRegistroCorregido
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idRegistroCorregido") : _idRegistroCorregido = value : ReportPropertyChanged("idRegistroCorregido")
        End Set
    End Property
    Private _idRegistroCorregido As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idUsuarioRegistro As Integer?
        Get
            Return _idUsuarioRegistro
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idUsuarioRegistro") : _idUsuarioRegistro = value : ReportPropertyChanged("idUsuarioRegistro")
        End Set
    End Property
    Private _idUsuarioRegistro As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idUsuarioModificador As Integer?
        Get
            Return _idUsuarioModificador
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idUsuarioModificador") : _idUsuarioModificador = value : ReportPropertyChanged("idUsuarioModificador")
        End Set
    End Property
    Private _idUsuarioModificador As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ipUsuarioModificador As String
        Get
            Return _ipUsuarioModificador
        End Get
        Set(value As String)
            ReportPropertyChanging("ipUsuarioModificador") : _ipUsuarioModificador = value : ReportPropertyChanged("ipUsuarioModificador")
        End Set
    End Property
    Private _ipUsuarioModificador As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaUltimaModificacion As Date?
        Get
            Return _FechaUltimaModificacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaUltimaModificacion") : _FechaUltimaModificacion = value : ReportPropertyChanged("FechaUltimaModificacion")
        End Set
    End Property
    Private _FechaUltimaModificacion As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registroentrada_idOrgano", "organos")>
    Public Property organos As organos
        Get
            Return Relaciones(Me).GetRelatedReference(Of organos)("gestioncacoaModel.FK_registroentrada_idOrgano", "organos").Value
        End Get
        Set(value As organos)
            Relaciones(Me).GetRelatedReference(Of organos)("gestioncacoaModel.FK_registroentrada_idOrgano", "organos").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registroentrada_idUsuarioModificador", "usuarios")>
    Public Property usuarios As usuarios
        Get
            Return Relaciones(Me).GetRelatedReference(Of usuarios)("gestioncacoaModel.FK_registroentrada_idUsuarioModificador", "usuarios").Value
        End Get
        Set(value As usuarios)
            Relaciones(Me).GetRelatedReference(Of usuarios)("gestioncacoaModel.FK_registroentrada_idUsuarioModificador", "usuarios").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registroentrada_idRegistroAlQueAnula", "RegistroAlQueAnula")>
    Public Property RegistroAlQueAnula As registroentrada
        Get
            Return Relaciones(Me).GetRelatedReference(Of registroentrada)("gestioncacoaModel.FK_registroentrada_idRegistroAlQueAnula", "RegistroAlQueAnula").Value
        End Get
        Set(value As registroentrada)
            Relaciones(Me).GetRelatedReference(Of registroentrada)("gestioncacoaModel.FK_registroentrada_idRegistroAlQueAnula", "RegistroAlQueAnula").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentesregistroentrada_idRegistroEntrada", "remitentesregistroentrada")>
    Public Property remitentesregistroentrada As EntityCollection(Of remitentesregistroentrada)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of remitentesregistroentrada)("gestioncacoaModel.FK_remitentesregistroentrada_idRegistroEntrada", "remitentesregistroentrada")
        End Get
        Set(value As EntityCollection(Of remitentesregistroentrada))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of remitentesregistroentrada)("gestioncacoaModel.FK_remitentesregistroentrada_idRegistroEntrada", "remitentesregistroentrada", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregent_idRegistroEntrada", "destinatariosregent")>
    Public Property destinatariosregent As EntityCollection(Of destinatariosregent)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of destinatariosregent)("gestioncacoaModel.FK_destinatariosregent_idRegistroEntrada", "destinatariosregent")
        End Get
        Set(value As EntityCollection(Of destinatariosregent))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of destinatariosregent)("gestioncacoaModel.FK_destinatariosregent_idRegistroEntrada", "destinatariosregent", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="registrosalida")>
Partial Public Class registrosalida
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idRegistroSalida As Integer
        Get
            Return _idRegistroSalida
        End Get
        Set(value As Integer)
            If _idRegistroSalida <> value Then ReportPropertyChanging("idRegistroSalida") : _idRegistroSalida = value : ReportPropertyChanged("idRegistroSalida")
        End Set
    End Property
    Private _idRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idOrgano As Integer
        Get
            Return _idOrgano
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idTipoRegistroSalida As Integer?
        Get
            Return _idTipoRegistroSalida
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idTipoRegistroSalida") : _idTipoRegistroSalida = value : ReportPropertyChanged("idTipoRegistroSalida")
        End Set
    End Property
    Private _idTipoRegistroSalida As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NumeroRegistro As String
        Get
            Return _NumeroRegistro
        End Get
        Set(value As String)
            ReportPropertyChanging("NumeroRegistro") : _NumeroRegistro = value : ReportPropertyChanged("NumeroRegistro")
        End Set
    End Property
    Private _NumeroRegistro As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaCreacion As Date
        Get
            Return _FechaCreacion
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaCreacion") : _FechaCreacion = value : ReportPropertyChanged("FechaCreacion")
        End Set
    End Property
    Private _FechaCreacion As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaDocumento As Date
        Get
            Return _FechaDocumento
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaDocumento") : _FechaDocumento = value : ReportPropertyChanged("FechaDocumento")
        End Set
    End Property
    Private _FechaDocumento As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property PosicionSello As Integer
        Get
            Return _PosicionSello
        End Get
        Set(value As Integer)
            ReportPropertyChanging("PosicionSello") : _PosicionSello = value : ReportPropertyChanged("PosicionSello")
        End Set
    End Property
    Private _PosicionSello As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property IncluirCodigoVerificacion As Boolean
        Get
            Return _IncluirCodigoVerificacion
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("IncluirCodigoVerificacion") : _IncluirCodigoVerificacion = value : ReportPropertyChanged("IncluirCodigoVerificacion")
        End Set
    End Property
    Private _IncluirCodigoVerificacion As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenido As String
        Get
            Return _Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Contenido") : _Contenido = value : ReportPropertyChanged("Contenido")
        End Set
    End Property
    Private _Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ubicacion As String
        Get
            Return _Ubicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Ubicacion") : _Ubicacion = value : ReportPropertyChanged("Ubicacion")
        End Set
    End Property
    Private _Ubicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NombreFichero As String
        Get
            Return _NombreFichero
        End Get
        Set(value As String)
            ReportPropertyChanging("NombreFichero") : _NombreFichero = value : ReportPropertyChanged("NombreFichero")
        End Set
    End Property
    Private _NombreFichero As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property DepartamentoOPersona As String
        Get
            Return _DepartamentoOPersona
        End Get
        Set(value As String)
            ReportPropertyChanging("DepartamentoOPersona") : _DepartamentoOPersona = value : ReportPropertyChanged("DepartamentoOPersona")
        End Set
    End Property
    Private _DepartamentoOPersona As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property ReceptorRegistro As Boolean
        Get
            Return _ReceptorRegistro
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("ReceptorRegistro") : _ReceptorRegistro = value : ReportPropertyChanged("ReceptorRegistro")
        End Set
    End Property
    Private _ReceptorRegistro As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property RequiereAcuseReciboConCert As Boolean
        Get
            Return _RequiereAcuseReciboConCert
        End Get
        Set(value As Boolean)
            ReportPropertyChanging("RequiereAcuseReciboConCert") : _RequiereAcuseReciboConCert = value : ReportPropertyChanged("RequiereAcuseReciboConCert")
        End Set
    End Property
    Private _RequiereAcuseReciboConCert As Boolean

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaPreparacion As Date?
        Get
            Return _FechaPreparacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaPreparacion") : _FechaPreparacion = value : ReportPropertyChanged("FechaPreparacion")
        End Set
    End Property
    Private _FechaPreparacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property SHA256FicheroPendienteFirma As String
        Get
            Return _SHA256FicheroPendienteFirma
        End Get
        Set(value As String)
            ReportPropertyChanging("SHA256FicheroPendienteFirma") : _SHA256FicheroPendienteFirma = value : ReportPropertyChanged("SHA256FicheroPendienteFirma")
        End Set
    End Property
    Private _SHA256FicheroPendienteFirma As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property SHA256RegistroAnterior As String
        Get
            Return _SHA256RegistroAnterior
        End Get
        Set(value As String)
            ReportPropertyChanging("SHA256RegistroAnterior") : _SHA256RegistroAnterior = value : ReportPropertyChanged("SHA256RegistroAnterior")
        End Set
    End Property
    Private _SHA256RegistroAnterior As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaValidacion As Date?
        Get
            Return _FechaValidacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaValidacion") : _FechaValidacion = value : ReportPropertyChanged("FechaValidacion")
        End Set
    End Property
    Private _FechaValidacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaRegistro As Date?
        Get
            Return _FechaRegistro
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaRegistro") : _FechaRegistro = value : ReportPropertyChanged("FechaRegistro")
        End Set
    End Property
    Private _FechaRegistro As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaError As Date?
        Get
            Return _FechaError
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaError") : _FechaError = value : ReportPropertyChanged("FechaError")
        End Set
    End Property
    Private _FechaError As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ErrorEnRegistro As String
        Get
            Return _ErrorEnRegistro
        End Get
        Set(value As String)
            ReportPropertyChanging("ErrorEnRegistro") : _ErrorEnRegistro = value : ReportPropertyChanged("ErrorEnRegistro")
        End Set
    End Property
    Private _ErrorEnRegistro As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaAnulacion As Date?
        Get
            Return _FechaAnulacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaAnulacion") : _FechaAnulacion = value : ReportPropertyChanged("FechaAnulacion")
        End Set
    End Property
    Private _FechaAnulacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idRegistroAlQueAnula As Integer?
        Get
            Return _idRegistroAlQueAnula
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idRegistroAlQueAnula") : _idRegistroAlQueAnula = value : ReportPropertyChanged("idRegistroAlQueAnula")
        End Set
    End Property
    Private _idRegistroAlQueAnula As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idRegistroCorregido As Integer?
        Get
            Return _idRegistroCorregido
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idRegistroCorregido") : _idRegistroCorregido = value : ReportPropertyChanged("idRegistroCorregido")
        End Set
    End Property
    Private _idRegistroCorregido As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCorreo As Integer?
        Get
            Return _idCorreo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCorreo") : _idCorreo = value : ReportPropertyChanged("idCorreo")
        End Set
    End Property
    Private _idCorreo As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property DestinatarioCorreoTmp As String
        Get
            Return _DestinatarioCorreoTmp
        End Get
        Set(value As String)
            ReportPropertyChanging("DestinatarioCorreoTmp") : _DestinatarioCorreoTmp = value : ReportPropertyChanged("DestinatarioCorreoTmp")
        End Set
    End Property
    Private _DestinatarioCorreoTmp As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CopiaOcultaTmp As String
        Get
            Return _CopiaOcultaTmp
        End Get
        Set(value As String)
            ReportPropertyChanging("CopiaOcultaTmp") : _CopiaOcultaTmp = value : ReportPropertyChanged("CopiaOcultaTmp")
        End Set
    End Property
    Private _CopiaOcultaTmp As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property AsuntoCorreoTmp As String
        Get
            Return _AsuntoCorreoTmp
        End Get
        Set(value As String)
            ReportPropertyChanging("AsuntoCorreoTmp") : _AsuntoCorreoTmp = value : ReportPropertyChanged("AsuntoCorreoTmp")
        End Set
    End Property
    Private _AsuntoCorreoTmp As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property CuerpoCorreoTmp As String
        Get
            Return _CuerpoCorreoTmp
        End Get
        Set(value As String)
            ReportPropertyChanging("CuerpoCorreoTmp") : _CuerpoCorreoTmp = value : ReportPropertyChanged("CuerpoCorreoTmp")
        End Set
    End Property
    Private _CuerpoCorreoTmp As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idAccesoWeb As Integer?
        Get
            Return _idAccesoWeb
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idAccesoWeb") : _idAccesoWeb = value : ReportPropertyChanged("idAccesoWeb")
        End Set
    End Property
    Private _idAccesoWeb As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaDescarga As Date?
        Get
            Return _FechaDescarga
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaDescarga") : _FechaDescarga = value : ReportPropertyChanged("FechaDescarga")
        End Set
    End Property
    Private _FechaDescarga As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idFicheroAcuseRecibo As Integer?
        Get
            Return _idFicheroAcuseRecibo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idFicheroAcuseRecibo") : _idFicheroAcuseRecibo = value : ReportPropertyChanged("idFicheroAcuseRecibo")
        End Set
    End Property
    Private _idFicheroAcuseRecibo As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idJustificanteNoDescarga As Integer?
        Get
            Return _idJustificanteNoDescarga
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idJustificanteNoDescarga") : _idJustificanteNoDescarga = value : ReportPropertyChanged("idJustificanteNoDescarga")
        End Set
    End Property
    Private _idJustificanteNoDescarga As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCorreoAvisoNoDescarga As Integer?
        Get
            Return _idCorreoAvisoNoDescarga
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCorreoAvisoNoDescarga") : _idCorreoAvisoNoDescarga = value : ReportPropertyChanged("idCorreoAvisoNoDescarga")
        End Set
    End Property
    Private _idCorreoAvisoNoDescarga As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idUsuarioModificador As Integer?
        Get
            Return _idUsuarioModificador
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idUsuarioModificador") : _idUsuarioModificador = value : ReportPropertyChanged("idUsuarioModificador")
        End Set
    End Property
    Private _idUsuarioModificador As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ipUsuarioModificador As String
        Get
            Return _ipUsuarioModificador
        End Get
        Set(value As String)
            ReportPropertyChanging("ipUsuarioModificador") : _ipUsuarioModificador = value : ReportPropertyChanged("ipUsuarioModificador")
        End Set
    End Property
    Private _ipUsuarioModificador As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaUltimaModificacion As Date?
        Get
            Return _FechaUltimaModificacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaUltimaModificacion") : _FechaUltimaModificacion = value : ReportPropertyChanged("FechaUltimaModificacion")
        End Set
    End Property
    Private _FechaUltimaModificacion As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registrosalida_idOrgano", "organos")>
    Public Property organos As organos
        Get
            Return Relaciones(Me).GetRelatedReference(Of organos)("gestioncacoaModel.FK_registrosalida_idOrgano", "organos").Value
        End Get
        Set(value As organos)
            Relaciones(Me).GetRelatedReference(Of organos)("gestioncacoaModel.FK_registrosalida_idOrgano", "organos").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registrosalida_idCorreo", "correos")>
    Public Property correos As correos
        Get
            Return Relaciones(Me).GetRelatedReference(Of correos)("gestioncacoaModel.FK_registrosalida_idCorreo", "correos").Value
        End Get
        Set(value As correos)
            Relaciones(Me).GetRelatedReference(Of correos)("gestioncacoaModel.FK_registrosalida_idCorreo", "correos").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registrosalida_idUsuarioModificador", "usuarios")>
    Public Property usuarios As usuarios
        Get
            Return Relaciones(Me).GetRelatedReference(Of usuarios)("gestioncacoaModel.FK_registrosalida_idUsuarioModificador", "usuarios").Value
        End Get
        Set(value As usuarios)
            Relaciones(Me).GetRelatedReference(Of usuarios)("gestioncacoaModel.FK_registrosalida_idUsuarioModificador", "usuarios").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_registrosalida_idRegistroAlQueAnula", "RegistroAlQueAnula")>
    Public Property RegistroAlQueAnula As registrosalida
        Get
            Return Relaciones(Me).GetRelatedReference(Of registrosalida)("gestioncacoaModel.FK_registrosalida_idRegistroAlQueAnula", "RegistroAlQueAnula").Value
        End Get
        Set(value As registrosalida)
            Relaciones(Me).GetRelatedReference(Of registrosalida)("gestioncacoaModel.FK_registrosalida_idRegistroAlQueAnula", "RegistroAlQueAnula").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_validadoresregistrosalida_idRegistroSalida", "validadoresregistrosalida")>
    Public Property validadoresregistrosalida As EntityCollection(Of validadoresregistrosalida)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of validadoresregistrosalida)("gestioncacoaModel.FK_validadoresregistrosalida_idRegistroSalida", "validadoresregistrosalida")
        End Get
        Set(value As EntityCollection(Of validadoresregistrosalida))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of validadoresregistrosalida)("gestioncacoaModel.FK_validadoresregistrosalida_idRegistroSalida", "validadoresregistrosalida", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariosregistrosalida_idRegistroSalida", "destinatariosregistrosalida")>
    Public Property destinatariosregistrosalida As EntityCollection(Of destinatariosregistrosalida)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of destinatariosregistrosalida)("gestioncacoaModel.FK_destinatariosregistrosalida_idRegistroSalida", "destinatariosregistrosalida")
        End Get
        Set(value As EntityCollection(Of destinatariosregistrosalida))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of destinatariosregistrosalida)("gestioncacoaModel.FK_destinatariosregistrosalida_idRegistroSalida", "destinatariosregistrosalida", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="remitentesregistroentrada")>
Partial Public Class remitentesregistroentrada
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idRemitente As Integer
        Get
            Return _idRemitente
        End Get
        Set(value As Integer)
            If _idRemitente <> value Then ReportPropertyChanging("idRemitente") : _idRemitente = value : ReportPropertyChanged("idRemitente")
        End Set
    End Property
    Private _idRemitente As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idRegistroEntrada As Integer
        Get
            Return _idRegistroEntrada
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idRegistroEntrada") : _idRegistroEntrada = value : ReportPropertyChanged("idRegistroEntrada")
        End Set
    End Property
    Private _idRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idComunicante As Integer
        Get
            Return _idComunicante
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idComunicante") : _idComunicante = value : ReportPropertyChanged("idComunicante")
        End Set
    End Property
    Private _idComunicante As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idDepartamentoOPersona As Integer?
        Get
            Return _idDepartamentoOPersona
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idDepartamentoOPersona") : _idDepartamentoOPersona = value : ReportPropertyChanged("idDepartamentoOPersona")
        End Set
    End Property
    Private _idDepartamentoOPersona As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Telefono As String
        Get
            Return _Telefono
        End Get
        Set(value As String)
            ReportPropertyChanging("Telefono") : _Telefono = value : ReportPropertyChanged("Telefono")
        End Set
    End Property
    Private _Telefono As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Email As String
        Get
            Return _Email
        End Get
        Set(value As String)
            ReportPropertyChanging("Email") : _Email = value : ReportPropertyChanged("Email")
        End Set
    End Property
    Private _Email As String

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentesregistroentrada_idRegistroEntrada", "registroentrada")>
    Public Property registroentrada As registroentrada
        Get
            Return Relaciones(Me).GetRelatedReference(Of registroentrada)("gestioncacoaModel.FK_remitentesregistroentrada_idRegistroEntrada", "registroentrada").Value
        End Get
        Set(value As registroentrada)
            Relaciones(Me).GetRelatedReference(Of registroentrada)("gestioncacoaModel.FK_remitentesregistroentrada_idRegistroEntrada", "registroentrada").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentesregistroentrada_idComunicante", "entidades")>
    Public Property entidades As entidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_remitentesregistroentrada_idComunicante", "entidades").Value
        End Get
        Set(value As entidades)
            Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_remitentesregistroentrada_idComunicante", "entidades").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentesregistroentrada_idDepartamentoOPersona", "componentesentidades")>
    Public Property componentesentidades As componentesentidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_remitentesregistroentrada_idDepartamentoOPersona", "componentesentidades").Value
        End Get
        Set(value As componentesentidades)
            Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_remitentesregistroentrada_idDepartamentoOPersona", "componentesentidades").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="remitentestiposregistroentrada")>
Partial Public Class remitentestiposregistroentrada
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idRemitente As Integer
        Get
            Return _idRemitente
        End Get
        Set(value As Integer)
            If _idRemitente <> value Then ReportPropertyChanging("idRemitente") : _idRemitente = value : ReportPropertyChanged("idRemitente")
        End Set
    End Property
    Private _idRemitente As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idTipoRegistroEntrada As Integer
        Get
            Return _idTipoRegistroEntrada
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idTipoRegistroEntrada") : _idTipoRegistroEntrada = value : ReportPropertyChanged("idTipoRegistroEntrada")
        End Set
    End Property
    Private _idTipoRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idComunicante As Integer
        Get
            Return _idComunicante
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idComunicante") : _idComunicante = value : ReportPropertyChanged("idComunicante")
        End Set
    End Property
    Private _idComunicante As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idDepartamentoOPersona As Integer?
        Get
            Return _idDepartamentoOPersona
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idDepartamentoOPersona") : _idDepartamentoOPersona = value : ReportPropertyChanged("idDepartamentoOPersona")
        End Set
    End Property
    Private _idDepartamentoOPersona As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentestiposregistroentrada_idComunicante", "entidades")>
    Public Property entidades As entidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_remitentestiposregistroentrada_idComunicante", "entidades").Value
        End Get
        Set(value As entidades)
            Relaciones(Me).GetRelatedReference(Of entidades)("gestioncacoaModel.FK_remitentestiposregistroentrada_idComunicante", "entidades").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentestiposregistroentrada_idDepartamentoOPersona", "componentesentidades")>
    Public Property componentesentidades As componentesentidades
        Get
            Return Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_remitentestiposregistroentrada_idDepartamentoOPersona", "componentesentidades").Value
        End Get
        Set(value As componentesentidades)
            Relaciones(Me).GetRelatedReference(Of componentesentidades)("gestioncacoaModel.FK_remitentestiposregistroentrada_idDepartamentoOPersona", "componentesentidades").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="tiposregistroentrada")>
Partial Public Class tiposregistroentrada
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idTipoRegistroEntrada As Integer
        Get
            Return _idTipoRegistroEntrada
        End Get
        Set(value As Integer)
            If _idTipoRegistroEntrada <> value Then ReportPropertyChanging("idTipoRegistroEntrada") : _idTipoRegistroEntrada = value : ReportPropertyChanged("idTipoRegistroEntrada")
        End Set
    End Property
    Private _idTipoRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idOrgano As Integer?
        Get
            Return _idOrgano
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ubicacion As String
        Get
            Return _Ubicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Ubicacion") : _Ubicacion = value : ReportPropertyChanged("Ubicacion")
        End Set
    End Property
    Private _Ubicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenido As String
        Get
            Return _Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Contenido") : _Contenido = value : ReportPropertyChanged("Contenido")
        End Set
    End Property
    Private _Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaAlta As Date
        Get
            Return _FechaAlta
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaAlta") : _FechaAlta = value : ReportPropertyChanged("FechaAlta")
        End Set
    End Property
    Private _FechaAlta As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_remitentestiposregistroentrada_idTipoRegistroEntrada", "remitentestiposregistroentrada")>
    Public Property remitentestiposregistroentrada As EntityCollection(Of remitentestiposregistroentrada)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of remitentestiposregistroentrada)("gestioncacoaModel.FK_remitentestiposregistroentrada_idTipoRegistroEntrada", "remitentestiposregistroentrada")
        End Get
        Set(value As EntityCollection(Of remitentestiposregistroentrada))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of remitentestiposregistroentrada)("gestioncacoaModel.FK_remitentestiposregistroentrada_idTipoRegistroEntrada", "remitentestiposregistroentrada", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariostiporegent_idTipoRegistroEntrada", "destinatariostiporegent")>
    Public Property destinatariostiporegent As EntityCollection(Of destinatariostiporegent)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of destinatariostiporegent)("gestioncacoaModel.FK_destinatariostiporegent_idTipoRegistroEntrada", "destinatariostiporegent")
        End Get
        Set(value As EntityCollection(Of destinatariostiporegent))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of destinatariostiporegent)("gestioncacoaModel.FK_destinatariostiporegent_idTipoRegistroEntrada", "destinatariostiporegent", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="tiposregistrosalida")>
Partial Public Class tiposregistrosalida
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idTipoRegistroSalida As Integer
        Get
            Return _idTipoRegistroSalida
        End Get
        Set(value As Integer)
            If _idTipoRegistroSalida <> value Then ReportPropertyChanging("idTipoRegistroSalida") : _idTipoRegistroSalida = value : ReportPropertyChanged("idTipoRegistroSalida")
        End Set
    End Property
    Private _idTipoRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Descripcion As String
        Get
            Return _Descripcion
        End Get
        Set(value As String)
            ReportPropertyChanging("Descripcion") : _Descripcion = value : ReportPropertyChanged("Descripcion")
        End Set
    End Property
    Private _Descripcion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idOrgano As Integer?
        Get
            Return _idOrgano
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ubicacion As String
        Get
            Return _Ubicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Ubicacion") : _Ubicacion = value : ReportPropertyChanged("Ubicacion")
        End Set
    End Property
    Private _Ubicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenido As String
        Get
            Return _Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Contenido") : _Contenido = value : ReportPropertyChanged("Contenido")
        End Set
    End Property
    Private _Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Asunto As String
        Get
            Return _Asunto
        End Get
        Set(value As String)
            ReportPropertyChanging("Asunto") : _Asunto = value : ReportPropertyChanged("Asunto")
        End Set
    End Property
    Private _Asunto As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Cuerpo As String
        Get
            Return _Cuerpo
        End Get
        Set(value As String)
            ReportPropertyChanging("Cuerpo") : _Cuerpo = value : ReportPropertyChanged("Cuerpo")
        End Set
    End Property
    Private _Cuerpo As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaAlta As Date
        Get
            Return _FechaAlta
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaAlta") : _FechaAlta = value : ReportPropertyChanged("FechaAlta")
        End Set
    End Property
    Private _FechaAlta As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaBaja As Date?
        Get
            Return _FechaBaja
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaBaja") : _FechaBaja = value : ReportPropertyChanged("FechaBaja")
        End Set
    End Property
    Private _FechaBaja As Date?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_destinatariostiposregistrosalida_idTipoRegistroSalida", "destinatariostiposregistrosalida")>
    Public Property destinatariostiposregistrosalida As EntityCollection(Of destinatariostiposregistrosalida)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of destinatariostiposregistrosalida)("gestioncacoaModel.FK_destinatariostiposregistrosalida_idTipoRegistroSalida", "destinatariostiposregistrosalida")
        End Get
        Set(value As EntityCollection(Of destinatariostiposregistrosalida))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of destinatariostiposregistrosalida)("gestioncacoaModel.FK_destinatariostiposregistrosalida_idTipoRegistroSalida", "destinatariostiposregistrosalida", value)
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_validadorestiposregistrosalida_idTipoRegistroSalida", "validadorestiposregistrosalida")>
    Public Property validadorestiposregistrosalida As EntityCollection(Of validadorestiposregistrosalida)
        Get
            Return Relaciones(Me).GetRelatedCollection(Of validadorestiposregistrosalida)("gestioncacoaModel.FK_validadorestiposregistrosalida_idTipoRegistroSalida", "validadorestiposregistrosalida")
        End Get
        Set(value As EntityCollection(Of validadorestiposregistrosalida))
            If value IsNot Nothing Then Relaciones(Me).InitializeRelatedCollection(Of validadorestiposregistrosalida)("gestioncacoaModel.FK_validadorestiposregistrosalida_idTipoRegistroSalida", "validadorestiposregistrosalida", value)
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="usuarios")>
Partial Public Class usuarios
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idUsuario As Integer
        Get
            Return _idUsuario
        End Get
        Set(value As Integer)
            If _idUsuario <> value Then ReportPropertyChanging("idUsuario") : _idUsuario = value : ReportPropertyChanged("idUsuario")
        End Set
    End Property
    Private _idUsuario As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Usuario As String
        Get
            Return _Usuario
        End Get
        Set(value As String)
            ReportPropertyChanging("Usuario") : _Usuario = value : ReportPropertyChanged("Usuario")
        End Set
    End Property
    Private _Usuario As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Nombre As String
        Get
            Return _Nombre
        End Get
        Set(value As String)
            ReportPropertyChanging("Nombre") : _Nombre = value : ReportPropertyChanged("Nombre")
        End Set
    End Property
    Private _Nombre As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property SHA1Passwd As String
        Get
            Return _SHA1Passwd
        End Get
        Set(value As String)
            ReportPropertyChanging("SHA1Passwd") : _SHA1Passwd = value : ReportPropertyChanged("SHA1Passwd")
        End Set
    End Property
    Private _SHA1Passwd As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idGrupo As Integer?
        Get
            Return _idGrupo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idGrupo") : _idGrupo = value : ReportPropertyChanged("idGrupo")
        End Set
    End Property
    Private _idGrupo As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idTema As Integer?
        Get
            Return _idTema
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idTema") : _idTema = value : ReportPropertyChanged("idTema")
        End Set
    End Property
    Private _idTema As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_usuarios_idGrupo", "gruposusuarios")>
    Public Property gruposusuarios As gruposusuarios
        Get
            Return Relaciones(Me).GetRelatedReference(Of gruposusuarios)("gestioncacoaModel.FK_usuarios_idGrupo", "gruposusuarios").Value
        End Get
        Set(value As gruposusuarios)
            Relaciones(Me).GetRelatedReference(Of gruposusuarios)("gestioncacoaModel.FK_usuarios_idGrupo", "gruposusuarios").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_usuarios_idTema", "enumeraciones")>
    Public Property enumeraciones As enumeraciones
        Get
            Return Relaciones(Me).GetRelatedReference(Of enumeraciones)("gestioncacoaModel.FK_usuarios_idTema", "enumeraciones").Value
        End Get
        Set(value As enumeraciones)
            Relaciones(Me).GetRelatedReference(Of enumeraciones)("gestioncacoaModel.FK_usuarios_idTema", "enumeraciones").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="v_registroentradaextendido")>
Partial Public Class v_registroentradaextendido
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idRegistroEntrada As Integer
        Get
            Return _idRegistroEntrada
        End Get
        Set(value As Integer)
            If _idRegistroEntrada <> value Then ReportPropertyChanging("idRegistroEntrada") : _idRegistroEntrada = value : ReportPropertyChanged("idRegistroEntrada")
        End Set
    End Property
    Private _idRegistroEntrada As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idOrgano As Integer
        Get
            Return _idOrgano
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NumeroRegistro As String
        Get
            Return _NumeroRegistro
        End Get
        Set(value As String)
            ReportPropertyChanging("NumeroRegistro") : _NumeroRegistro = value : ReportPropertyChanged("NumeroRegistro")
        End Set
    End Property
    Private _NumeroRegistro As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaEntrada As Date
        Get
            Return _FechaEntrada
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaEntrada") : _FechaEntrada = value : ReportPropertyChanged("FechaEntrada")
        End Set
    End Property
    Private _FechaEntrada As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaDocumento As Date
        Get
            Return _FechaDocumento
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaDocumento") : _FechaDocumento = value : ReportPropertyChanged("FechaDocumento")
        End Set
    End Property
    Private _FechaDocumento As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaRegistro As Date?
        Get
            Return _FechaRegistro
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaRegistro") : _FechaRegistro = value : ReportPropertyChanged("FechaRegistro")
        End Set
    End Property
    Private _FechaRegistro As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenido As String
        Get
            Return _Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Contenido") : _Contenido = value : ReportPropertyChanged("Contenido")
        End Set
    End Property
    Private _Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ubicacion As String
        Get
            Return _Ubicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Ubicacion") : _Ubicacion = value : ReportPropertyChanged("Ubicacion")
        End Set
    End Property
    Private _Ubicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NombreFichero As String
        Get
            Return _NombreFichero
        End Get
        Set(value As String)
            ReportPropertyChanging("NombreFichero") : _NombreFichero = value : ReportPropertyChanged("NombreFichero")
        End Set
    End Property
    Private _NombreFichero As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Remitentes As String
        Get
            Return _Remitentes
        End Get
        Set(value As String)
            ReportPropertyChanging("Remitentes") : _Remitentes = value : ReportPropertyChanged("Remitentes")
        End Set
    End Property
    Private _Remitentes As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Destinatarios As String
        Get
            Return _Destinatarios
        End Get
        Set(value As String)
            ReportPropertyChanging("Destinatarios") : _Destinatarios = value : ReportPropertyChanged("Destinatarios")
        End Set
    End Property
    Private _Destinatarios As String

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="v_registrosalidaextendido")>
Partial Public Class v_registrosalidaextendido
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idRegistroSalida As Integer
        Get
            Return _idRegistroSalida
        End Get
        Set(value As Integer)
            If _idRegistroSalida <> value Then ReportPropertyChanging("idRegistroSalida") : _idRegistroSalida = value : ReportPropertyChanged("idRegistroSalida")
        End Set
    End Property
    Private _idRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idOrgano As Integer
        Get
            Return _idOrgano
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idOrgano") : _idOrgano = value : ReportPropertyChanged("idOrgano")
        End Set
    End Property
    Private _idOrgano As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NumeroRegistro As String
        Get
            Return _NumeroRegistro
        End Get
        Set(value As String)
            ReportPropertyChanging("NumeroRegistro") : _NumeroRegistro = value : ReportPropertyChanged("NumeroRegistro")
        End Set
    End Property
    Private _NumeroRegistro As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaCreacion As Date
        Get
            Return _FechaCreacion
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaCreacion") : _FechaCreacion = value : ReportPropertyChanged("FechaCreacion")
        End Set
    End Property
    Private _FechaCreacion As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property FechaDocumento As Date
        Get
            Return _FechaDocumento
        End Get
        Set(value As Date)
            ReportPropertyChanging("FechaDocumento") : _FechaDocumento = value : ReportPropertyChanged("FechaDocumento")
        End Set
    End Property
    Private _FechaDocumento As Date

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaRegistro As Date?
        Get
            Return _FechaRegistro
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaRegistro") : _FechaRegistro = value : ReportPropertyChanged("FechaRegistro")
        End Set
    End Property
    Private _FechaRegistro As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaValidacion As Date?
        Get
            Return _FechaValidacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaValidacion") : _FechaValidacion = value : ReportPropertyChanged("FechaValidacion")
        End Set
    End Property
    Private _FechaValidacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Contenido As String
        Get
            Return _Contenido
        End Get
        Set(value As String)
            ReportPropertyChanging("Contenido") : _Contenido = value : ReportPropertyChanged("Contenido")
        End Set
    End Property
    Private _Contenido As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Ubicacion As String
        Get
            Return _Ubicacion
        End Get
        Set(value As String)
            ReportPropertyChanging("Ubicacion") : _Ubicacion = value : ReportPropertyChanged("Ubicacion")
        End Set
    End Property
    Private _Ubicacion As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property NombreFichero As String
        Get
            Return _NombreFichero
        End Get
        Set(value As String)
            ReportPropertyChanging("NombreFichero") : _NombreFichero = value : ReportPropertyChanged("NombreFichero")
        End Set
    End Property
    Private _NombreFichero As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Remitentes As String
        Get
            Return _Remitentes
        End Get
        Set(value As String)
            ReportPropertyChanging("Remitentes") : _Remitentes = value : ReportPropertyChanged("Remitentes")
        End Set
    End Property
    Private _Remitentes As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property Destinatarios As String
        Get
            Return _Destinatarios
        End Get
        Set(value As String)
            ReportPropertyChanging("Destinatarios") : _Destinatarios = value : ReportPropertyChanged("Destinatarios")
        End Set
    End Property
    Private _Destinatarios As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idFicheroAcuseRecibo As Integer?
        Get
            Return _idFicheroAcuseRecibo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idFicheroAcuseRecibo") : _idFicheroAcuseRecibo = value : ReportPropertyChanged("idFicheroAcuseRecibo")
        End Set
    End Property
    Private _idFicheroAcuseRecibo As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idJustificanteNoDescarga As Integer?
        Get
            Return _idJustificanteNoDescarga
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idJustificanteNoDescarga") : _idJustificanteNoDescarga = value : ReportPropertyChanged("idJustificanteNoDescarga")
        End Set
    End Property
    Private _idJustificanteNoDescarga As Integer?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCorreoAvisoNoDescarga As Integer?
        Get
            Return _idCorreoAvisoNoDescarga
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCorreoAvisoNoDescarga") : _idCorreoAvisoNoDescarga = value : ReportPropertyChanged("idCorreoAvisoNoDescarga")
        End Set
    End Property
    Private _idCorreoAvisoNoDescarga As Integer?

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="validadoresregistrosalida")>
Partial Public Class validadoresregistrosalida
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idValidador As Integer
        Get
            Return _idValidador
        End Get
        Set(value As Integer)
            If _idValidador <> value Then ReportPropertyChanging("idValidador") : _idValidador = value : ReportPropertyChanged("idValidador")
        End Set
    End Property
    Private _idValidador As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idRegistroSalida As Integer
        Get
            Return _idRegistroSalida
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idRegistroSalida") : _idRegistroSalida = value : ReportPropertyChanged("idRegistroSalida")
        End Set
    End Property
    Private _idRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idFirmante As Integer
        Get
            Return _idFirmante
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idFirmante") : _idFirmante = value : ReportPropertyChanged("idFirmante")
        End Set
    End Property
    Private _idFirmante As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property FechaValidacion As Date?
        Get
            Return _FechaValidacion
        End Get
        Set(value As Date?)
            ReportPropertyChanging("FechaValidacion") : _FechaValidacion = value : ReportPropertyChanged("FechaValidacion")
        End Set
    End Property
    Private _FechaValidacion As Date?

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property ip As String
        Get
            Return _ip
        End Get
        Set(value As String)
            ReportPropertyChanging("ip") : _ip = value : ReportPropertyChanged("ip")
        End Set
    End Property
    Private _ip As String

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=True)>
    Public Property idCorreo As Integer?
        Get
            Return _idCorreo
        End Get
        Set(value As Integer?)
            ReportPropertyChanging("idCorreo") : _idCorreo = value : ReportPropertyChanged("idCorreo")
        End Set
    End Property
    Private _idCorreo As Integer?

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_validadoresregistrosalida_idRegistroSalida", "registrosalida")>
    Public Property registrosalida As registrosalida
        Get
            Return Relaciones(Me).GetRelatedReference(Of registrosalida)("gestioncacoaModel.FK_validadoresregistrosalida_idRegistroSalida", "registrosalida").Value
        End Get
        Set(value As registrosalida)
            Relaciones(Me).GetRelatedReference(Of registrosalida)("gestioncacoaModel.FK_validadoresregistrosalida_idRegistroSalida", "registrosalida").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_validadoresregistrosalida_idFirmante", "firmantesregistro")>
    Public Property firmantesregistro As firmantesregistro
        Get
            Return Relaciones(Me).GetRelatedReference(Of firmantesregistro)("gestioncacoaModel.FK_validadoresregistrosalida_idFirmante", "firmantesregistro").Value
        End Get
        Set(value As firmantesregistro)
            Relaciones(Me).GetRelatedReference(Of firmantesregistro)("gestioncacoaModel.FK_validadoresregistrosalida_idFirmante", "firmantesregistro").Value = value
        End Set
    End Property

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_validadoresregistrosalida_idCorreo", "correos")>
    Public Property correos As correos
        Get
            Return Relaciones(Me).GetRelatedReference(Of correos)("gestioncacoaModel.FK_validadoresregistrosalida_idCorreo", "correos").Value
        End Get
        Set(value As correos)
            Relaciones(Me).GetRelatedReference(Of correos)("gestioncacoaModel.FK_validadoresregistrosalida_idCorreo", "correos").Value = value
        End Set
    End Property

End Class

<EdmEntityType(NamespaceName:="gestioncacoaModel", Name:="validadorestiposregistrosalida")>
Partial Public Class validadorestiposregistrosalida
    Inherits EntityObject

    <EdmScalarProperty(EntityKeyProperty:=True, IsNullable:=False)>
    Public Property idValidador As Integer
        Get
            Return _idValidador
        End Get
        Set(value As Integer)
            If _idValidador <> value Then ReportPropertyChanging("idValidador") : _idValidador = value : ReportPropertyChanged("idValidador")
        End Set
    End Property
    Private _idValidador As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idTipoRegistroSalida As Integer
        Get
            Return _idTipoRegistroSalida
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idTipoRegistroSalida") : _idTipoRegistroSalida = value : ReportPropertyChanged("idTipoRegistroSalida")
        End Set
    End Property
    Private _idTipoRegistroSalida As Integer

    <EdmScalarProperty(EntityKeyProperty:=False, IsNullable:=False)>
    Public Property idFirmante As Integer
        Get
            Return _idFirmante
        End Get
        Set(value As Integer)
            ReportPropertyChanging("idFirmante") : _idFirmante = value : ReportPropertyChanged("idFirmante")
        End Set
    End Property
    Private _idFirmante As Integer

    <XmlIgnore, EdmRelationshipNavigationProperty("gestioncacoaModel", "FK_validadorestiposregistrosalida_idFirmante", "firmantesregistro")>
    Public Property firmantesregistro As firmantesregistro
        Get
            Return Relaciones(Me).GetRelatedReference(Of firmantesregistro)("gestioncacoaModel.FK_validadorestiposregistrosalida_idFirmante", "firmantesregistro").Value
        End Get
        Set(value As firmantesregistro)
            Relaciones(Me).GetRelatedReference(Of firmantesregistro)("gestioncacoaModel.FK_validadorestiposregistrosalida_idFirmante", "firmantesregistro").Value = value
        End Set
    End Property

End Class
