''' <summary>
''' Test stand-in for the main window that Comun.vb names: the tab group and docking manager that
''' the real dxwInicio holds, untyped, so that Mono can set up Comun without WPF.
''' </summary>
Public Class dxwInicio
    Public grupodoc As Object
    Public dm As Object
End Class
