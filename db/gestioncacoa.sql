-- Database of GestionBELTERIA (MariaDB / MySQL). Load with: mysql < db/gestioncacoa.sql
-- The server needs lower_case_table_names=1 (the program runs "DELETE FROM Usuarios ...").
-- Tables match the EF4 model in src/bdBELTERIA (gestioncacoa.csdl/.ssdl/.msl): one table per entity, columns named as its properties.
-- First login: user admin, password admin (stored as tsl5.crypt.SHA1("GarsaNor." & password), lower-case hex). Change it after the first login.

CREATE DATABASE IF NOT EXISTS gestioncacoa CHARACTER SET utf8mb4 COLLATE utf8mb4_general_ci;
USE gestioncacoa;

-- The account of the connection string gestioncacoaEntities in App.config.
CREATE USER IF NOT EXISTS 'gestioncacoa'@'localhost' IDENTIFIED BY 'gestioncacoa';
CREATE USER IF NOT EXISTS 'gestioncacoa'@'%' IDENTIFIED BY 'gestioncacoa';
GRANT ALL PRIVILEGES ON gestioncacoa.* TO 'gestioncacoa'@'localhost', 'gestioncacoa'@'%';

CREATE TABLE permisos (
  idPermiso int NOT NULL AUTO_INCREMENT,
  CodigoPermiso varchar(255) NULL,
  idTipo int NULL,
  PRIMARY KEY (idPermiso)
);

CREATE TABLE gruposusuarios (
  idGrupo int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(255) NULL,
  idGrupoMenu int NULL,
  PRIMARY KEY (idGrupo)
);

CREATE TABLE autorizacionesgrupos (
  idAutorizacionGrupo int NOT NULL AUTO_INCREMENT,
  idGrupo int NOT NULL,
  idPermiso int NOT NULL,
  PermitirConsultas tinyint(1) NOT NULL DEFAULT 0,
  PermitirNuevos tinyint(1) NOT NULL DEFAULT 0,
  PermitirModificaciones tinyint(1) NOT NULL DEFAULT 0,
  PermitirEliminaciones tinyint(1) NOT NULL DEFAULT 0,
  PermitirImpresiones tinyint(1) NOT NULL DEFAULT 0,
  OtrosPermisos tinyint(1) NOT NULL DEFAULT 0,
  PermitirExportar tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (idAutorizacionGrupo),
  CONSTRAINT FK_autorizacionesgrupos_idPermiso FOREIGN KEY (idPermiso) REFERENCES permisos (idPermiso) ON DELETE CASCADE,
  CONSTRAINT FK_autorizacionesgrupos_idGrupo FOREIGN KEY (idGrupo) REFERENCES gruposusuarios (idGrupo) ON DELETE CASCADE
);

CREATE TABLE gruposenumeraciones (
  idGrupoEnumeracion int NOT NULL AUTO_INCREMENT,
  Grupo varchar(255) NULL,
  Descripcion varchar(255) NULL,
  Oculto tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (idGrupoEnumeracion)
);

CREATE TABLE enumeraciones (
  idEnumeracion int NOT NULL AUTO_INCREMENT,
  idGrupoEnumeracion int NOT NULL,
  Codigo varchar(255) NULL,
  ValorAlfabetico1 varchar(255) NULL,
  ValorAlfabeticoLargo text NULL,
  PRIMARY KEY (idEnumeracion),
  CONSTRAINT FK_enumeraciones_idGrupoEnumeracion FOREIGN KEY (idGrupoEnumeracion) REFERENCES gruposenumeraciones (idGrupoEnumeracion) ON DELETE CASCADE
);

CREATE TABLE usuarios (
  idUsuario int NOT NULL AUTO_INCREMENT,
  Usuario varchar(255) NULL,
  Nombre varchar(255) NULL,
  SHA1Passwd varchar(255) NULL,
  idGrupo int NULL,
  idTema int NULL,
  PRIMARY KEY (idUsuario),
  CONSTRAINT FK_usuarios_idGrupo FOREIGN KEY (idGrupo) REFERENCES gruposusuarios (idGrupo) ON DELETE SET NULL,
  CONSTRAINT FK_usuarios_idTema FOREIGN KEY (idTema) REFERENCES enumeraciones (idEnumeracion) ON DELETE SET NULL
);

CREATE TABLE autorizacionesusuarios (
  idAutorizacionUsuario int NOT NULL AUTO_INCREMENT,
  idUsuario int NOT NULL,
  idPermiso int NOT NULL,
  PermitirConsultas tinyint(1) NOT NULL DEFAULT 0,
  PermitirNuevos tinyint(1) NOT NULL DEFAULT 0,
  PermitirModificaciones tinyint(1) NOT NULL DEFAULT 0,
  PermitirEliminaciones tinyint(1) NOT NULL DEFAULT 0,
  PermitirImpresiones tinyint(1) NOT NULL DEFAULT 0,
  OtrosPermisos tinyint(1) NOT NULL DEFAULT 0,
  PermitirExportar tinyint(1) NOT NULL DEFAULT 0,
  PRIMARY KEY (idAutorizacionUsuario),
  CONSTRAINT FK_autorizacionesusuarios_idPermiso FOREIGN KEY (idPermiso) REFERENCES permisos (idPermiso) ON DELETE CASCADE,
  CONSTRAINT FK_autorizacionesusuarios_idUsuario FOREIGN KEY (idUsuario) REFERENCES usuarios (idUsuario) ON DELETE CASCADE
);

CREATE TABLE cuentascorreo (
  idCuenta int NOT NULL AUTO_INCREMENT,
  Codigo varchar(255) NULL,
  CuentaCorreo varchar(255) NULL,
  Remitente varchar(255) NULL,
  PRIMARY KEY (idCuenta)
);

CREATE TABLE organos (
  idOrgano int NOT NULL AUTO_INCREMENT,
  Codigo varchar(255) NULL,
  Nombre varchar(255) NULL,
  idCuenta int NULL,
  FechaInicioRegistro datetime NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idOrgano),
  CONSTRAINT FK_organos_idCuenta FOREIGN KEY (idCuenta) REFERENCES cuentascorreo (idCuenta) ON DELETE SET NULL
);

CREATE TABLE personas (
  idPersona int NOT NULL AUTO_INCREMENT,
  Nombre varchar(255) NULL,
  Apellidos varchar(255) NULL,
  ApellidosNombre varchar(255) AS (CONCAT_WS(', ', Apellidos, Nombre)) STORED,
  TipoDocumento int NULL,
  DocumentoIdentidad varchar(255) NULL,
  CorreoElectronico varchar(255) NULL,
  idOrgano int NULL,
  idUsuario int NULL,
  AccesoAlPrograma tinyint(1) NOT NULL DEFAULT 0,
  ReceptorRegistroEntrada tinyint(1) NOT NULL DEFAULT 0,
  Habitual tinyint(1) NOT NULL DEFAULT 0,
  FechaAlta datetime NOT NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idPersona),
  CONSTRAINT FK_personas_idUsuario FOREIGN KEY (idUsuario) REFERENCES usuarios (idUsuario) ON DELETE SET NULL,
  CONSTRAINT FK_personas_idOrgano FOREIGN KEY (idOrgano) REFERENCES organos (idOrgano) ON DELETE SET NULL
);

CREATE TABLE certificados (
  idCertificado int NOT NULL AUTO_INCREMENT,
  idPersona int NULL,
  Apellidos varchar(255) NULL,
  Nombre varchar(255) NULL,
  Codigo varchar(255) NULL,
  Contenedor_Claves longblob NULL,
  DNI varchar(255) NULL,
  CERT_ID varchar(255) NULL,
  Fecha_Caducidad datetime NOT NULL,
  Fecha_Creacion datetime NOT NULL,
  Fecha_Validez datetime NOT NULL,
  Ip_Expendedor varchar(255) NULL,
  Login_Expendedor varchar(255) NULL,
  Numero_Personal varchar(255) NULL,
  Tipo varchar(255) NULL,
  Tipo_Contenido varchar(255) NULL,
  Titulo varchar(255) NULL,
  Observaciones text NULL,
  PRIMARY KEY (idCertificado),
  CONSTRAINT FK_certificados_idPersona FOREIGN KEY (idPersona) REFERENCES personas (idPersona) ON DELETE SET NULL
);

CREATE TABLE provincias (
  idProvincia int NOT NULL AUTO_INCREMENT,
  Nombre varchar(255) NULL,
  PRIMARY KEY (idProvincia)
);

CREATE TABLE municipios (
  idMunicipio int NOT NULL AUTO_INCREMENT,
  idProvincia int NOT NULL,
  CodigoMunicipio varchar(255) NULL,
  Nombre varchar(255) NULL,
  PRIMARY KEY (idMunicipio),
  CONSTRAINT FK_municipios_idProvincia FOREIGN KEY (idProvincia) REFERENCES provincias (idProvincia)
);

CREATE TABLE codigospostales (
  idCodigoPostal int NOT NULL AUTO_INCREMENT,
  CodigoPostal varchar(255) NULL,
  idMunicipio int NOT NULL,
  PRIMARY KEY (idCodigoPostal),
  CONSTRAINT FK_codigospostales_idMunicipio FOREIGN KEY (idMunicipio) REFERENCES municipios (idMunicipio)
);

CREATE TABLE entidades (
  idEntidad int NOT NULL AUTO_INCREMENT,
  RazonSocial varchar(255) NULL,
  CIF varchar(255) NULL,
  CIFRepresentante varchar(255) NULL,
  Domicilio varchar(255) NULL,
  idTipoDomicilio int NULL,
  CodigoPostal varchar(255) NULL,
  Poblacion varchar(255) NULL,
  Provincia varchar(255) NULL,
  Telefono1 varchar(255) NULL,
  Email varchar(255) NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idEntidad),
  CONSTRAINT FK_entidades_idTipoDomicilio FOREIGN KEY (idTipoDomicilio) REFERENCES enumeraciones (idEnumeracion) ON DELETE SET NULL
);

CREATE TABLE componentesentidades (
  idComponente int NOT NULL AUTO_INCREMENT,
  idEntidad int NOT NULL,
  Nombre varchar(255) NULL,
  CorreoElectronico varchar(255) NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idComponente),
  CONSTRAINT FK_componentesentidades_idEntidad FOREIGN KEY (idEntidad) REFERENCES entidades (idEntidad) ON DELETE CASCADE
);

CREATE TABLE ficheros (
  idFichero int NOT NULL AUTO_INCREMENT,
  idTipo int NOT NULL,
  NombreFichero varchar(255) NULL,
  Descripcion varchar(255) NULL,
  FechaCreacion datetime NOT NULL,
  Fichero longblob NULL,
  PRIMARY KEY (idFichero),
  CONSTRAINT FK_ficheros_idTipo FOREIGN KEY (idTipo) REFERENCES enumeraciones (idEnumeracion)
);

CREATE TABLE correos (
  idCorreo int NOT NULL AUTO_INCREMENT,
  idCuenta int NULL,
  idFichero int NULL,
  Remitente varchar(255) NULL,
  DireccionRespuesta varchar(255) NULL,
  Destinatario text NULL,
  CopiaOculta text NULL,
  Asunto varchar(255) NULL,
  Cuerpo text NULL,
  FechaCreacion datetime NOT NULL,
  FechaEnvio datetime NULL,
  PRIMARY KEY (idCorreo),
  CONSTRAINT FK_correos_idFichero FOREIGN KEY (idFichero) REFERENCES ficheros (idFichero) ON DELETE SET NULL,
  CONSTRAINT FK_correos_idCuenta FOREIGN KEY (idCuenta) REFERENCES cuentascorreo (idCuenta) ON DELETE SET NULL
);

CREATE TABLE tiposregistroentrada (
  idTipoRegistroEntrada int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(255) NULL,
  idOrgano int NULL,
  Ubicacion varchar(255) NULL,
  Contenido text NULL,
  FechaAlta datetime NOT NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idTipoRegistroEntrada),
  CONSTRAINT FK_tiposregistroentrada_idOrgano FOREIGN KEY (idOrgano) REFERENCES organos (idOrgano) ON DELETE SET NULL
);

CREATE TABLE registroentrada (
  idRegistroEntrada int NOT NULL AUTO_INCREMENT,
  idOrgano int NOT NULL,
  idTipoRegistroEntrada int NULL,
  NumeroRegistro varchar(255) NULL,
  FechaEntrada datetime NOT NULL,
  FechaDocumento datetime NOT NULL,
  PosicionSello int NOT NULL,
  Contenido text NULL,
  Ubicacion varchar(255) NULL,
  NombreFichero varchar(255) NULL,
  RecibidoPorSedeDigital tinyint(1) NOT NULL DEFAULT 0,
  FechaPreparacion datetime NULL,
  SHA256FicheroPendienteFirma varchar(255) NULL,
  SHA256RegistroAnterior varchar(255) NULL,
  FechaRegistro datetime NULL,
  FechaError datetime NULL,
  ErrorEnRegistro text NULL,
  FechaAnulacion datetime NULL,
  idRegistroAlQueAnula int NULL,
  idRegistroCorregido int NULL,
  idUsuarioRegistro int NULL,
  idUsuarioModificador int NULL,
  ipUsuarioModificador varchar(255) NULL,
  FechaUltimaModificacion datetime NULL,
  PRIMARY KEY (idRegistroEntrada),
  CONSTRAINT FK_registroentrada_idOrgano FOREIGN KEY (idOrgano) REFERENCES organos (idOrgano),
  CONSTRAINT FK_registroentrada_idUsuarioModificador FOREIGN KEY (idUsuarioModificador) REFERENCES usuarios (idUsuario) ON DELETE SET NULL,
  CONSTRAINT FK_registroentrada_idRegistroAlQueAnula FOREIGN KEY (idRegistroAlQueAnula) REFERENCES registroentrada (idRegistroEntrada) ON DELETE SET NULL,
  CONSTRAINT FK_registroentrada_idTipoRegistroEntrada FOREIGN KEY (idTipoRegistroEntrada) REFERENCES tiposregistroentrada (idTipoRegistroEntrada) ON DELETE SET NULL,
  CONSTRAINT FK_registroentrada_idUsuarioRegistro FOREIGN KEY (idUsuarioRegistro) REFERENCES usuarios (idUsuario) ON DELETE SET NULL,
  CONSTRAINT FK_registroentrada_idRegistroCorregido FOREIGN KEY (idRegistroCorregido) REFERENCES registroentrada (idRegistroEntrada) ON DELETE SET NULL
);

CREATE TABLE destinatariosregent (
  idDestinatario int NOT NULL AUTO_INCREMENT,
  idRegistroEntrada int NOT NULL,
  idPersona int NOT NULL,
  CorreoElectronico varchar(255) NULL,
  FechaVisto datetime NULL,
  idCorreo int NULL,
  PRIMARY KEY (idDestinatario),
  CONSTRAINT FK_destinatariosregent_idRegistroEntrada FOREIGN KEY (idRegistroEntrada) REFERENCES registroentrada (idRegistroEntrada) ON DELETE CASCADE,
  CONSTRAINT FK_destinatariosregent_idPersona FOREIGN KEY (idPersona) REFERENCES personas (idPersona),
  CONSTRAINT FK_destinatariosregent_idCorreo FOREIGN KEY (idCorreo) REFERENCES correos (idCorreo) ON DELETE SET NULL
);

CREATE TABLE tiposregistrosalida (
  idTipoRegistroSalida int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(255) NULL,
  idOrgano int NULL,
  Ubicacion varchar(255) NULL,
  Contenido text NULL,
  Asunto varchar(255) NULL,
  Cuerpo text NULL,
  FechaAlta datetime NOT NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idTipoRegistroSalida),
  CONSTRAINT FK_tiposregistrosalida_idOrgano FOREIGN KEY (idOrgano) REFERENCES organos (idOrgano) ON DELETE SET NULL
);

CREATE TABLE registrosalida (
  idRegistroSalida int NOT NULL AUTO_INCREMENT,
  idOrgano int NOT NULL,
  idTipoRegistroSalida int NULL,
  NumeroRegistro varchar(255) NULL,
  FechaCreacion datetime NOT NULL,
  FechaDocumento datetime NOT NULL,
  PosicionSello int NOT NULL,
  IncluirCodigoVerificacion tinyint(1) NOT NULL DEFAULT 0,
  Contenido text NULL,
  Ubicacion varchar(255) NULL,
  NombreFichero varchar(255) NULL,
  DepartamentoOPersona varchar(255) NULL,
  ReceptorRegistro tinyint(1) NOT NULL DEFAULT 0,
  RequiereAcuseReciboConCert tinyint(1) NOT NULL DEFAULT 0,
  FechaPreparacion datetime NULL,
  SHA256FicheroPendienteFirma varchar(255) NULL,
  SHA256RegistroAnterior varchar(255) NULL,
  FechaValidacion datetime NULL,
  FechaRegistro datetime NULL,
  FechaError datetime NULL,
  ErrorEnRegistro text NULL,
  FechaAnulacion datetime NULL,
  idRegistroAlQueAnula int NULL,
  idRegistroCorregido int NULL,
  idCorreo int NULL,
  DestinatarioCorreoTmp varchar(512) NULL,
  CopiaOcultaTmp varchar(512) NULL,
  AsuntoCorreoTmp varchar(255) NULL,
  CuerpoCorreoTmp text NULL,
  idAccesoWeb int NULL,
  FechaDescarga datetime NULL,
  idFicheroAcuseRecibo int NULL,
  idJustificanteNoDescarga int NULL,
  idCorreoAvisoNoDescarga int NULL,
  idUsuarioModificador int NULL,
  ipUsuarioModificador varchar(255) NULL,
  FechaUltimaModificacion datetime NULL,
  PRIMARY KEY (idRegistroSalida),
  CONSTRAINT FK_registrosalida_idOrgano FOREIGN KEY (idOrgano) REFERENCES organos (idOrgano),
  CONSTRAINT FK_registrosalida_idCorreo FOREIGN KEY (idCorreo) REFERENCES correos (idCorreo) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idUsuarioModificador FOREIGN KEY (idUsuarioModificador) REFERENCES usuarios (idUsuario) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idRegistroAlQueAnula FOREIGN KEY (idRegistroAlQueAnula) REFERENCES registrosalida (idRegistroSalida) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idTipoRegistroSalida FOREIGN KEY (idTipoRegistroSalida) REFERENCES tiposregistrosalida (idTipoRegistroSalida) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idFicheroAcuseRecibo FOREIGN KEY (idFicheroAcuseRecibo) REFERENCES ficheros (idFichero) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idJustificanteNoDescarga FOREIGN KEY (idJustificanteNoDescarga) REFERENCES ficheros (idFichero) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idCorreoAvisoNoDescarga FOREIGN KEY (idCorreoAvisoNoDescarga) REFERENCES correos (idCorreo) ON DELETE SET NULL,
  CONSTRAINT FK_registrosalida_idRegistroCorregido FOREIGN KEY (idRegistroCorregido) REFERENCES registrosalida (idRegistroSalida) ON DELETE SET NULL
);

CREATE TABLE destinatariosregistrosalida (
  idDestinatario int NOT NULL AUTO_INCREMENT,
  idRegistroSalida int NOT NULL,
  idComunicante int NOT NULL,
  idDepartamentoOPersona int NULL,
  PRIMARY KEY (idDestinatario),
  CONSTRAINT FK_destinatariosregistrosalida_idRegistroSalida FOREIGN KEY (idRegistroSalida) REFERENCES registrosalida (idRegistroSalida) ON DELETE CASCADE,
  CONSTRAINT FK_destinatariosregistrosalida_idComunicante FOREIGN KEY (idComunicante) REFERENCES entidades (idEntidad),
  CONSTRAINT FK_destinatariosregistrosalida_idDepartamentoOPersona FOREIGN KEY (idDepartamentoOPersona) REFERENCES componentesentidades (idComponente) ON DELETE SET NULL
);

CREATE TABLE destinatariostiporegent (
  idDestinatario int NOT NULL AUTO_INCREMENT,
  idTipoRegistroEntrada int NOT NULL,
  idPersona int NOT NULL,
  PRIMARY KEY (idDestinatario),
  CONSTRAINT FK_destinatariostiporegent_idTipoRegistroEntrada FOREIGN KEY (idTipoRegistroEntrada) REFERENCES tiposregistroentrada (idTipoRegistroEntrada) ON DELETE CASCADE,
  CONSTRAINT FK_destinatariostiporegent_idPersona FOREIGN KEY (idPersona) REFERENCES personas (idPersona)
);

CREATE TABLE destinatariostiposregistrosalida (
  idDestinatario int NOT NULL AUTO_INCREMENT,
  idTipoRegistroSalida int NOT NULL,
  idComunicante int NOT NULL,
  idDepartamentoOPersona int NULL,
  PRIMARY KEY (idDestinatario),
  CONSTRAINT FK_destinatariostiposregistrosalida_idTipoRegistroSalida FOREIGN KEY (idTipoRegistroSalida) REFERENCES tiposregistrosalida (idTipoRegistroSalida) ON DELETE CASCADE,
  CONSTRAINT FK_destinatariostiposregistrosalida_idComunicante FOREIGN KEY (idComunicante) REFERENCES entidades (idEntidad),
  CONSTRAINT FK_destinatariostiposregistrosalida_idDepartamentoOPersona FOREIGN KEY (idDepartamentoOPersona) REFERENCES componentesentidades (idComponente) ON DELETE SET NULL
);

CREATE TABLE ficherosconfiguracion (
  idFicheroConfiguracion int NOT NULL AUTO_INCREMENT,
  Codigo varchar(255) NULL,
  Tipo varchar(255) NULL,
  idUsuario int NULL,
  Descripcion varchar(255) NULL,
  Configuracion longblob NULL,
  PRIMARY KEY (idFicheroConfiguracion),
  CONSTRAINT FK_ficherosconfiguracion_idUsuario FOREIGN KEY (idUsuario) REFERENCES usuarios (idUsuario) ON DELETE CASCADE
);

CREATE TABLE firmantesregistro (
  idFirmante int NOT NULL AUTO_INCREMENT,
  idPersona int NOT NULL,
  ApellidosNombre varchar(255) NULL,
  idCuenta int NULL,
  Cargo varchar(255) NULL,
  FechaBaja datetime NULL,
  PRIMARY KEY (idFirmante),
  CONSTRAINT FK_firmantesregistro_idCuenta FOREIGN KEY (idCuenta) REFERENCES cuentascorreo (idCuenta) ON DELETE SET NULL,
  CONSTRAINT FK_firmantesregistro_idPersona FOREIGN KEY (idPersona) REFERENCES personas (idPersona)
);

CREATE TABLE gruposmenus (
  idGrupoMenu int NOT NULL AUTO_INCREMENT,
  Descripcion varchar(255) NULL,
  PRIMARY KEY (idGrupoMenu)
);

CREATE TABLE logs (
  idLog int NOT NULL AUTO_INCREMENT,
  Aplicacion varchar(255) NULL,
  id int NOT NULL,
  idRelacionado int NULL,
  Accion varchar(255) NULL,
  FechaAccion datetime NOT NULL,
  idUsuarioAccion int NULL,
  ip varchar(255) NULL,
  LogXML longtext NULL,
  PRIMARY KEY (idLog)
);

CREATE TABLE palabrasenpdf (
  idPalabra int NOT NULL AUTO_INCREMENT,
  Aplicacion int NOT NULL,
  idAplicacion int NULL,
  Palabra varchar(255) NULL,
  PRIMARY KEY (idPalabra)
);

CREATE TABLE plantillas (
  idPlantilla int NOT NULL AUTO_INCREMENT,
  Codigo varchar(255) NULL,
  Descripcion varchar(255) NULL,
  idGrupo int NULL,
  idPermiso int NULL,
  idFichero int NULL,
  TipoListado tinyint(1) NOT NULL DEFAULT 0,
  Oculta tinyint(1) NOT NULL DEFAULT 0,
  Observaciones text NULL,
  PRIMARY KEY (idPlantilla),
  CONSTRAINT FK_plantillas_idGrupo FOREIGN KEY (idGrupo) REFERENCES enumeraciones (idEnumeracion) ON DELETE SET NULL,
  CONSTRAINT FK_plantillas_idPermiso FOREIGN KEY (idPermiso) REFERENCES permisos (idPermiso) ON DELETE SET NULL,
  CONSTRAINT FK_plantillas_idFichero FOREIGN KEY (idFichero) REFERENCES ficheros (idFichero) ON DELETE SET NULL
);

CREATE TABLE remitentesregistroentrada (
  idRemitente int NOT NULL AUTO_INCREMENT,
  idRegistroEntrada int NOT NULL,
  idComunicante int NOT NULL,
  idDepartamentoOPersona int NULL,
  Telefono varchar(255) NULL,
  Email varchar(255) NULL,
  PRIMARY KEY (idRemitente),
  CONSTRAINT FK_remitentesregistroentrada_idRegistroEntrada FOREIGN KEY (idRegistroEntrada) REFERENCES registroentrada (idRegistroEntrada) ON DELETE CASCADE,
  CONSTRAINT FK_remitentesregistroentrada_idComunicante FOREIGN KEY (idComunicante) REFERENCES entidades (idEntidad),
  CONSTRAINT FK_remitentesregistroentrada_idDepartamentoOPersona FOREIGN KEY (idDepartamentoOPersona) REFERENCES componentesentidades (idComponente) ON DELETE SET NULL
);

CREATE TABLE remitentestiposregistroentrada (
  idRemitente int NOT NULL AUTO_INCREMENT,
  idTipoRegistroEntrada int NOT NULL,
  idComunicante int NOT NULL,
  idDepartamentoOPersona int NULL,
  PRIMARY KEY (idRemitente),
  CONSTRAINT FK_remitentestiposregistroentrada_idTipoRegistroEntrada FOREIGN KEY (idTipoRegistroEntrada) REFERENCES tiposregistroentrada (idTipoRegistroEntrada) ON DELETE CASCADE,
  CONSTRAINT FK_remitentestiposregistroentrada_idComunicante FOREIGN KEY (idComunicante) REFERENCES entidades (idEntidad),
  CONSTRAINT FK_remitentestiposregistroentrada_idDepartamentoOPersona FOREIGN KEY (idDepartamentoOPersona) REFERENCES componentesentidades (idComponente) ON DELETE SET NULL
);

CREATE TABLE validadoresregistrosalida (
  idValidador int NOT NULL AUTO_INCREMENT,
  idRegistroSalida int NOT NULL,
  idFirmante int NOT NULL,
  FechaValidacion datetime NULL,
  ip varchar(255) NULL,
  idCorreo int NULL,
  PRIMARY KEY (idValidador),
  CONSTRAINT FK_validadoresregistrosalida_idRegistroSalida FOREIGN KEY (idRegistroSalida) REFERENCES registrosalida (idRegistroSalida) ON DELETE CASCADE,
  CONSTRAINT FK_validadoresregistrosalida_idFirmante FOREIGN KEY (idFirmante) REFERENCES firmantesregistro (idFirmante),
  CONSTRAINT FK_validadoresregistrosalida_idCorreo FOREIGN KEY (idCorreo) REFERENCES correos (idCorreo) ON DELETE SET NULL
);

CREATE TABLE validadorestiposregistrosalida (
  idValidador int NOT NULL AUTO_INCREMENT,
  idTipoRegistroSalida int NOT NULL,
  idFirmante int NOT NULL,
  PRIMARY KEY (idValidador),
  CONSTRAINT FK_validadorestiposregistrosalida_idTipoRegistroSalida FOREIGN KEY (idTipoRegistroSalida) REFERENCES tiposregistrosalida (idTipoRegistroSalida) ON DELETE CASCADE,
  CONSTRAINT FK_validadorestiposregistrosalida_idFirmante FOREIGN KEY (idFirmante) REFERENCES firmantesregistro (idFirmante)
);
-- A signer's name is the name of its person, kept here because the lists order by it.
CREATE TRIGGER firmantesregistro_bi BEFORE INSERT ON firmantesregistro FOR EACH ROW
  SET NEW.ApellidosNombre = (SELECT ApellidosNombre FROM personas WHERE idPersona = NEW.idPersona);
CREATE TRIGGER firmantesregistro_bu BEFORE UPDATE ON firmantesregistro FOR EACH ROW
  SET NEW.ApellidosNombre = (SELECT ApellidosNombre FROM personas WHERE idPersona = NEW.idPersona);
CREATE TRIGGER personas_au AFTER UPDATE ON personas FOR EACH ROW
  UPDATE firmantesregistro SET ApellidosNombre = NEW.ApellidosNombre WHERE idPersona = NEW.idPersona;
-- An exit register is validated (its last validator's date) once every validator of it has a date; pending (NULL) till then.
CREATE TRIGGER validadoresregistrosalida_ai AFTER INSERT ON validadoresregistrosalida FOR EACH ROW
  UPDATE registrosalida r SET FechaValidacion = (SELECT IF(COUNT(*) = COUNT(v.FechaValidacion), MAX(v.FechaValidacion), NULL)
    FROM validadoresregistrosalida v WHERE v.idRegistroSalida = r.idRegistroSalida) WHERE idRegistroSalida = NEW.idRegistroSalida;
CREATE TRIGGER validadoresregistrosalida_au AFTER UPDATE ON validadoresregistrosalida FOR EACH ROW
  UPDATE registrosalida r SET FechaValidacion = (SELECT IF(COUNT(*) = COUNT(v.FechaValidacion), MAX(v.FechaValidacion), NULL)
    FROM validadoresregistrosalida v WHERE v.idRegistroSalida = r.idRegistroSalida) WHERE idRegistroSalida IN (OLD.idRegistroSalida, NEW.idRegistroSalida);
CREATE TRIGGER validadoresregistrosalida_ad AFTER DELETE ON validadoresregistrosalida FOR EACH ROW
  UPDATE registrosalida r SET FechaValidacion = (SELECT IF(COUNT(*) = COUNT(v.FechaValidacion), MAX(v.FechaValidacion), NULL)
    FROM validadoresregistrosalida v WHERE v.idRegistroSalida = r.idRegistroSalida) WHERE idRegistroSalida = OLD.idRegistroSalida;

-- Registers with what the lists search: senders/recipients as text, and the people concerned as ';id;id;'
-- (entry: the recipient persons, for "Míos"; exit: the validators' persons, for the validator's filter).
CREATE VIEW v_registroentradaextendido AS
SELECT r.idRegistroEntrada, r.idOrgano, r.NumeroRegistro, r.FechaEntrada, r.FechaDocumento, r.FechaRegistro,
  r.Contenido, r.Ubicacion, r.NombreFichero,
  (SELECT GROUP_CONCAT(CONCAT_WS(' - ', e.RazonSocial, c.Nombre) SEPARATOR '; ') FROM remitentesregistroentrada x
     JOIN entidades e ON e.idEntidad = x.idComunicante LEFT JOIN componentesentidades c ON c.idComponente = x.idDepartamentoOPersona
    WHERE x.idRegistroEntrada = r.idRegistroEntrada) AS Remitentes,
  (SELECT CONCAT(';', GROUP_CONCAT(CAST(d.idPersona AS CHAR) SEPARATOR ';'), ';') FROM destinatariosregent d
    WHERE d.idRegistroEntrada = r.idRegistroEntrada) AS Destinatarios
FROM registroentrada r;

CREATE VIEW v_registrosalidaextendido AS
SELECT r.idRegistroSalida, r.idOrgano, r.NumeroRegistro, r.FechaCreacion, r.FechaDocumento, r.FechaRegistro, r.FechaValidacion,
  r.Contenido, r.Ubicacion, r.NombreFichero,
  (SELECT CONCAT(';', GROUP_CONCAT(CAST(f.idPersona AS CHAR) SEPARATOR ';'), ';') FROM validadoresregistrosalida v
     JOIN firmantesregistro f ON f.idFirmante = v.idFirmante WHERE v.idRegistroSalida = r.idRegistroSalida) AS Remitentes,
  (SELECT GROUP_CONCAT(CONCAT_WS(' - ', e.RazonSocial, c.Nombre) SEPARATOR '; ') FROM destinatariosregistrosalida x
     JOIN entidades e ON e.idEntidad = x.idComunicante LEFT JOIN componentesentidades c ON c.idComponente = x.idDepartamentoOPersona
    WHERE x.idRegistroSalida = r.idRegistroSalida) AS Destinatarios,
  r.idFicheroAcuseRecibo, r.idJustificanteNoDescarga, r.idCorreoAvisoNoDescarga
FROM registrosalida r;

-- Reference rows the program looks up.
INSERT INTO gruposenumeraciones (idGrupoEnumeracion, Grupo, Descripcion, Oculto) VALUES
  (1, 'TEMAS', 'Temas de la aplicación', 0), (2, 'TIPPER', 'Tipos de permiso', 0), (3, 'TD', 'Tipos de domicilio', 0),
  (4, 'GRUPLA', 'Grupos de plantillas', 0), (5, 'TGS-DEST', 'Grupos de plantillas de destinatarios', 0),
  (6, 'TIPFIC', 'Tipos de fichero', 0), (7, 'CONF', 'Configuración', 0), (8, 'FTP', 'Servidor FTP de los documentos', 0);

INSERT INTO enumeraciones (idGrupoEnumeracion, Codigo, ValorAlfabetico1, ValorAlfabeticoLargo) VALUES
  (1, 'TEMAS.OFFICE2019COLORFUL', 'Office2019Colorful', NULL), (1, 'TEMAS.OFFICE2019WHITE', 'Office2019White', NULL),
  (1, 'TEMAS.VS2019DARK', 'VS2019Dark', NULL),
  (2, 'TIPPER.APLICACION', 'Aplicación', NULL), (2, 'TIPPER.PLANTILLA', 'Plantilla', NULL),
  (3, 'TD.SOCIAL', 'Domicilio social', NULL), (3, 'TD.FISCAL', 'Domicilio fiscal', NULL),
  (4, 'GRUPLA.DOCX', 'Documentos Word', NULL), (4, 'GRUPLA.ODT', 'Documentos OpenDocument', NULL),
  (4, 'GRUPLA.XHTML', 'Documentos HTML', NULL), (4, 'GRUPLA.CERTIFICADOS', 'Certificados', NULL),
  (4, 'GRUPLA.ACUSERECIBO', 'Acuse de recibo', NULL), (4, 'GRUPLA.ACUSERECIBODESCARGA', 'Acuse de recibo de descarga', NULL),
  (4, 'GRUPLA.JUSTIFICANTENODESCARGA', 'Justificante de no descarga', NULL), (4, 'GRUPLA.COSTESPRODUCCION', 'Costes de producción', NULL),
  (6, 'TIPFIC.PLANTILLA', 'Plantilla', NULL),
  -- Folder of the FTP server's data as the internal service sees it ('' = its own data folder); files go under REGISTRO\.
  (7, 'CONF.RUTADATOS', 'Ruta de los datos', ''),
  -- Read by Utilidades.ConfiguraFTP: set them to the FTP server that keeps the registers' documents.
  (8, 'FTP.SERVIDOR', 'localhost', NULL), (8, 'FTP.PUERTO', '21', NULL),
  (8, 'FTP.USUARIO', 'gestioncacoa', NULL), (8, 'FTP.CONTRASENNA', 'gestioncacoa', NULL);

-- Account that sends the automatic mails (Codigo JALBEREN).
INSERT INTO cuentascorreo (Codigo, CuentaCorreo, Remitente) VALUES ('JALBEREN', 'registro@example.org', 'registro@example.org');

-- Permission codes: the screens' ones and one for each template group.
INSERT INTO permisos (CodigoPermiso) VALUES ('AP.ADMINISTRADORES'), ('AP.ADMINISTRATIVOS'), ('AP.PERSONAS'), ('AP.ENUMERACIONES');
INSERT INTO permisos (CodigoPermiso) SELECT Codigo FROM enumeraciones WHERE idGrupoEnumeracion = 4;

-- The administrators' group, with every right on every code, and its first user.
INSERT INTO gruposusuarios (idGrupo, Descripcion) VALUES (1, 'Administradores');
INSERT INTO autorizacionesgrupos (idGrupo, idPermiso, PermitirConsultas, PermitirNuevos, PermitirModificaciones,
  PermitirEliminaciones, PermitirImpresiones, OtrosPermisos, PermitirExportar)
  SELECT 1, idPermiso, 1, 1, 1, 1, 1, 1, 1 FROM permisos;
INSERT INTO usuarios (idUsuario, Usuario, Nombre, SHA1Passwd, idGrupo) VALUES
  (1, 'admin', 'Administrador', '3c62ae16b117e295418955c3b06e9d13e1aa4abb', 1);
