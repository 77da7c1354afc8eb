' Sustituto (stub) del servidor de actualizaciones http://www.updates.example/aplicaciones/, que aquí no
' existe. Sirve por GET los ficheros de una carpeta según la ruta pedida (404 si falta). El Actualizador
' llega a él a través de http_proxy. Uso: mono ServidorActualizaciones.exe <puerto> <carpeta>

Module Servidor

    Sub Main(args As String())
        Dim vlCarpeta As String = Path.GetFullPath(args(1))
        Dim vlEscucha As New HttpListener()
        vlEscucha.Prefixes.Add("http://*:" & args(0) & "/")
        vlEscucha.Start()
        Console.WriteLine("Sirviendo " & vlCarpeta & " en el puerto " & args(0))
        Do
            Dim vlContexto As HttpListenerContext = vlEscucha.GetContext()
            Dim vlFichero As String = Path.Combine(vlCarpeta, Uri.UnescapeDataString(vlContexto.Request.Url.AbsolutePath).TrimStart("/"c))
            Try
                If vlContexto.Request.HttpMethod = "GET" AndAlso File.Exists(vlFichero) Then
                    Dim vlDatos As Byte() = File.ReadAllBytes(vlFichero)
                    vlContexto.Response.ContentLength64 = vlDatos.Length
                    vlContexto.Response.OutputStream.Write(vlDatos, 0, vlDatos.Length)
                Else
                    vlContexto.Response.StatusCode = 404
                End If
                vlContexto.Response.Close()
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        Loop
    End Sub

End Module
