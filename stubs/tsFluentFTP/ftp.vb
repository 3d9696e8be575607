' Stand-in for the outside library tsFluentFTP (the maker's wrapper over the public FluentFTP package):
' one-call file operations on the program's FTP server. Remote paths are as the callers give them,
' relative to the FTP user's folder with "/" (e.g. "SALIDA/12.pdf").
Imports FluentFTP

Namespace tsFluentFTP

    ''' <summary>FTP server settings (bdBELTERIA.Utilidades.ConfiguraFTP fills them from the database).</summary>
    Public Class ConfiguracionFTP
        Public Property Servidor As String
        Public Property Puerto As Integer = 21
        Public Property Usuario As String
        Public Property Contrasenna As String
    End Class

    Public Class ftp

        Private Shared Function Conecta(Servidor As ConfiguracionFTP) As FtpClient
            Dim c As New FtpClient(Servidor.Servidor, Servidor.Usuario, Servidor.Contrasenna, Servidor.Puerto)
            c.Connect()
            Return c
        End Function

        ''' <summary>Uploads (overwriting), creating the remote folders.</summary>
        Public Shared Sub EnviaFichero(RutaLocal As String, RutaRemota As String, Servidor As ConfiguracionFTP)
            Using c = Conecta(Servidor)
                If c.UploadFile(RutaLocal, RutaRemota, FtpRemoteExists.Overwrite, True) <> FtpStatus.Success Then Throw New IO.IOException("No se pudo enviar el fichero " & RutaRemota)
            End Using
        End Sub

        ''' <summary>Downloads (overwriting the local file).</summary>
        Public Shared Sub DescargaFichero(RutaLocal As String, RutaRemota As String, Servidor As ConfiguracionFTP, Optional Progreso As Action(Of FtpProgress) = Nothing, Optional Verificacion As FtpVerify = FtpVerify.None)
            Using c = Conecta(Servidor)
                If c.DownloadFile(RutaLocal, RutaRemota, FtpLocalExists.Overwrite, Verificacion, Progreso) <> FtpStatus.Success Then Throw New IO.IOException("No se pudo descargar el fichero " & RutaRemota)
            End Using
        End Sub

        Public Shared Function ExisteFichero(RutaRemota As String, Servidor As ConfiguracionFTP) As Boolean
            Using c = Conecta(Servidor)
                Return c.FileExists(RutaRemota)
            End Using
        End Function

        Public Shared Sub EliminaFichero(RutaRemota As String, Servidor As ConfiguracionFTP)
            Using c = Conecta(Servidor)
                c.DeleteFile(RutaRemota)
            End Using
        End Sub

        Public Shared Sub RenombraFichero(RutaRemotaOrigen As String, RutaRemotaDestino As String, Servidor As ConfiguracionFTP)
            Using c = Conecta(Servidor)
                c.Rename(RutaRemotaOrigen, RutaRemotaDestino)
            End Using
        End Sub

    End Class

End Namespace
