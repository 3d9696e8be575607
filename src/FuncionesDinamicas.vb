Imports tsl5.Utilidades
Imports tsWPF
Imports System.Windows

Public Class FuncionesDinamicas

    ''' <summary>
    ''' Ends the process at once with exit code 0 and ignores every parameter.
    ''' </summary>
    Public Shared Sub Salir(VentanaContenedor As Window, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String)

        Environment.Exit(0)

        End Sub
    Public Shared Function AbrirAp(Tipo As String, VentanaContenedor As dxwInicio, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String) As Object

        ' FindType resolves Tipo, and the type's public parameterless constructor builds the
        ' instance. If either lookup gives Nothing, the next call throws NullReferenceException.
        Dim t As Type = FindType(Tipo)
        Dim ci = t.GetConstructor(New Type() {})

        Dim o = ci.Invoke(New Object() {})

        Comun.AbrirUcCL(o, VentanaContenedor.grupodoc, Nothing, dcfg, dcn, 0, dsc, OtrosParametros, Nothing, True)

        Return o
    End Function
    Public Shared Sub AbrirAplicacion(Tipo As String, VentanaContenedor As dxwInicio, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String)
        Dim IDAPP As String = Tipo
        ' The tab id defaults to the type name. If OtrosParametros contains IDAP, the value that
        ' Rutinas.Ttagi reads with "|" as separator is used instead.
        If OtrosParametros.Contains("IDAP") Then
            IDAPP = Rutinas.Ttagi(OtrosParametros, "IDAP", "|")
        End If

        If Not tsUserControl.ActivaPestaña(Comun.dwi.grupodoc, IDAPP) Then
            Dim t As Type = FindType(Tipo)
            Dim ci = t.GetConstructor(New Type() {})
            Dim o = ci.Invoke(New Object() {})
            ' o is typed Object, so these assignments are late-bound. A type without dcfg, dcn or
            ' dsc throws MissingMemberException at run time.
            o.dcfg = dcfg : o.dcn = dcn : o.dsc = dsc
            Comun.AbrirAP(o, IDAPP, OtrosParametros)
        End If
    End Sub
    Public Shared Function AbrirApL(Tipo As String, VentanaContenedor As dxwInicio, dcfg As tsl5.Datos.DatosConfiguracionCliente, dcn As tsl5.Datos.DatosConexionCliente, dsc As tsl5.Datos.DatosSesionCliente, OtrosParametros As String) As Object

        Dim t As Type = FindType(Tipo)
        Dim ci = t.GetConstructor(New Type() {})
        Dim o = ci.Invoke(New Object() {})
        ' The instance is created as in AbrirAp, but it is hosted through Comun.AbrirUcL with
        ' Comun.Diseño passed as a delegate.
        Comun.AbrirUcL(o, VentanaContenedor.grupodoc, dcfg, dcn, 0, dsc, OtrosParametros, False, Nothing, AddressOf Comun.Diseño)


        Return o
    End Function

End Class
