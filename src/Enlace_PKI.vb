Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates

Imports System.Object
Imports System.Linq
Imports System.Text
Imports PKICOAS
Imports PKICOAS.TSException
Imports System.Security

Public Class Enlace_PKI
    Public Shared Sub aServidor()
        Dim arrRef As Byte() = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

        PKI_SOLDEREL.Conectar(arrRef, PKI_SOLDEREL.LocalizacionEnum.Servidor_PKI, Nothing)
    End Sub

    Friend Shared Sub GuardaCertificado(bd As bdBELTERIA.gestioncacoaEntities, ra As bdBELTERIA.personas, ip As String)
        Try
            Dim op As New Microsoft.Win32.OpenFileDialog

            op.CheckPathExists = True
            op.Filter = "Certificados |*.pfx;*.p12"
            Dim b As Byte()
            ' ShowDialog returns a nullable Boolean, and a cancelled dialog gives False or
            ' Nothing, so the import stops without any message.
            If op.ShowDialog Then
                b = File.ReadAllBytes(op.FileName)
                Dim dx As New dxwContrasenna
                If dx.ShowDialog Then
                    'Aquí la contraseña
                    Dim Contrasenna As String = If(dx.pbeContrasenna.EditValue Is Nothing, "", dx.pbeContrasenna.EditValue.ToString)

                    ' Exportable is needed because CambiaKeyContainerName and the later Export
                    ' both read the private key. A wrong password throws here and is shown by the
                    ' outer handler.
                    Dim cer As New X509Certificate2(b, Contrasenna, X509KeyStorageFlags.Exportable)
                    CambiaKeyContainerName(cer)

                    If cer.NotAfter < Now Then
                        Throw New Exception("El certificado está caducado")
                    End If
                    ' The new PFX password is a SHA-256 hash of the formatted expiry date, the
                    ' thumbprint and a fixed suffix. It depends only on values that are also
                    ' stored in the row below.
                    Dim NuevoPassword = PKI_SOLDEREL.CalcularHashSHA256(Encoding.UTF8.GetBytes(cer.NotAfter.ToString("yyyy-MM-dd hh:mm:ss") & cer.Thumbprint & "-JALBEREN"))
                    ' The certificate is re-exported with its key, now in the new container, under
                    ' the derived password. The user's typed password is not kept.
                    Dim c = cer.Export(X509ContentType.Pfx, NuevoPassword)
                    Try
                        Dim nuevoCertificado As New bdBELTERIA.certificados
                        With nuevoCertificado
                            .Apellidos = ra.Apellidos
                            .Nombre = ra.Nombre
                            .Codigo = "PFX-" & ra.DocumentoIdentidad
                            .Contenedor_Claves = c
                            .DNI = ra.DocumentoIdentidad
                            .CERT_ID = cer.Thumbprint
                            .Fecha_Caducidad = cer.NotAfter
                            .Fecha_Creacion = Now
                            .Fecha_Validez = cer.NotBefore
                            .Ip_Expendedor = bd.ip
                            .Login_Expendedor = bdBELTERIA.Utilidades.Usuario
                            .Numero_Personal = ra.DocumentoIdentidad
                            .Tipo = "PFX"
                            .Tipo_Contenido = ""
                            ' This keeps the first comma-separated part that starts with CN=,
                            ' prefix included: "CN=Usuario Prueba, O=Colegio" gives "CN=Usuario
                            ' Prueba". If there is no CN part, First throws.
                            .Titulo = cer.Subject.Split(",").First(Function(x) x.Trim.StartsWith("CN=")).Trim
                            .Observaciones = cer.Subject
                            .idPersona = ra.idPersona

                        End With
                        bd.certificados.AddObject(nuevoCertificado)
                        bd.SaveChanges()
                    Catch ex As Exception
                        ' Errors that match PROCESO_CANCELADO as a regular expression are dropped
                        ' silently. Any other error is rewrapped with the same text for the outer
                        ' message box.
                        If TSException.Es(ex, "PROCESO_CANCELADO.*", TSException.ModoBusquedaEnum.ExpresionRegular) Then

                        Else
                            Throw New Exception(ex.Message, ex)
                        End If
                    End Try
                End If 'showdialog contraseña
            End If 'showdialog
        Catch ex As Exception
            DevExpress.Xpf.Core.DXMessageBox.Show(ex.Message, "Error Generando Nuevo Certificado")
        End Try

    End Sub

    ''' <summary>
    ''' The RSA private key is copied into a fresh CSP container whose name uses a new GUID, so each
    ''' call gets a distinct container.
    ''' </summary>
    Public Shared Sub CambiaKeyContainerName(ByRef Certificado As X509Certificate2)

        Dim cspParameters = New System.Security.Cryptography.CspParameters()
        ' DirectCast throws for keys not backed by RSACryptoServiceProvider. With no private key
        ' it yields Nothing, and ExportParameters then fails.
        Dim key = DirectCast(Certificado.PrivateKey, System.Security.Cryptography.RSACryptoServiceProvider)
        cspParameters.KeyContainerName = "JALBEREN-" & Guid.NewGuid.ToString


        Dim nuevoProveedor = New System.Security.Cryptography.RSACryptoServiceProvider(cspParameters)
        nuevoProveedor.ImportParameters(key.ExportParameters(True))
        Certificado.PrivateKey = nuevoProveedor
    End Sub
End Class
