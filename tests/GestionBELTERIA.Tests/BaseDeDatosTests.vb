Imports Xunit
Imports MySqlConnector

''' <summary>
''' The schema db/gestioncacoa.sql that .ci/run loads into its own MariaDB (connection string in
''' GESTIONCACOA_BD): the views the register lists filter with ";id;" as the screens write it, the
''' given SQL that drops a login, and the exit register's FechaValidacion that its validators' dates set.
''' Each test works inside a transaction that is rolled back.
''' </summary>
Public Class BaseDeDatosTests
    Implements IDisposable

    Private ReadOnly cn As New MySqlConnection(Environment.GetEnvironmentVariable("GESTIONCACOA_BD"))
    Private ReadOnly tr As MySqlTransaction

    Public Sub New()
        cn.Open()
        tr = cn.BeginTransaction
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        tr.Rollback()
        cn.Dispose()
    End Sub

    ''' <summary>Runs SQL with {0}, {1}... as parameters, as ObjectContext.ExecuteStoreCommand does; returns the first value.</summary>
    Private Function Sql(texto As String, ParamArray valores() As Object) As Object
        Using c As New MySqlCommand(String.Format(texto, Enumerable.Range(0, valores.Length).Select(Function(i) CObj("@p" & i)).ToArray), cn, tr)
            For i = 0 To valores.Length - 1
                c.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Return c.ExecuteScalar
        End Using
    End Function

    Private Function Nuevo(texto As String, ParamArray valores() As Object) As Integer
        Return CInt(Sql(texto & "; SELECT LAST_INSERT_ID()", valores))
    End Function

    Private Function Persona(nombre As String) As Integer
        Return Nuevo("INSERT INTO personas (Nombre, FechaAlta) VALUES ({0}, NOW())", nombre)
    End Function

    <Fact>
    Public Sub MiosYValidadorEncuentranLaPersonaEnteraDelRegistro()
        Dim organo = Nuevo("INSERT INTO organos (Nombre) VALUES ('Órgano')")
        Dim ana = Persona("Ana"), luis = Persona("Luis")
        ' Ids that differ only by a leading digit: ";1x;" must not find ";11x;".
        Sql("UPDATE personas SET idPersona = {0} WHERE idPersona = {1}", luis + 100, luis)
        luis += 100
        Dim re = Nuevo("INSERT INTO registroentrada (idOrgano, FechaEntrada, FechaDocumento, PosicionSello) VALUES ({0}, NOW(), NOW(), 3)", organo)
        Sql("INSERT INTO destinatariosregent (idRegistroEntrada, idPersona) VALUES ({0}, {1})", re, luis)
        Dim rs = Nuevo("INSERT INTO registrosalida (idOrgano, FechaCreacion, FechaDocumento, PosicionSello) VALUES ({0}, NOW(), NOW(), 2)", organo)
        Dim firmante = Nuevo("INSERT INTO firmantesregistro (idPersona) VALUES ({0})", luis)
        Sql("INSERT INTO validadoresregistrosalida (idRegistroSalida, idFirmante) VALUES ({0}, {1})", rs, firmante)

        ' ucRegistrosEntrada ("Míos") and ucRegistrosSalida (validator) search ";" & idPersona & ";".
        Dim mios = "SELECT COUNT(*) FROM v_registroentradaextendido WHERE idRegistroEntrada = {0} AND Destinatarios LIKE CONCAT('%', {1}, '%')"
        Assert.Equal(1L, Sql(mios, re, ";" & luis & ";"))
        Assert.Equal(0L, Sql(mios, re, ";" & ana & ";"))
        Dim validador = "SELECT COUNT(*) FROM v_registrosalidaextendido WHERE idRegistroSalida = {0} AND Remitentes LIKE CONCAT('%', {1}, '%')"
        Assert.Equal(1L, Sql(validador, rs, ";" & luis & ";"))
        Assert.Equal(0L, Sql(validador, rs, ";" & ana & ";"))
        ' The signer's name is the person's, as the stamp prints it.
        Assert.Equal("Luis", Sql("SELECT ApellidosNombre FROM firmantesregistro WHERE idFirmante = {0}", firmante))
    End Sub

    <Fact>
    Public Sub QuitarElAccesoDeUnaPersonaBorraSuUsuario()
        Dim usuario = Nuevo("INSERT INTO usuarios (Usuario) VALUES ('ana')")
        Dim ana = Persona("Ana")
        Sql("UPDATE personas SET idUsuario = {0} WHERE idPersona = {1}", usuario, ana)
        ' The statement ucPersona runs, with the table name as it writes it.
        Sql("DELETE FROM Usuarios WHERE idUsuario={0}", usuario)
        Assert.Equal(0L, Sql("SELECT COUNT(*) FROM usuarios WHERE idUsuario = {0}", usuario))
        Assert.Equal(DBNull.Value, Sql("SELECT idUsuario FROM personas WHERE idPersona = {0}", ana))
    End Sub

    <Fact>
    Public Sub UnRegistroDeSalidaConDosValidadoresQuedaPendienteHastaQueValidanAmbos()
        Dim rs = Nuevo("INSERT INTO registrosalida (idOrgano, FechaCreacion, FechaDocumento, PosicionSello) VALUES ({0}, NOW(), NOW(), 2)", Nuevo("INSERT INTO organos (Nombre) VALUES ('Órgano')"))
        Dim validador = "INSERT INTO validadoresregistrosalida (idRegistroSalida, idFirmante) VALUES ({0}, {1})"
        Dim firmante = "INSERT INTO firmantesregistro (idPersona) VALUES ({0})"
        Dim ana = Nuevo(validador, rs, Nuevo(firmante, Persona("Ana"))), luis = Nuevo(validador, rs, Nuevo(firmante, Persona("Luis")))
        ' The filter of ucRegistrosSalida's pending list, and what its VALIDAR writes for each validator.
        Dim pendiente = "SELECT COUNT(*) FROM v_registrosalidaextendido WHERE idRegistroSalida = {0} AND FechaValidacion IS NULL"
        Assert.Equal(1L, Sql(pendiente, rs))
        Sql("UPDATE validadoresregistrosalida SET FechaValidacion = NOW() WHERE idValidador = {0}", ana)
        Assert.Equal(1L, Sql(pendiente, rs))
        Sql("UPDATE validadoresregistrosalida SET FechaValidacion = NOW() WHERE idValidador = {0}", luis)
        Assert.Equal(0L, Sql(pendiente, rs))
    End Sub

End Class
