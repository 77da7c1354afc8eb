' Pantalla virtual (Xvfb) que comparten las pruebas; van una tras otra porque el teclado es uno.
Public Class Pantalla
    Implements IDisposable

    Public Const Nombre As String = ":87"
    Private ReadOnly vXvfb As Process = Process.Start("Xvfb", Nombre & " -noreset -screen 0 1024x768x24")

    Public Sub New()
        Threading.Thread.Sleep(1500)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        vXvfb.Kill()
    End Sub
End Class

<CollectionDefinition("Mono")>
Public Class ColeccionMono
    Implements ICollectionFixture(Of Pantalla)
End Class

' Una carpeta por prueba: app (la carpeta del programa), srv (la del servidor sustituto), home, registro y tmp.
Public Class Escenario
    Implements IDisposable

    Private Shared ReadOnly vBase As New DirectoryInfo(AppContext.BaseDirectory.TrimEnd("/"c))
    Private Shared ReadOnly vRepo As String = vBase.Parent.Parent.Parent.Parent.FullName
    Public Shared ReadOnly Simulado As String = Compilado("stubs/ProgramaSimulado", "ProgramaSimulado.exe")
    Public ReadOnly Raiz As String = Directory.CreateTempSubdirectory("actualizador").FullName
    Public ReadOnly Carpeta As String = Ruta("app")
    Private ReadOnly vPuerto As Integer = PuertoLibre()
    Private ReadOnly vServidor As Process
    Private ReadOnly vPuertoFtp As Integer = PuertoLibre()
    Private vFtp As Process

    Public Sub New(Optional vlConServidor As Boolean = True)
        For Each vlSub In {"app", "srv/aplicaciones/DalviRia", "home/.local/share", "tmp"}
            Directory.CreateDirectory(Ruta(vlSub))
        Next
        If vlConServidor Then
            vServidor = Iniciar(Compilado("stubs/ServidorActualizaciones", "ServidorActualizaciones.exe"), vPuerto & " " & Ruta("srv"), Raiz)
            vServidor.StandardOutput.ReadLine()
        End If
    End Sub

    Private Shared Function Compilado(vlProyecto As String, vlExe As String) As String
        Return Path.Combine(vRepo, vlProyecto, "bin", vBase.Parent.Name, "net48", vlExe)
    End Function

    Private Shared Function PuertoLibre() As Integer
        Dim vlEscucha As New TcpListener(IPAddress.Loopback, 0)
        vlEscucha.Start()
        PuertoLibre = CType(vlEscucha.LocalEndpoint, IPEndPoint).Port
        vlEscucha.Stop()
    End Function

    Public Function Ruta(vlRelativa As String) As String
        Return Path.Combine(Raiz, vlRelativa)
    End Function

    ' Pone en la carpeta (relativa a Raiz) un fichero con el texto dado, o una copia del programa simulado si es Nothing.
    Public Sub Fichero(vlRelativa As String, Optional vlTexto As String = Nothing)
        Directory.CreateDirectory(Path.GetDirectoryName(Ruta(vlRelativa)))
        If vlTexto Is Nothing Then File.Copy(Simulado, Ruta(vlRelativa), True) Else File.WriteAllText(Ruta(vlRelativa), vlTexto)
    End Sub

    Public Function Texto(vlRelativa As String) As String
        Return If(File.Exists(Ruta(vlRelativa)), File.ReadAllText(Ruta(vlRelativa)).TrimStart(ChrW(&HFEFF)), Nothing)
    End Function

    ' Lo que el programa simulado dejó al arrancar (lo espera 10 s como mucho).
    Public Function Arranques() As String
        For vlIntento = 1 To 50
            If File.Exists(Ruta("app/arranques.txt")) Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Return Texto("app/arranques.txt")
    End Function

    ' Valores de registro de Mono: carpeta "home/.mono/registry/CurrentUser/software/priverio" o "registro/LocalMachine/...".
    Public Sub Registro(vlCarpeta As String, ParamArray vlPares() As String)
        Dim vlXml = vlPares.Select(Function(p) New XElement("value", New XAttribute("name", p.Split("="c)(0)), New XAttribute("type", "string"), p.Split("="c)(1)))
        Directory.CreateDirectory(Ruta(vlCarpeta))
        Call New XElement("values", vlXml).Save(Path.Combine(Ruta(vlCarpeta), "values.xml"))
    End Sub

    Private Function Iniciar(vlExe As String, vlArgumentos As String, vlCarpeta As String) As Process
        Dim vlInicio As New ProcessStartInfo("mono", """" & vlExe & """ " & vlArgumentos) With {.WorkingDirectory = vlCarpeta, .RedirectStandardOutput = True, .RedirectStandardError = True}
        vlInicio.Environment("HOME") = Ruta("home")
        vlInicio.Environment("TMPDIR") = Ruta("tmp")
        vlInicio.Environment("MONO_REGISTRY_PATH") = Ruta("registro")
        vlInicio.Environment("DISPLAY") = Pantalla.Nombre
        vlInicio.Environment("http_proxy") = "http://127.0.0.1:" & vPuerto
        vlInicio.Environment("no_proxy") = "127.0.0.1,localhost"
        Return Process.Start(vlInicio)
    End Function

    Private Shared Function Xdotool(vlArgumentos As String) As String
        Dim vlInicio As New ProcessStartInfo("xdotool", vlArgumentos) With {.RedirectStandardOutput = True, .RedirectStandardError = True}
        vlInicio.Environment("DISPLAY") = Pantalla.Nombre
        Using vlProceso = Process.Start(vlInicio)
            Xdotool = vlProceso.StandardOutput.ReadToEnd()
            vlProceso.WaitForExit()
        End Using
    End Function

    ' Las ventanas de primer nivel que se ven, con nombre o sin él (también la raíz).
    Private Shared Function Ventanas() As String()
        Return Xdotool("search --maxdepth 1 --onlyvisible --name """"").Split(vbLf, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private Shared Sub Ordenes(vlOrdenes As String)
        For Each vlOrden In vlOrdenes.Split("|"c)
            Threading.Thread.Sleep(200)
            Xdotool(vlOrden)
        Next
    End Sub

    ' Arranca el Actualizador en la carpeta app y contesta sus ventanas hasta que termina (60 s como mucho).
    ' Cada paso "Título=órdenes de xdotool" contesta la siguiente ventana de ese título; las demás se cierran con Return.
    ' Un paso "@Texto=órdenes" las hace con el ratón sobre el control cuyo texto empieza así cuando no hay otra ventana abierta;
    ' "?Texto" anota si ese control se ve ("visible" u "oculto"); "@fin" termina el programa. Devuelve los títulos de las ventanas que aparecieron, en orden.
    Public Function Ejecutar(vlArgumentos As String, ParamArray vlPasos() As String) As List(Of String)
        Dim vlTitulos As New List(Of String), vlVistas As New HashSet(Of String), vlPendientes As New Queue(Of String)(vlPasos)
        Dim vlReloj = Stopwatch.StartNew(), vlUltimo As Double = 0, vlPrevias = Ventanas()
        Using vlProceso = Iniciar(Compilado("src", "Actualizador.exe"), vlArgumentos, Carpeta)
            Do Until vlProceso.WaitForExit(300)
                If vlReloj.Elapsed.TotalSeconds > 60 Then
                    vlProceso.Kill(True)
                    Throw New TimeoutException("No terminó por sí solo. Ventanas: " & String.Join(" | ", vlTitulos))
                End If
                Dim vlDialogo As Boolean = False
                For Each vlVentana In Ventanas().Except(vlPrevias)
                    Dim vlNombre = Xdotool("getwindowname " & vlVentana).Trim()
                    If vlNombre <> "Actualizador PRIVERIO" Then
                        vlDialogo = True
                        If vlVistas.Add(vlVentana) Then
                            vlTitulos.Add(vlNombre)
                            Dim vlOrdenes = "key Return"
                            If vlPendientes.Count > 0 AndAlso vlPendientes.Peek().StartsWith(vlNombre & "=") Then vlOrdenes = vlPendientes.Dequeue().Substring(vlNombre.Length + 1)
                            Threading.Thread.Sleep(300)
                            Xdotool("windowfocus --sync " & vlVentana)
                            Ordenes(vlOrdenes)
                            vlUltimo = vlReloj.Elapsed.TotalSeconds
                        End If
                    End If
                Next
                If Not vlDialogo AndAlso vlPendientes.Count > 0 AndAlso "@?".Contains(vlPendientes.Peek()(0)) AndAlso vlReloj.Elapsed.TotalSeconds - vlUltimo > 1.5 Then
                    Dim vlPaso = vlPendientes.Peek(), vlIgual = vlPaso.LastIndexOf("="c)
                    Dim vlControl = Xdotool("search --onlyvisible --name ""^" & Regex.Escape(If(vlIgual > 0, vlPaso.Substring(1, vlIgual - 1), vlPaso.Substring(1))) & """").Split(vbLf)(0)
                    If vlPaso = "@fin" Then
                        vlPendientes.Dequeue()
                        vlProceso.Kill()
                    ElseIf vlPaso.StartsWith("?") Then
                        vlTitulos.Add(If(vlControl <> "", "visible", "oculto"))
                        vlPendientes.Dequeue()
                    ElseIf vlControl <> "" Then
                        vlPendientes.Dequeue()
                        Xdotool("mousemove --window " & vlControl & " 10 7")
                        Ordenes(vlPaso.Substring(vlIgual + 1))
                        vlUltimo = vlReloj.Elapsed.TotalSeconds
                    End If
                End If
            Loop
        End Using
        Assert.Empty(vlPendientes)
        Return vlTitulos
    End Function

    ' Modo mantenimiento: Upload = 1 y, con vlEspejos, tres espejos FTP (pyftpdlib) en ftp/m0..m2 con usuario "usuario" y
    ' clave "clave"; el registro da al tercero vlClave2. Informes sube su versión a DalviRia/share/Dalviria: bajo Mono
    ' el nombre de su fichero local es "share\Dalviria\informes.v" y la URI cambia las "\" por "/".
    Public Sub Mantenimiento(vlEspejos As Boolean, Optional vlClave2 As String = "clave")
        Dim vlAjustes As New List(Of String) From {"Upload=1"}
        For vlEspejo = 0 To 2
            Directory.CreateDirectory(Ruta($"ftp/m{vlEspejo}/DalviRia/share/Dalviria"))
            If vlEspejos Then vlAjustes.AddRange({$"FTPs{vlEspejo}={Ftp}m{vlEspejo}/", $"FTPu{vlEspejo}=usuario", $"FTPp{vlEspejo}=" & If(vlEspejo = 2, vlClave2, "clave")})
        Next
        Registro("home/.mono/registry/CurrentUser/software/priverio", vlAjustes.ToArray())
        vFtp = Process.Start(New ProcessStartInfo("/usr/bin/python3", $"-m pyftpdlib -i 127.0.0.1 -p {vPuertoFtp} -w -d {Ruta("ftp")} -u usuario -P clave") With {.RedirectStandardError = True})
        vFtp.BeginErrorReadLine()
        Threading.Thread.Sleep(1500)
    End Sub

    Public ReadOnly Property Ftp As String
        Get
            Return $"ftp://127.0.0.1:{vPuertoFtp}/"
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If vFtp IsNot Nothing Then vFtp.Kill()
        If vServidor IsNot Nothing Then vServidor.Kill()
    End Sub
End Class
