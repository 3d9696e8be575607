' The context's own member that is not an entity set.
Imports System.Net

Partial Public Class gestioncacoaEntities

    Private Shared _ip As String

    ''' <summary>This machine's address (first IPv4 address of its host name), recorded with the changes it makes.</summary>
    Public ReadOnly Property ip As String
        Get
            If _ip Is Nothing Then
                Dim a = Dns.GetHostAddresses(Dns.GetHostName).FirstOrDefault(Function(x) x.AddressFamily = Sockets.AddressFamily.InterNetwork)
                _ip = If(a Is Nothing, "", a.ToString)
            End If
            Return _ip
        End Get
    End Property

End Class
