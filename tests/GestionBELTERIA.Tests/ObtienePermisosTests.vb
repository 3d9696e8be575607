Imports Xunit
Imports GestionBELTERIA
Imports bdBELTERIA


''' <summary>
''' Comun.ObtienePermisos on lists already loaded, as Comun.ObtienePlantillas calls it: the user
''' row for the code wins whole over the group row, the group row applies when the user has none,
''' nothing is granted when neither matches, and the first matching row wins.
''' </summary>
Public Class ObtienePermisosTests

    Private Shared Function Permiso(codigo As String) As bdBELTERIA.Seguridad.permisos
        Return New bdBELTERIA.Seguridad.permisos With {.CodigoPermiso = codigo}
    End Function

    Private Shared Function DeUsuario(idUsuario As Integer, codigo As String, consultar As Boolean, eliminar As Boolean) As autorizacionesusuarios
        Return New autorizacionesusuarios With {.idUsuario = idUsuario, .permisos = Permiso(codigo), .PermitirConsultas = consultar, .PermitirEliminaciones = eliminar}
    End Function

    Private Shared Function DeGrupo(idGrupo As Integer, codigo As String, consultar As Boolean, nuevos As Boolean, exportar As Boolean) As autorizacionesgrupos
        Return New autorizacionesgrupos With {.idGrupo = idGrupo, .permisos = Permiso(codigo), .PermitirConsultas = consultar, .PermitirNuevos = nuevos, .PermitirExportar = exportar}
    End Function

    Private ReadOnly ana As New usuarios With {.idUsuario = 7, .Usuario = "ana", .idGrupo = 3}

    <Fact>
    Public Sub SinUsuarioDeAccesoTotalEnLaConfiguracionNingunNombreLoPuedeTodo()
        ' The config has no "UsuarioAccesoTotal": a user with no rows gets nothing, whatever its name.
        For Each nombre In {"Rodrigo", "rodrigo", ""}
            Dim p = Comun.ObtienePermisos(New usuarios With {.idUsuario = 1, .Usuario = nombre}, New List(Of autorizacionesusuarios), New List(Of autorizacionesgrupos), "AP.PERSONAS", 1)
            Assert.False(p.Consultar Or p.Nuevos Or p.Modificar Or p.Eliminar Or p.Impresion Or p.Exportar Or p.Otros)
        Next
    End Sub

    <Fact>
    Public Sub LaFilaDelUsuarioSustituyeEnteraALaDelGrupo()
        Dim usu = New List(Of autorizacionesusuarios) From {DeUsuario(7, "AP.PERSONAS", False, True)}
        Dim gru = New List(Of autorizacionesgrupos) From {DeGrupo(3, "AP.PERSONAS", True, True, True)}
        Dim p = Comun.ObtienePermisos(ana, usu, gru, "AP.PERSONAS", 7)
        Assert.False(p.Consultar)
        Assert.True(p.Eliminar)
        ' Rights the user row leaves off are not taken from the group row.
        Assert.False(p.Nuevos)
        Assert.False(p.Exportar)
    End Sub

    <Fact>
    Public Sub SinFilaDelUsuarioValeLaDeSuGrupo()
        ' A user row for another code or another user, and a row of another group, do not count.
        Dim usu = New List(Of autorizacionesusuarios) From {DeUsuario(7, "AP.ENUMERACIONES", True, True), DeUsuario(8, "AP.PERSONAS", True, True)}
        Dim gru = New List(Of autorizacionesgrupos) From {DeGrupo(4, "AP.PERSONAS", False, False, False), DeGrupo(3, "AP.PERSONAS", True, False, True)}
        Dim p = Comun.ObtienePermisos(ana, usu, gru, "AP.PERSONAS", 7)
        Assert.True(p.Consultar)
        Assert.False(p.Nuevos)
        Assert.True(p.Exportar)
        Assert.False(p.Eliminar)
    End Sub

    <Fact>
    Public Sub SinFilasQueCoincidanNoConcedeNada()
        Dim usu = New List(Of autorizacionesusuarios) From {DeUsuario(7, "AP.ENUMERACIONES", True, True)}
        Dim gru = New List(Of autorizacionesgrupos) From {DeGrupo(3, "AP.ADMINISTRADORES", True, True, True)}
        Dim p = Comun.ObtienePermisos(ana, usu, gru, "AP.PERSONAS", 7)
        Assert.False(p.Consultar Or p.Nuevos Or p.Modificar Or p.Eliminar Or p.Impresion Or p.Exportar Or p.Otros)
    End Sub

    <Fact>
    Public Sub ConVariasFilasGanaLaPrimera()
        Dim usu = New List(Of autorizacionesusuarios) From {DeUsuario(7, "AP.PERSONAS", True, False), DeUsuario(7, "AP.PERSONAS", False, True)}
        Dim p = Comun.ObtienePermisos(ana, usu, New List(Of autorizacionesgrupos), "AP.PERSONAS", 7)
        Assert.True(p.Consultar)
        Assert.False(p.Eliminar)
        Dim gru = New List(Of autorizacionesgrupos) From {DeGrupo(3, "AP.PERSONAS", False, True, False), DeGrupo(3, "AP.PERSONAS", True, False, True)}
        Dim q = Comun.ObtienePermisos(ana, New List(Of autorizacionesusuarios), gru, "AP.PERSONAS", 7)
        Assert.False(q.Consultar)
        Assert.True(q.Nuevos)
    End Sub

End Class
