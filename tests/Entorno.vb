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

    Public Sub New(Optional vlConServidor As Boolean = True)
        For Each vlSub In {"app", "srv/aplicaciones/DalviRia", "home", "tmp"}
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

    ' Arranca el Actualizador en la carpeta app y contesta sus ventanas hasta que termina (60 s como mucho).
    ' Cada paso "Título=órdenes de xdotool" contesta la siguiente ventana de ese título; las demás se cierran con Return.
    ' Un paso "form:órdenes" se hace sobre el formulario (%w es su ventana) cuando no hay otra ventana abierta.
    ' Devuelve los títulos de las ventanas que aparecieron, en orden.
    Public Function Ejecutar(vlArgumentos As String, ParamArray vlPasos() As String) As List(Of String)
        Dim vlTitulos As New List(Of String), vlVistas As New HashSet(Of String), vlPendientes As New Queue(Of String)(vlPasos)
        Dim vlReloj = Stopwatch.StartNew(), vlUltimo As Double = 0
        Using vlProceso = Iniciar(Compilado("src", "Actualizador.exe"), vlArgumentos, Carpeta)
            Do Until vlProceso.WaitForExit(300)
                If vlReloj.Elapsed.TotalSeconds > 60 Then
                    vlProceso.Kill(True)
                    Throw New TimeoutException("No terminó por sí solo. Ventanas: " & String.Join(" | ", vlTitulos))
                End If
                Dim vlFormulario As String = Nothing, vlDialogo As Boolean = False
                For Each vlVentana In Xdotool("search --maxdepth 1 --onlyvisible --name .").Split(vbLf, StringSplitOptions.RemoveEmptyEntries)
                    Dim vlNombre = Xdotool("getwindowname " & vlVentana).Trim()
                    If vlNombre = "Actualizador PRIVERIO" Then
                        vlFormulario = vlVentana
                    ElseIf vlNombre <> "" Then
                        vlDialogo = True
                        If vlVistas.Add(vlVentana) Then
                            vlTitulos.Add(vlNombre)
                            Dim vlOrdenes = "key Return"
                            If vlPendientes.Count > 0 AndAlso vlPendientes.Peek().StartsWith(vlNombre & "=") Then vlOrdenes = vlPendientes.Dequeue().Substring(vlNombre.Length + 1)
                            Threading.Thread.Sleep(300)
                            Xdotool("windowfocus --sync " & vlVentana)
                            For Each vlOrden In vlOrdenes.Split("|"c)
                                Xdotool(vlOrden)
                            Next
                            vlUltimo = vlReloj.Elapsed.TotalSeconds
                        End If
                    End If
                Next
                If vlFormulario IsNot Nothing AndAlso Not vlDialogo AndAlso vlPendientes.Count > 0 AndAlso vlPendientes.Peek().StartsWith("form:") AndAlso vlReloj.Elapsed.TotalSeconds - vlUltimo > 1.5 Then
                    For Each vlOrden In vlPendientes.Dequeue().Substring(5).Split("|"c)
                        Xdotool(vlOrden.Replace("%w", vlFormulario))
                    Next
                    vlUltimo = vlReloj.Elapsed.TotalSeconds
                End If
            Loop
        End Using
        Return vlTitulos
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If vServidor IsNot Nothing Then vServidor.Kill()
    End Sub
End Class
