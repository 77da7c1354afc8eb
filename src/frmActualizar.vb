Imports System.Net
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Form that acts both as a client-side updater and as a publishing tool. At load it checks its own
''' version against the server, reads up to three FTP mirrors from the registry and picks a target
''' program from the command line or from executables in the working folder. On Shown it compares
''' the remote and local version numbers and then updates and closes, stays open for publishing, or
''' just closes. The publishing link handlers upload executables and version files to the mirrors.
''' Closing always runs a cleanup, may relaunch the target executable and then exits the
''' application.
''' </summary>
Public Class frmActualizar


    ''' <summary>
    ''' Local build-output folders, used only by the publishing handlers. SubirAplicacion uploads
    ''' the executable from one of these when it exists there, and writes the version file into that
    ''' folder when the folder exists.
    ''' </summary>
    Private Const cRutaDesarrolloPanel As String = "D:\Dropbox\ProyectosVB\DPanel\DPanel\bin\Release\"
    Private Const cRutaDesarrolloActualizador As String = "D:\Dropbox\ProyectosVB\Actualizador\Actualizador\bin\Release\"
    Private Const cRutaDesarrolloMsnBackup As String = "D:\Dropbox\Proyectos\Antiguos\Backup Historiales MSN\DalviRia - Backup de historiales para Jalteto Valnorio\bin\Debug\"
    Private Const cRutaDesarrolloGas As String = "D:\Dropbox\Proyectos\Gas Natural\Certificados Telneza\TelnezaListados\bin\Debug\"
    Private Const cRutaDesarrolloBrivedor As String = "D:\Dropbox\Proyectos\Copias Brivedor\Copiador Brivedor\bin\Debug\"
    Private Const cRutaDesarrolloCopiador As String = "D:\Dropbox\Proyectos\Norravex As Garvenia\Norravex As Garvenia\bin\Debug\"
    Private Const cRutaDesarrolloInformes As String = "D:\Dropbox\Proyectos\Marina Informes\MarinaSoportes\bin\Debug\"
    Private Const cRutaDesarrolloIesWelratro As String = "D:\Dropbox\ProyectosVB\IESip\IESip\bin\Release\"
    Private Const cRutaDesarrolloClienteRemoto As String = "D:\Dropbox\ProyectosVB\RemoteShutdown\bin\"
    Private Const cRutaDesarrolloMTH As String = "D:\Dropbox\ProyectosVB\MTH\MTH\bin\Release\"
    ''' <summary>
    ''' Registry key that holds the "Upload" flag and the per-mirror values "FTPs", "FTPu" and
    ''' "FTPp" followed by the mirror index.
    ''' </summary>
    Private Const cLlaveRegistro As String = "HKEY_CURRENT_USER\Software\PRIVERIO"
    ''' <summary>
    ''' Base download URL. Most programs live in its "DalviRia/" subfolder, which
    ''' Selecciona_Programa or the link handlers append through vUrlAplicacion.
    ''' </summary>
    Private Const cRutaAplicaciones As String = "http://www.updates.example/aplicaciones/"
    ''' <summary>
    ''' Plain-text version string for this updater. It is read at start to refuse running an
    ''' outdated updater, and when publishing the updater to derive the next revision.
    ''' </summary>
    Private Const csFicheroVersionRemotaActualizador As String = "http://www.updates.example/aplicaciones/actualizador.version"
    Private Const cgsCarpetaCDalviRia As String = "C:\DalviRia"
    Private Const cEjecutableActualizador As String = "Actualizador.exe"
    ''' <summary>
    ''' Assembly version of the running updater. It is compared with the remote string in
    ''' Autocheck_Version and shown after txtVersion's text.
    ''' </summary>
    Private ReadOnly cgvVersionActualizador As Version = My.Application.Info.Version
    ''' <summary>
    ''' Per-user local application data folder. Only the "Informes" program keeps its local version
    ''' file here.
    ''' </summary>
    Private ReadOnly vgsLocalAppData As String = (Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)) & "\Dalviria"

    Private vFicheroVersionRemota As String
    ''' <summary>
    ''' Remote integer version. Besides real values it carries sentinels: -10 after a failed or
    ''' non-positive remote read, and -1 in "Desarrollo" mode so no update is triggered there.
    ''' </summary>
    Private vVersionPanelRemoto As Integer = 0
    Private vgsVersionRemota As String
    Private vFicheroVersionLocal As String
    ''' <summary>
    ''' Local integer version taken from the second command-line argument. It is 0 when that
    ''' argument is missing or not an integer.
    ''' </summary>
    Private viVersionLocal As Integer = 0
    Private vgsVersionLocal As String
    ''' <summary>
    ''' Local integer version actually compared with vVersionPanelRemoto. It is set by
    ''' Comprueba_Version, or forced to -1 when the target executable is missing.
    ''' </summary>
    Private vVersionPanelLocal As Integer = 0
    Private vEjecutable As String
    ''' <summary>
    ''' URL prefix used both for the download and for building the remote version-file URL. Cases in
    ''' Selecciona_Programa append "DalviRia/" to it once per run, while the link handlers reassign
    ''' it outright.
    ''' </summary>
    Private vUrlAplicacion As String = cRutaAplicaciones
    ''' <summary>
    ''' Target program name: the first command-line argument, "Desarrollo" in publishing mode, or
    ''' Nothing when none applies. Select Case treats Nothing as the case that detects the program
    ''' from files in the working folder.
    ''' </summary>
    Private vlProgramaActivo As String
    ''' <summary>
    ''' False only for "MTH", which makes Shown skip the fade-in and wait cursor.
    ''' </summary>
    Private vbFormularioVisible As Boolean = True
    ''' <summary>
    ''' Mirror table indexed (field, mirror): field 0 is the server URL prefix, 1 the user, 2 the
    ''' password, and 3 holds "S" or "N" for whether the entry is complete. The upper bound of 2
    ''' gives columns 0 to 2, matching viNumeroEspejosFTP = 3, so both must change together or the
    ''' loops index past the array.
    ''' </summary>
    Private csaFTP(3, 2) As String
    Private viNumeroEspejosFTP As Integer = 3
    ''' <summary>
    ''' Count of mirrors marked "S". It gates "Desarrollo" mode and the upload branches in
    ''' LinkUpdater_LinkClicked.
    ''' </summary>
    Private viNumeroEspejosFuncionando As Integer = 0
    ''' <summary>
    ''' When True, versions are compared as dotted System.Version values instead of plain integers.
    ''' It is set for the remote-client program.
    ''' </summary>
    Private vgbControlVersionNuevo As Boolean = False
    ''' <summary>
    ''' WM_SYSCOMMAND sent with the MOUSE_MOVE value starts a system-driven move of the window,
    ''' letting the user drag the form from its client area.
    ''' </summary>
    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const MOUSE_MOVE As Integer = &HF012

    ''' <summary>
    ''' Native user32 entry points used by MoverForm. The empty bodies are placeholders; the
    ''' attribute routes the calls to the DLL.
    ''' </summary>
    <Runtime.InteropServices.DllImportAttribute("user32.DLL")>
    Private Shared Sub ReleaseCapture()
    End Sub

    <Runtime.InteropServices.DllImportAttribute("user32.DLL")>
    Private Shared Sub SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)
    End Sub

    ''' <summary>
    ''' ReleaseCapture comes first so the control under the mouse gives up capture before Windows
    ''' takes over the drag.
    ''' </summary>
    Private Sub MoverForm()
        ReleaseCapture()
        SendMessage(Handle, WM_SYSCOMMAND, MOUSE_MOVE, 0)

    End Sub

    ''' <summary>
    ''' Left-button drags on the form, txtVersion or chkVersion move the window.
    ''' </summary>
    Private Sub FrmActualizar_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove, txtVersion.MouseMove, chkVersion.MouseMove
        If e.Button = MouseButtons.Left Then
            MoverForm()

        End If
    End Sub

    ''' <summary>
    ''' Uploads one local file to a full FTP URI in binary mode, in 2048-byte chunks, with KeepAlive
    ''' off and a 20-second timeout. Errors are shown in a message box and not rethrown, so callers
    ''' looping over mirrors go on to the next one.
    ''' </summary>
    Private Sub UploadFile(ByVal _FileName As String, ByVal _UploadPath As String, ByVal _FTPUser As String, ByVal _FTPPass As String)

        Dim _FileInfo As New System.IO.FileInfo(_FileName)
        Dim _FileStream As System.IO.FileStream = Nothing

        Try
            Dim _FtpWebRequest As System.Net.FtpWebRequest = CType(System.Net.FtpWebRequest.Create(New System.Uri(_UploadPath)), System.Net.FtpWebRequest)

            _FtpWebRequest.Credentials = New System.Net.NetworkCredential(_FTPUser, _FTPPass)
            _FtpWebRequest.KeepAlive = False
            _FtpWebRequest.Timeout = 20000
            _FtpWebRequest.Method = System.Net.WebRequestMethods.Ftp.UploadFile
            _FtpWebRequest.UseBinary = True
            ' ContentLength comes from the file size, so the file must exist before the request
            ' stream is opened. FileInfo.Length throws if it does not, and that lands in the
            ' Catch.
            _FtpWebRequest.ContentLength = _FileInfo.Length

            Dim intBufferLength As Integer = 2048
            Dim arrbytBuffer(intBufferLength - 1) As Byte
            _FileStream = _FileInfo.OpenRead()

            Dim _Stream As System.IO.Stream = _FtpWebRequest.GetRequestStream()

            ' Read returns 0 only at end of file, so the loop copies the whole file. For example,
            ' a 5000-byte file goes out as 2048, 2048 and then 904 bytes.
            Dim contLenght As Integer = _FileStream.Read(arrbytBuffer, 0, intBufferLength)

            While contLenght <> 0
                _Stream.Write(arrbytBuffer, 0, contLenght)
                contLenght = _FileStream.Read(arrbytBuffer, 0, intBufferLength)

            End While

            ' Closing the request stream finishes sending the file to the server.
            _Stream.Close()
            _Stream.Dispose()
            _FileStream.Close()
            _FileStream.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de 'Upload Sub'", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Only the file stream is closed here; the request stream may still be open when an
            ' error occurs.
            If _FileStream IsNot Nothing Then _FileStream.Close()

        End Try
    End Sub

    ''' <summary>
    ''' Reads the FileVersion string from the executable's version resource and parses it.
    ''' Version.Parse throws if the file has no such string or it is not a dotted number.
    ''' </summary>
    Private Function GetFileVersion(ByVal filename As String) As Version
        Return Version.Parse(FileVersionInfo.GetVersionInfo(filename).FileVersion)
    End Function

    ''' <summary>
    ''' Opacity 0 keeps the form invisible until Shown fades it in. The self-check runs before
    ''' program selection, so an outdated updater closes before touching anything. Either step may
    ''' call Close, which is why Shown starts by checking IsDisposed.
    ''' </summary>
    Private Sub FrmActualizar_Load(sender As Object, e As EventArgs) Handles Me.Load

        Me.Opacity = 0
        Autocheck_Version()
        Selecciona_Programa()

    End Sub

    Private Sub Autocheck_Version()
        Try
            Dim vgsVersionRemotaActualizador As String
            If My.Computer.Network.IsAvailable = False Then
                Close()
            End If
            Using cliente As New System.Net.WebClient
                Dim fstrActualizador As Stream = cliente.OpenRead(csFicheroVersionRemotaActualizador)
                Dim strLectorActualizador As New StreamReader(fstrActualizador)
                vgsVersionRemotaActualizador = strLectorActualizador.ReadToEnd
                fstrActualizador.Close()
                strLectorActualizador.Close()
            End Using
            If Len(vgsVersionRemotaActualizador) > 6 Then
                Dim vgvVersionRemotaActualizador As Version = New Version(vgsVersionRemotaActualizador)
                If vgvVersionRemotaActualizador > cgvVersionActualizador Then
                    MessageBox.Show("La teórica versión remota del actualizador es superior a la actual.", "Actualizador desactualizado", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Close()
                Else
                    txtVersion.Text &= ".v" & cgvVersionActualizador.ToString
                End If
            Else
                Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Error en comprobaciones remotas de versión" & vbCrLf & ex.Message, "Incidencia 'AutoCheck'", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the mirror table from the registry, then chooses the target program and sets
    ''' vEjecutable, vFicheroVersionLocal, vFicheroVersionRemota and vUrlAplicacion for the Shown
    ''' handler.
    ''' </summary>
    Private Sub Selecciona_Programa()
        For i As Integer = 0 To viNumeroEspejosFTP - 1
            ' A missing key or value yields Nothing or "", and Len gives 0 for either, so such a
            ' mirror is marked "N".
            csaFTP(0, i) = CStr(My.Computer.Registry.GetValue(cLlaveRegistro, "FTPs" & i.ToString(), ""))
            csaFTP(1, i) = CStr(My.Computer.Registry.GetValue(cLlaveRegistro, "FTPu" & i.ToString(), ""))
            csaFTP(2, i) = CStr(My.Computer.Registry.GetValue(cLlaveRegistro, "FTPp" & i.ToString(), ""))
            ' A mirror counts as working only when the server text is longer than 5 characters,
            ' the user is not empty and the password is longer than 2 characters.
            If Len(csaFTP(0, i)) > 5 AndAlso Len(csaFTP(1, i)) > 0 AndAlso Len(csaFTP(2, i)) > 2 Then
                csaFTP(3, i) = "S"
                viNumeroEspejosFuncionando += 1
            Else
                csaFTP(3, i) = "N"
            End If

        Next
        If Environment.GetCommandLineArgs.Length > 1 Then
            vlProgramaActivo = Environment.GetCommandLineArgs(1)
            Try
                vgsVersionLocal = IIf(Environment.GetCommandLineArgs.Length > 2, Environment.GetCommandLineArgs(2), "0.0.0.0").ToString
                viVersionLocal = CInt(vgsVersionLocal)
            Catch ex As Exception
                viVersionLocal = 0
            End Try
        Else

            ' With no arguments, publishing mode is chosen only when the registry "Upload" value
            ' is "1" and at least one mirror is complete. Otherwise vlProgramaActivo stays
            ' Nothing.
            If CStr(IIf(My.Computer.Registry.GetValue(cLlaveRegistro, "Upload", Nothing) Is Nothing, "0", My.Computer.Registry.GetValue(cLlaveRegistro, "Upload", ""))) = "1" AndAlso viNumeroEspejosFuncionando > 0 Then
                vlProgramaActivo = "Desarrollo"
            End If
        End If

        Try
            ' Each named case sets the executable to replace, where its local version file lives
            ' and the remote version-file URL. Cases that append "DalviRia/" also change the
            ' download folder used later by Actualizacion.
            Select Case vlProgramaActivo
                Case "Panel"
                    vEjecutable = "PRIVERIO Panel.exe"
                    vFicheroVersionLocal = "panel.v"
                    vFicheroVersionRemota = cRutaAplicaciones & "panel.version"

                Case "IPBuscador"
                    vEjecutable = "Dalviria IES.exe"
                    vUrlAplicacion &= "DalviRia/"
                    vFicheroVersionLocal = cRutaDesarrolloIesWelratro & "ipbuscador.v"
                    vFicheroVersionRemota = vUrlAplicacion & "ipbuscador.version"

                Case "ClienteRemoto"
                    vEjecutable = "DalviriaRemoteClientX.exe"
                    vUrlAplicacion &= "DalviRia/"
                    vFicheroVersionLocal = cRutaDesarrolloClienteRemoto & "clienteremoto.v"
                    vFicheroVersionRemota = vUrlAplicacion & "clienteremoto.version"
                    ' This program is compared by dotted version (see Prepara_Actualizacion)
                    ' rather than by integer.
                    vgbControlVersionNuevo = True

                Case "MTH"
                    ' Hides the fade-in and keeps the local version file in the temp folder.
                    ' Removing a temp "actualizador.v" is best-effort, and errors are ignored.
                    vbFormularioVisible = False
                    vEjecutable = "MTH.exe"
                    vFicheroVersionLocal = Path.GetTempPath & "horse.v"
                    vFicheroVersionRemota = cRutaAplicaciones & "horse.version"
                    Try
                        If File.Exists(Path.GetTempPath & "actualizador.v") Then
                            My.Computer.FileSystem.DeleteFile(Path.GetTempPath & "actualizador.v")
                        End If
                    Catch ex As Exception

                    End Try

                Case "Copiador"
                    ' The target folder must exist before this program is updated; it is created
                    ' if missing.
                    If Not Directory.Exists(cgsCarpetaCDalviRia) Then Directory.CreateDirectory(cgsCarpetaCDalviRia)
                    vEjecutable = "DalviRia Garvenia.exe"
                    vUrlAplicacion &= "DalviRia/"
                    vFicheroVersionLocal = "copiador.v"
                    vFicheroVersionRemota = vUrlAplicacion & "copiador.version"


                Case "CopiaBrivedor"
                    vEjecutable = "Dalviria Copias Brivedor.exe"
                    vUrlAplicacion &= "DalviRia/"
                    vFicheroVersionLocal = "copiabrivedor.v"
                    vFicheroVersionRemota = vUrlAplicacion & "copiabrivedor.version"

                Case "Informes"
                    vEjecutable = "DalviRia Marina.exe"
                    vUrlAplicacion &= "DalviRia/"
                    vFicheroVersionLocal = vgsLocalAppData & "\informes.v"
                    vFicheroVersionRemota = vUrlAplicacion & "informes.version"

                Case "GAS"
                    vEjecutable = "CertificadosGas.exe"
                    vUrlAplicacion &= "DalviRia/"
                    vFicheroVersionLocal = "gaslistados.v"
                    vFicheroVersionRemota = vUrlAplicacion & "gaslistados.version"

                Case "MSN"
                    ' Creates the shared folder and checks again, closing with a message when
                    ' creation did not take effect.
                    If Not Directory.Exists(cgsCarpetaCDalviRia) Then
                        Directory.CreateDirectory(cgsCarpetaCDalviRia)
                        If Not Directory.Exists(cgsCarpetaCDalviRia) Then
                            MessageBox.Show("No se pudo crear la carpeta 'C:\DalviRia'. Pruebe a crearla a mano, y vuelva a intentarlo.")
                            Me.Close()
                        End If
                    End If
                    vUrlAplicacion &= "DalviRia/"
                    vEjecutable = "DalviRia_msn.exe"
                    vFicheroVersionLocal = cgsCarpetaCDalviRia & "\historialesmsn.v"
                    vFicheroVersionRemota = vUrlAplicacion & "historialesmsn.version"

                ' Only downloads extras; there is no version comparison for this mode.
                Case "LoL_Extras"
                    Descarga_LoL_Extras()
                    Close()

                ' Publishing mode. Local 0 and remote -1 mean remote is never greater, so
                ' Prepara_Actualizacion takes the "Upload = 1" path, shows the publishing controls
                ' and enables LinkDescarga. It is then disabled again and relabelled here.
                Case "Desarrollo"
                    vVersionPanelLocal = 0
                    vVersionPanelRemoto = -1
                    Prepara_Actualizacion("", "", "", "")
                    LinkDescarga.Enabled = False
                    LinkDescarga.Text = "Mantenimiento"

                ' No argument and not publishing: the program is detected by which executable sits
                ' in the working folder. If none matches, no target is set.
                Case Nothing
                    If File.Exists("PRIVERIO Panel.exe") OrElse File.Exists("PanelDM.exe") OrElse File.Exists("DPanel.exe") Then
                        vEjecutable = "PRIVERIO Panel.exe"
                        vFicheroVersionLocal = "panel.v"
                        vFicheroVersionRemota = cRutaAplicaciones & "panel.version"

                    ElseIf File.Exists("Dalviria IES.exe") Then
                        vEjecutable = "Dalviria IES.exe"
                        vUrlAplicacion &= "DalviRia/"
                        ' A fixed local version of 1 with no local version file means
                        ' Comprueba_Version falls back to viVersionLocal, so any remote version
                        ' above 1 triggers an update.
                        viVersionLocal = 1
                        vgsVersionLocal = "0.0.0.1"
                        vFicheroVersionRemota = vUrlAplicacion & "ipbuscador.version"


                    ElseIf File.Exists("DalviriaRemoteClientX.exe") Then
                        vEjecutable = "DalviriaRemoteClientX.exe"
                        vUrlAplicacion &= "DalviRia/"
                        viVersionLocal = 1
                        ' The local version is read from the executable's own version resource for
                        ' dotted comparison.
                        vgsVersionLocal = GetFileVersion(vEjecutable).ToString
                        vgbControlVersionNuevo = True
                        vFicheroVersionRemota = vUrlAplicacion & "clienteremoto.version"

                    ElseIf File.Exists("DalviRia Garvenia.exe") Then
                        If Not Directory.Exists(cgsCarpetaCDalviRia) Then Directory.CreateDirectory(cgsCarpetaCDalviRia)
                        vEjecutable = "DalviRia Garvenia.exe"
                        vUrlAplicacion &= "DalviRia/"
                        vFicheroVersionLocal = "copiador.v"
                        vFicheroVersionRemota = vUrlAplicacion & "copiador.version"

                    End If

                ' Unknown program names close the updater without doing anything.
                Case Else
                    Close()

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error seleccionando aplicación o comprobando rutas", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Close()
        End Try

    End Sub

    ''' <summary>
    ''' Outside publishing mode it fades the form in, then always, through Finally, checks versions
    ''' and decides what to do, even if the fade throws. In publishing mode it only fades in,
    ''' pumping messages with DoEvents between steps.
    ''' </summary>
    Private Sub FrmActualizar_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If IsDisposed Then Exit Sub
        If vlProgramaActivo <> "Desarrollo" Then
            Try

                LinkDescarga.Text = "Leyendo datos..."
                If vbFormularioVisible = True Then
                    Me.UseWaitCursor = True
                    ' Opacity rises in 0.1 steps with a 40 ms pause, and Refresh repaints each
                    ' step because the UI thread is blocked by Sleep.
                    For a As Double = 0.1 To 0.9 Step 0.1
                        Me.Opacity = a
                        Me.Refresh()
                        Threading.Thread.Sleep(40)

                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error mostrando formulario (Shown)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Comprueba_Version(vFicheroVersionRemota, vFicheroVersionLocal)


                Prepara_Actualizacion(vEjecutable, vFicheroVersionLocal, vUrlAplicacion, vlProgramaActivo)
            End Try
        Else
            Try
                For a As Double = 0.1 To 0.9 Step 0.1
                    Me.Opacity = a
                    Me.Refresh()

                    Threading.Thread.Sleep(40)
                    Application.DoEvents()

                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error mostrando formulario (Shown). Versión: Desarrollo.", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End If
    End Sub

    Private Sub Comprueba_Version(vlFicheroVersionRemota As String, vlFicheroVersionLocal As String)

        Try
            'Defino vesión remota y la comparo con la local, de modo que si la remota es mayor puedo actualizar.
            Using cliente As New System.Net.WebClient
                Dim fstrPanel As Stream = cliente.OpenRead(vlFicheroVersionRemota)
                Dim strLectorPanel As New StreamReader(fstrPanel)
                vgsVersionRemota = strLectorPanel.ReadToEnd
                vVersionPanelRemoto = CInt(Val(vgsVersionRemota))
                strLectorPanel.Close()
                fstrPanel.Close()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Comprabando Versión Remota", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Try
            If vVersionPanelRemoto > 0 Then

                ' The local integer comes from the command line when it is positive, and the
                ' now-stale local file is deleted. Otherwise it is read from the file, whose whole
                ' content must be an integer. With no file, the command-line value, possibly 0, is
                ' used.
                If File.Exists(vlFicheroVersionLocal) Then
                    If Val(vgsVersionLocal) > 0 Then
                        vVersionPanelLocal = viVersionLocal
                        File.Delete(vlFicheroVersionLocal)
                    Else
                        Dim strMiVersionLocal As StreamReader
                        strMiVersionLocal = File.OpenText(vlFicheroVersionLocal)
                        vVersionPanelLocal = CInt(strMiVersionLocal.ReadToEnd)
                        strMiVersionLocal.Close()
                    End If
                Else
                    vVersionPanelLocal = viVersionLocal
                End If

            Else
                vVersionPanelRemoto = -10
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Comprabando Versión Local", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Decides the outcome from the version state. With "Upload" = "1" and a mirror having user and
    ''' password, the publishing controls are shown and the form stays open. Otherwise a -10 remote
    ''' closes, controls are disabled, and a missing executable sets local to -1 so any positive
    ''' remote wins. For example, remote 15 and local 14 downloads, installs and closes. Equal
    ''' versions close, or enable the manual "Actualizar" link for a publisher.
    ''' </summary>
    Private Sub Prepara_Actualizacion(vlEjecutable As String, vlFicheroVersionLocal As String, vlRutaRemota As String, Optional vlProgramaActivo As String = "")
        Dim vlsPermiteCambiaWs As String
        Dim vlHayFtpOperativos As Boolean = False
        Try

            vlsPermiteCambiaWs = IIf(My.Computer.Registry.GetValue(cLlaveRegistro, "Upload", Nothing) Is Nothing, "0", My.Computer.Registry.GetValue(cLlaveRegistro, "Upload", ""))

            For i As Integer = 0 To viNumeroEspejosFTP - 1
                ' This test differs from Selecciona_Programa's: it needs only user and password
                ' longer than 2 characters and ignores the server text.
                If Len(csaFTP(1, i)) > 2 AndAlso Len(csaFTP(2, i)) > 2 Then
                    vlHayFtpOperativos = True
                End If
            Next
            If vlsPermiteCambiaWs = "1" AndAlso vlHayFtpOperativos <> False Then
                ActivarControles(LinkDescarga.Text)
                If vVersionPanelRemoto = -10 Then MessageBox.Show("Error al comprobar versión en servidor remoto.", "Fallo conectando a servidor", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                If vVersionPanelRemoto = -10 Then
                    MessageBox.Show("Error al comprobar versión en servidor remoto." & vbCr & "Se cerrará el módulo de actualización.", "Fallo en servidor de internet", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Close()
                End If
                DesactivarControles(LinkDescarga.Text)
                If File.Exists(vlEjecutable) = False Then
                    vVersionPanelLocal = -1
                End If
            End If
            If vgbControlVersionNuevo = True Then
                If Len(vgsVersionLocal) < 7 OrElse New Version(vgsVersionRemota) > New Version(vgsVersionLocal) Then
                    Actualizacion(vlRutaRemota, vlEjecutable)
                    Close()
                Else
                    If vlsPermiteCambiaWs = "1" Then
                        ActivarControles("=> &Actualizar <=", True, "Enable")
                    Else
                        Close()
                    End If
                End If

            ElseIf vVersionPanelRemoto > vVersionPanelLocal Then
                Actualizacion(vlRutaRemota, vlEjecutable, vlFicheroVersionLocal)
                Close()
            ElseIf vlsPermiteCambiaWs = "1" Then
                ActivarControles("=> &Actualizar <=", True, "Enable")

            ElseIf vVersionPanelLocal = 77 AndAlso vlProgramaActivo = "Panel" Then

                ActualizacionBeta(vlRutaRemota, vlEjecutable, vlFicheroVersionLocal)
                Close()

            Else
                Close()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Preparando Actualización", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Download first, then move the current executable to the backup name, then rename the
    ''' download into place. A failed download therefore happens before the installed executable is
    ''' touched, and the final rename can only succeed once the old file is out of the way.
    ''' </summary>
    Private Sub Actualizacion(vlRutaRemota As String, vlEjecutable As String, Optional vlFicheroVersionLocal As String = "")

        Try
            DesactivarControles("Actualizando....")
            Descarga_Programa(vlRutaRemota & vlEjecutable)
            Renombra_Backup(vlEjecutable)
            Renombra_Programa(vlEjecutable, vlFicheroVersionLocal)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Iniciando Actualización", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Installs the beta build: the file is fetched from the "beta/" subfolder of the remote path
    ''' but saved under the normal executable name. The local version file is not rewritten.
    ''' </summary>
    Private Sub ActualizacionBeta(vlRutaRemota As String, vlEjecutable As String, vlFicheroVersionLocal As String)

        DesactivarControles("Actualizando....")
        Descarga_Programa(vlRutaRemota & "beta/PanelDM.exe")
        Renombra_Backup(vlEjecutable)
        Try
            ' If the rename fails, the previous executable is restored from the backup and the
            ' form closes.
            Rename("PRIVERIO_DalviRia.tool.descarga.bak", vlEjecutable)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error cambiando nombre .bak (en Actualización a versión Beta)", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Recupera_Backup(vlEjecutable)
            Close()
        End Try

    End Sub

    ''' <summary>
    ''' Shared show/hide routine. vlsAccion becomes LinkDescarga's text, vlEnciendeoApaga shows or
    ''' enables, and vlsActivar = "Enable" forces enabling. With (text, False), links and checkboxes
    ''' are hidden, buttons hidden, other controls disabled and the wait cursor shown. With "Enable"
    ''' added, links and checkboxes stay hidden but are enabled, buttons stay visible and other
    ''' controls stay enabled.
    ''' </summary>
    Private Sub ActivarControles(Optional vlsAccion As String = "Tarea completa", Optional vlEnciendeoApaga As Boolean = True, Optional vlsActivar As String = "No")
        Try
            Me.Cursor = IIf(vlEnciendeoApaga = True, Cursors.Default, Cursors.WaitCursor)
            Me.UseWaitCursor = If(vlEnciendeoApaga = True, False, True)
            ' Only direct children of the form are visited; controls inside containers follow
            ' their container's Enabled state.
            For Each ctrl As Control In Me.Controls
                If ctrl.Name = "LinkDescarga" Then
                    ctrl.Text = vlsAccion
                    ctrl.Enabled = IIf(vlsActivar = "Enable", True, vlEnciendeoApaga)
                ElseIf TypeOf (ctrl) Is LinkLabel OrElse TypeOf (ctrl) Is CheckBox Then
                    ctrl.Visible = vlEnciendeoApaga
                    If vlsActivar = "Enable" Then
                        ctrl.Enabled = True
                    End If

                ElseIf TypeOf (ctrl) Is Button Then
                    ctrl.Visible = IIf(vlsActivar = "Enable", True, vlEnciendeoApaga)
                Else
                    ctrl.Enabled = IIf(vlsActivar = "Enable", True, vlEnciendeoApaga)

                End If

            Next
            ' "Enable" clears the wait cursor even when vlEnciendeoApaga is False.
            If vlsActivar = "Enable" Then
                Me.UseWaitCursor = False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error activando controles", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try


    End Sub

    ''' <summary>
    ''' Same as ActivarControles with everything switched off, keeping only the status text.
    ''' </summary>
    Private Sub DesactivarControles(Optional vlsAccion As String = "Efectuando operaciones...")

        ActivarControles(vlsAccion, False)

    End Sub

    ''' <summary>
    ''' Downloads to a fixed temporary name in the working folder, which Renombra_Programa later
    ''' renames. An empty URL or a download error shows a message and closes the form.
    ''' </summary>
    Private Sub Descarga_Programa(vlDestinoRemoto As String)

        Try
            If vlDestinoRemoto = "" Then
                MessageBox.Show("Falta parámetro: Ruta destino para descargar" & vbCr & "Se cerrará el programa")
                Close()
            Else
                Using cliente As New System.Net.WebClient
                    ' DownloadFile overwrites any leftover file of the same name from an earlier
                    ' run.
                    cliente.DownloadFile(vlDestinoRemoto, "PRIVERIO_DalviRia.tool.descarga.bak")

                End Using
            End If
        Catch ex As Exception
            MessageBox.Show("Error descargando del Servidor de Actualizaciones. (" & ex.Message & ")" & vbCr & "Se cerrará este complemento sin actualizar nada.", "Error en descarga (Cód." & Err.Number.ToString & ")", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Close()
        End Try

    End Sub

    ''' <summary>
    ''' Removes any older backup so the current executable can be renamed to that name. If this
    ''' fails, the update still goes on without a backup.
    ''' </summary>
    Private Sub Renombra_Backup(vlEjecutable As String)
        Try
            If File.Exists("PRIVERIO_DalviRia.tool.anterior.bak") Then
                My.Computer.FileSystem.DeleteFile("PRIVERIO_DalviRia.tool.anterior.bak")
            End If
            If File.Exists(vlEjecutable) Then
                Rename(vlEjecutable, "PRIVERIO_DalviRia.tool.anterior.bak")

            End If
        Catch ex As Exception
            MessageBox.Show("No pudo hacerse backup del ejecutable. Error: " & ex.Message & vbCr & "Se continuará con el resto del proceso.", "Error Renombrando Panel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Puts the downloaded file in place. On failure, usually because the executable is still
    ''' running, it restores the backup and stops before touching the version file.
    ''' </summary>
    Private Sub Renombra_Programa(vlEjecutable As String, vlFicheroVersionLocal As String)
        Try
            Rename("PRIVERIO_DalviRia.tool.descarga.bak", vlEjecutable)
        Catch ex As Exception
            MessageBox.Show("No pudo renombrarse la versión descargada. (" & ErrorToString(Err.Number) & ")" & vbCr & "Comprueba que se ha cerrado el ejecutable del programa principal e inténtalo de nuevo." & vbCr & ex.Message, "Código de error en descarga: " & Err.Number.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Recupera_Backup(vlEjecutable)
            Exit Sub
        End Try

        ' The local version file is rewritten with the remote integer only when it already exists,
        ' so the next run sees equal numbers. For example, after installing remote 15, "15" is
        ' stored and 15 > 15 is False. Write errors are ignored.
        Try
            If File.Exists(vlFicheroVersionLocal) Then
                My.Computer.FileSystem.WriteAllText(vlFicheroVersionLocal, vVersionPanelRemoto.ToString, False)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Renames the backup taken by Renombra_Backup back to the executable name.
    ''' </summary>
    Private Sub Recupera_Backup(vlEjecutable As String)

        Try
            Rename("PRIVERIO_DalviRia.tool.anterior.bak", vlEjecutable)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Recuperando Backup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Runs only when a "..\PRIVERIO" folder exists next to the working folder. It fetches a
    ''' missing alarm.wav, installs or repairs the "Enigma" folder (five files), and creates the
    ''' "Hkm" folder, moving any loose configuration and data into it. If Enigma was just installed
    ''' fresh and Hkm already existed, Hkm is rebuilt. Finally always closes the form.
    ''' </summary>
    Private Sub Descarga_LoL_Extras()
        Try
            ' Set to 1 only when Enigma is installed from scratch in this run; it decides whether
            ' an existing Hkm folder is rebuilt.
            Dim vEstoyActualizandoEnigma As Integer = 0
            If Directory.Exists("..\PRIVERIO") Then
                Using cliente As New System.Net.WebClient
                    If File.Exists("alarm.wav") = False Then
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/alarm.wav", "alarm.wav")
                    End If
                    If Directory.Exists("Enigma") = False Then

                        vEstoyActualizandoEnigma = 1
                        ' Old loose files and registry values are cleared before the new folder
                        ' layout is installed.
                        LimpiarDatosAntiguos()

                        My.Computer.FileSystem.CreateDirectory("Enigma")

                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/cache.dat", "Enigma\cache.dat")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/Enigma Item Changer.exe", "Enigma\Enigma Item Changer.exe")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/Updater.exe", "Enigma\Updater.exe")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/license.txt", "Enigma\license.txt")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/version.txt", "Enigma\version.txt")
                    ElseIf File.Exists("Enigma\version.txt") = False Then

                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/cache.dat", "Enigma\cache.dat")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/Enigma Item Changer.exe", "Enigma\Enigma Item Changer.exe")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/Updater.exe", "Enigma\Updater.exe")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/license.txt", "Enigma\license.txt")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Enigma/version.txt", "Enigma\version.txt")
                    End If
                    If Directory.Exists("Hkm") = False Then
                        ' Loose executables from the old layout are deleted, and an existing
                        ' configuration file and the DATA and profiles folders are moved under Hkm
                        ' instead of being replaced.
                        My.Computer.FileSystem.CreateDirectory("Hkm")
                        If File.Exists("HkM.exe") Then
                            My.Computer.FileSystem.DeleteFile("HkM.exe")
                        End If
                        If File.Exists("GUI_Configurator.exe") Then
                            My.Computer.FileSystem.DeleteFile("GUI_Configurator.exe")
                        End If
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Hkm/HkM.exe", "Hkm\HkM.exe")
                        If File.Exists("HkM.ini") Then
                            My.Computer.FileSystem.MoveFile("HkM.ini", "Hkm\HkM.ini")
                        Else
                            cliente.DownloadFile("http://www.updates.example/aplicaciones/Hkm/HkM.ini", "Hkm\HkM.ini")
                        End If
                        If Directory.Exists("DATA") Then
                            My.Computer.FileSystem.MoveDirectory("DATA", "Hkm\DATA")
                        End If
                        If Directory.Exists("profiles") Then
                            My.Computer.FileSystem.MoveDirectory("profiles", "Hkm\profiles")

                        End If
                    ElseIf vEstoyActualizandoEnigma = 1 Then
                        My.Computer.FileSystem.DeleteDirectory("Hkm", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        My.Computer.FileSystem.CreateDirectory("Hkm")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Hkm/HkM.exe", "Hkm\HkM.exe")
                        cliente.DownloadFile("http://www.updates.example/aplicaciones/Hkm/HkM.ini", "Hkm\HkM.ini")

                    End If

                End Using

            Else
                ' Without the expected parent folder nothing is downloaded; only an explanation is
                ' shown.
                vEjecutable = "PRIVERIO Panel.exe"
                MessageBox.Show("Este programa no está localizado en la carpeta PRIVERIO; si creas una carpeta llamada 'PRIVERIO' dentro de Juegos, Archivos de Programa o Raíz y metes dentro el ejecutable '" & vEjecutable & "' se descargará un buen programa para cambiar los objetos recomendados en League of Legends y un analizador de error para subsanar posibles futuros problemas con las actualizaciones que se integran con esta aplicación.", "No se encuentra C:\Archivos de programa\PRIVERIO", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Descargando Addons y Extras", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Close()
        End Try


    End Sub

    ''' <summary>
    ''' The manual update link always reinstalls the panel executable from the base URL, whatever
    ''' program was selected at load.
    ''' </summary>
    Private Sub LinkDescarga_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkDescarga.LinkClicked
        Try
            vEjecutable = "PRIVERIO Panel.exe"
            vFicheroVersionLocal = "panel.v"
            Actualizacion(cRutaAplicaciones, vEjecutable, vFicheroVersionLocal)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Actualizando PRIVERIO Panel", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Entering the link disables it unless it shows the "=&gt; &amp;Actualizar &lt;=" caption, so
    ''' it is clickable only in the state Prepara_Actualizacion sets for publishers.
    ''' </summary>
    Private Sub LinkDescarga_MouseEnter(sender As Object, e As EventArgs) Handles LinkDescarga.MouseEnter
        If LinkDescarga.Enabled = True AndAlso Not LinkDescarga.Text = "=> &Actualizar <=" Then
            LinkDescarga.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Publishes this updater's own executable. It reads the remote version, bumps the revision by
    ''' one, and uploads either the local build (when the build folder has it and mirrors are
    ''' complete) or the working-folder copy, asking for credentials where they are missing. When
    ''' chkVersion is checked, it also writes and uploads the new version file.
    ''' </summary>
    Private Sub LinkUpdater_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkUpdater.LinkClicked
        Try
            LinkUpdater.LinkColor = Color.DeepSkyBlue

            DesactivarControles("FTP: Subiendo Actualizador...")


            Dim vgiNumeroVersion As Integer = 0
            Dim vgvVersionRemota As Version

            Dim vgsaDatos(2) As String
            Using cliente As New System.Net.WebClient
                Dim fstrActualizador As Stream = cliente.OpenRead(csFicheroVersionRemotaActualizador)
                Dim strLectorActualizador As New StreamReader(fstrActualizador)
                vgvVersionRemota = New Version(strLectorActualizador.ReadToEnd)
                vgiNumeroVersion = vgvVersionRemota.Revision
                fstrActualizador.Close()
                strLectorActualizador.Close()
            End Using

            vgiNumeroVersion += 1
            Dim vgsVersionNueva As String = New Version(vgvVersionRemota.Major, vgvVersionRemota.Minor, vgvVersionRemota.Build, vgiNumeroVersion).ToString
            If IO.File.Exists(cRutaDesarrolloActualizador & cEjecutableActualizador) AndAlso viNumeroEspejosFuncionando > 0 Then

                For i As Integer = 0 To viNumeroEspejosFTP - 1
                    If csaFTP(3, i) = "S" Then
                        UploadFile(cRutaDesarrolloActualizador & cEjecutableActualizador, csaFTP(0, i) & cEjecutableActualizador, csaFTP(1, i), csaFTP(2, i))

                    End If

                Next
                If chkVersion.Checked = True Then
                    My.Computer.FileSystem.WriteAllText(cRutaDesarrolloActualizador & "actualizador.v", vgsVersionNueva, False)

                End If

            ElseIf viNumeroEspejosFuncionando < 1 Then
                ' With no complete mirror, a single server and its credentials are asked for. They
                ' are uploaded to only if the server is longer than 5, the user longer than 1 and
                ' the password longer than 2 characters.
                vgsaDatos(0) = InputBox("Dirección del servidor FTP (acabado en '/')", "Servidor")
                vgsaDatos(1) = InputBox("Usuario servidor " & vgsaDatos(0), "Usuario")
                vgsaDatos(2) = InputBox("Contraseña servidor " & vgsaDatos(0), "Password")

                If Len(vgsaDatos(0)) > 5 AndAlso Len(vgsaDatos(1)) > 1 AndAlso Len(vgsaDatos(2)) > 2 Then
                    UploadFile(cEjecutableActualizador, vgsaDatos(0) & cEjecutableActualizador, vgsaDatos(1), vgsaDatos(2))

                End If

            Else
                For i As Integer = 0 To viNumeroEspejosFTP - 1
                    If csaFTP(3, i) = "S" Then
                        ' Complete mirrors upload directly, while each incomplete one prompts for
                        ' user and password on the spot.
                        UploadFile(cEjecutableActualizador, csaFTP(0, i) & cEjecutableActualizador, csaFTP(1, i), csaFTP(2, i))
                    Else
                        Dim vgsUsuarioTemporal As String
                        Dim vgsPasswordTemporal As String

                        vgsUsuarioTemporal = InputBox("Usuario servidor " & csaFTP(0, i), "Usuario")
                        vgsPasswordTemporal = InputBox("Contraseña servidor " & csaFTP(0, i), "Password")
                        UploadFile(cEjecutableActualizador, csaFTP(0, i) & cEjecutableActualizador, vgsUsuarioTemporal, vgsPasswordTemporal)

                    End If
                Next

            End If
            If chkVersion.Checked = True Then
                ' The version file is written to the working folder and uploaded under the
                ' ".version" name that Autocheck_Version reads.
                My.Computer.FileSystem.WriteAllText("actualizador.v", vgsVersionNueva, False)
                If viNumeroEspejosFuncionando > 0 Then
                    Dim vbFicheroVersionSubidoWebKeeper As Boolean = False
                    For i As Integer = 0 To viNumeroEspejosFTP - 1
                        If csaFTP(3, i) = "S" Then
                            UploadFile("actualizador.v", csaFTP(0, i) & "actualizador.version", csaFTP(1, i), csaFTP(2, i))
                        ElseIf vbFicheroVersionSubidoWebKeeper = False Then
                            If Len(vgsaDatos(0)) > 5 AndAlso Len(vgsaDatos(1)) > 1 AndAlso Len(vgsaDatos(2)) > 2 Then
                                UploadFile("actualizador.v", vgsaDatos(0) & "actualizador.version", vgsaDatos(1), vgsaDatos(2))
                                vbFicheroVersionSubidoWebKeeper = True
                            End If
                        End If

                    Next
                ElseIf Len(vgsaDatos(0)) > 5 AndAlso Len(vgsaDatos(1)) > 1 AndAlso Len(vgsaDatos(2)) > 2 Then
                    UploadFile("actualizador.v", vgsaDatos(0) & "actualizador.version", vgsaDatos(1), vgsaDatos(2))
                End If
                ' Suggests one revision past the uploaded one for the local build; after uploading
                ' revision 23 it shows 24.
                MessageBox.Show("Actualizada correctamente la nueva versión en el servidor." & vbCrLf & "Recuerda cambiar el nº de revisión en la 'Información del" & vbCrLf & "ensamblado' del diseñador de código para esta aplicación." & vbCrLf & vbCrLf & "Teóricamente debe cambiar a 'Versión del ensamblado' *.*.*." & (vgiNumeroVersion + 1).ToString, "Subida Actualización a Versión: " & vgiNumeroVersion.ToString, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            Else
                ' vgiNumeroVersion was already incremented, so subtracting 1 shows the unchanged
                ' remote revision.
                MessageBox.Show("Se ha procedido a actualizar la revisión " & (vgiNumeroVersion - 1).ToString & "." & vbCrLf & "El nº de versión remota permanece igual." & vbCrLf, "Subida versión " & (vgiNumeroVersion - 1).ToString & " (solo el ejecutable).", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

            ActivarControles("Actualizado via FTP", True)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de Subida FTP: Actualizador.exe", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' A link in DeepSkyBlue marks a publish that has been started in this session. The
            ' form closes once both the panel and one of the other programs have been marked;
            ' otherwise it resets this link and the cursor.
            If LinkPanel.LinkColor = Color.DeepSkyBlue AndAlso (LinkGas.LinkColor = Color.DeepSkyBlue OrElse LinkBrivedor.LinkColor = Color.DeepSkyBlue OrElse LinkCopiador.LinkColor = Color.DeepSkyBlue OrElse LinkInformes.LinkColor = Color.DeepSkyBlue) Then
                Close()
            Else
                LinkUpdater.LinkColor = Color.MidnightBlue
                LinkDescarga.Enabled = False
                Me.UseWaitCursor = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each publish handler marks its link DeepSkyBlue, points the shared version and executable
    ''' fields at its program, and calls SubirAplicacion. The link goes back to MidnightBlue only if
    ''' no exception escapes, so a failed publish stays marked.
    ''' </summary>
    Private Sub LinkPanel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkPanel.LinkClicked
        Try
            LinkPanel.LinkColor = Color.DeepSkyBlue
            vEjecutable = "PRIVERIO Panel.exe"
            vFicheroVersionLocal = "panel.v"
            vFicheroVersionRemota = cRutaAplicaciones & "panel.version"
            ' The relative folder is checked in SubirAplicacion: when it is not found from the
            ' working folder but the executable is there, that working-folder copy is overwritten
            ' with the fresh build.
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloPanel, vEjecutable, "..\..\..\DPanel", "", "FTP: Subiendo Panel...")
            LinkPanel.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de Subida Panel PRIVERIO", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LinkCopiador_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkCopiador.LinkClicked
        Try
            LinkCopiador.LinkColor = Color.DeepSkyBlue
            vEjecutable = "DalviRia Garvenia.exe"
            vUrlAplicacion = cRutaAplicaciones & "DalviRia/"
            vFicheroVersionLocal = "copiador.v"
            vFicheroVersionRemota = vUrlAplicacion & "copiador.version"
            ' The remote version-file name must be the local ".v" name plus "ersion", because
            ' SubirAplicacion builds the uploaded name that way: "copiador.v" becomes
            ' "copiador.version".
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloCopiador, vEjecutable, "..\..\..\Norravex As Garvenia", "DalviRia/", "FTP: Subiendo Copiador Gasolinera...")
            LinkCopiador.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de Subida de Copiador (Programa de Backup)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LinkBuscador_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkBuscador.LinkClicked
        Try
            LinkBuscador.LinkColor = Color.DeepSkyBlue
            vEjecutable = "Dalviria IES.exe"
            vUrlAplicacion = cRutaAplicaciones & "DalviRia/"
            vFicheroVersionLocal = "ipbuscador.v"
            vFicheroVersionRemota = vUrlAplicacion & "ipbuscador.version"
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloIesWelratro, vEjecutable, "..\..\..\IESip", "DalviRia/", "FTP: Subiendo Buscador IPs...")
            LinkBuscador.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de Subida de Buscador IP's (IES Welratro)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LinkRemoto_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkRemoto.LinkClicked
        Try
            LinkRemoto.LinkColor = Color.DeepSkyBlue
            vEjecutable = "DalviriaRemoteClientX.exe"
            If IO.File.Exists(cRutaDesarrolloClienteRemoto & vEjecutable) Then
                vgsVersionLocal = GetFileVersion(cRutaDesarrolloClienteRemoto & vEjecutable).ToString
            ElseIf IO.File.Exists(vEjecutable) Then
                vgsVersionLocal = GetFileVersion(vEjecutable).ToString
            Else
                vgsVersionLocal = "0.0.0.0"
            End If

            vUrlAplicacion = cRutaAplicaciones & "DalviRia/"
            vFicheroVersionLocal = "clienteremoto.v"
            vFicheroVersionRemota = vUrlAplicacion & "clienteremoto.version"
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloClienteRemoto, vEjecutable, "..\..\..\RemoteShutdown", "DalviRia/", "FTP: Subiendo Buscador IPs...", vgsVersionLocal)
            LinkRemoto.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error subiendo Cliente de Apagado Remoto (IES Welratro)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub LinkGas_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkGas.LinkClicked

        Try
            LinkGas.LinkColor = Color.DeepSkyBlue
            vEjecutable = "CertificadosGas.exe"
            vUrlAplicacion = cRutaAplicaciones & "DalviRia/"
            vFicheroVersionLocal = "gaslistados.v"
            vFicheroVersionRemota = vUrlAplicacion & "gaslistados.version"
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloGas, vEjecutable, "..\..\..\TelnezaListados", "DalviRia/", "FTP: Subiendo Gas Natural...")
            LinkGas.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Subiendo Certificados-Gas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub LinkBrivedor_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkBrivedor.LinkClicked

        Try
            LinkBrivedor.LinkColor = Color.DeepSkyBlue
            vEjecutable = "Dalviria Copias Brivedor.exe"
            vUrlAplicacion = cRutaAplicaciones & "DalviRia/"
            vFicheroVersionLocal = "copiabrivedor.v"
            vFicheroVersionRemota = vUrlAplicacion & "copiabrivedor.version"
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloBrivedor, vEjecutable, "..\..\..\Copiador Brivedor", "DalviRia/", "FTP: Subiendo Copiador Brivedor...")
            LinkBrivedor.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Subiendo Copiador Brivedor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub LinkInformes_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkInformes.LinkClicked
        Try
            ' Continues only after the OK confirmation. Its local version file is an absolute path
            ' in the per-user folder, and Path.Combine in SubirAplicacion keeps it unchanged.
            If MessageBox.Show("La variable con el número de versión debe estar actualizada en el código del proyecto (es recomendable haber ejecutado también una vez el programa desde Visual Studio antes de subirlo para que actualice el fichero de versión local, por si falla el acceso a la versión remota)." & vbLf & "Pulsa 'Cancelar' en caso de que todavía no se haya cambiado.", "¿Está actualizada la versión en el proyecto?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.OK Then
                LinkInformes.LinkColor = Color.DeepSkyBlue
                vEjecutable = "DalviRia Marina.exe"
                vUrlAplicacion = cRutaAplicaciones & "DalviRia/"
                vFicheroVersionLocal = vgsLocalAppData & "\informes.v"
                vFicheroVersionRemota = vUrlAplicacion & "informes.version"
                SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloInformes, vEjecutable, "..\..\..\Marina Informes", "DalviRia/", "FTP: Subiendo Cambiador Informes...")
                LinkInformes.LinkColor = Color.MidnightBlue
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de Subida de Cambiador de Informes (Programa para Marina Utiles)", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LinkMTH_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkMTH.LinkClicked
        Try
            LinkMTH.LinkColor = Color.DeepSkyBlue
            vEjecutable = "MTH.exe"
            ' Here the local version file is "horse.v" in the working folder, while the client
            ' path in Selecciona_Programa keeps it in the temp folder.
            vFicheroVersionLocal = "horse.v"
            vFicheroVersionRemota = cRutaAplicaciones & "horse.version"
            SubirAplicacion(vFicheroVersionRemota, vFicheroVersionLocal, cRutaDesarrolloMTH, vEjecutable, "..\..\..\MTH", "", "FTP: Subiendo M.T.H....")
            LinkMTH.LinkColor = Color.MidnightBlue

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error de Subida de M.T.H.", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Comprueba_Version first to learn the current remote and local integers, then uploads
    ''' the executable to every mirror index, not only those marked "S". The build-folder copy is
    ''' used with stored credentials; otherwise the working-folder copy is used with credentials
    ''' typed per mirror. When chkVersion is checked, it writes and uploads the new version file to
    ''' every mirror.
    ''' </summary>
    Private Sub SubirAplicacion(vlFicheroVersionRemota As String, vlFicheroVersionLocal As String, vlRutaDesarrollo As String, vlEjecutable As String, vlRutaRelativa As String, Optional vlSubCarpetaFTP As String = "", Optional vlsMensaje As String = "Transfiriendo...", Optional vlsVersionEjecutable As String = "0.0.0.0")
        DesactivarControles(vlsMensaje)

        Comprueba_Version(vlFicheroVersionRemota, vlFicheroVersionLocal)
        Try
            If File.Exists(vlRutaDesarrollo & vlEjecutable) Then

                For i As Integer = 0 To viNumeroEspejosFTP - 1
                    UploadFile(vlRutaDesarrollo & vlEjecutable, csaFTP(0, i) & vlSubCarpetaFTP & vlEjecutable, csaFTP(1, i), csaFTP(2, i))
                    ' A message box follows each upload attempt, so a three-mirror publish asks
                    ' for three confirmations.
                    MessageBox.Show("Se ha ordenado la subida a " & csaFTP(0, i))

                Next
                If Not Directory.Exists(vlRutaRelativa) AndAlso File.Exists(vlEjecutable) Then
                    My.Computer.FileSystem.CopyFile(vlRutaDesarrollo & vlEjecutable, vlEjecutable, True)

                End If

            Else
                For i As Integer = 0 To viNumeroEspejosFTP - 1
                    Dim vgsUsuarioTemporal As String
                    Dim vgsPasswordTemporal As String
                    vgsUsuarioTemporal = InputBox("Introduce el nombre de Usuario en FTP: " & csaFTP(0, i), "Usuario")
                    vgsPasswordTemporal = InputBox("Introduce la clave de acceso para el FTP: " & csaFTP(0, i), "Password")
                    UploadFile(vlEjecutable, csaFTP(0, i) & vlSubCarpetaFTP & vlEjecutable, vgsUsuarioTemporal, vgsPasswordTemporal)

                Next

            End If

            If chkVersion.Checked = True Then
                ' The version file goes into the build folder when that folder exists. A rooted
                ' file name wins in Path.Combine, so an absolute path passes through unchanged.
                vlFicheroVersionLocal = IIf(Directory.Exists(vlRutaDesarrollo), Path.Combine(vlRutaDesarrollo, vlFicheroVersionLocal), vlFicheroVersionLocal).ToString
                If vlsVersionEjecutable = "0.0.0.0" Then
                    ' The next integer is remote+1 when remote is positive, else local+1 when
                    ' local is positive, else 1. For example, remote 14 gives 15, while remote -10
                    ' with local 7 gives 8.
                    vVersionPanelRemoto = CInt(IIf(vVersionPanelRemoto > 0, vVersionPanelRemoto + 1, IIf(vVersionPanelLocal > 0, vVersionPanelLocal + 1, 1)))
                    My.Computer.FileSystem.WriteAllText(vlFicheroVersionLocal, vVersionPanelRemoto.ToString, False)
                Else
                    My.Computer.FileSystem.WriteAllText(vlFicheroVersionLocal, vlsVersionEjecutable, False)
                End If

                For i As Integer = 0 To viNumeroEspejosFTP - 1
                    ' The uploaded name is the local file name plus "ersion", e.g. "panel.v"
                    ' becomes "panel.version" in the chosen subfolder.
                    UploadFile(vlFicheroVersionLocal, csaFTP(0, i) & vlSubCarpetaFTP & System.IO.Path.GetFileName(vlFicheroVersionLocal) & "ersion", csaFTP(1, i), csaFTP(2, i))
                Next

                MessageBox.Show("Actualizada correctamente la nueva versión en el servidor." & vbCrLf & "Recuerda cambiar el nº de revisión en la 'Información del" & vbCrLf & "ensamblado' del diseñador de código para esta aplicación." & vbCrLf & vbCrLf & "Teóricamente debe cambiar a 'Versión del ensamblado' *.*.*." & (vVersionPanelRemoto + 1).ToString, "Subida Actualización a Versión: " & vVersionPanelRemoto.ToString, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

            Else
                MessageBox.Show("Se ha procedido a actualizar la revisión " & vVersionPanelRemoto.ToString & "." & vbCrLf & "El nº de versión remota permanece igual." & vbCrLf & "(Debes actualizar servidor manualmente)" & vbCrLf, "Subida versión " & vVersionPanelRemoto.ToString & " (solo el ejecutable).", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If

            ' Closes when the updater and at least one program have been marked as published in
            ' this session; otherwise the controls come back.
            If LinkUpdater.LinkColor = Color.DeepSkyBlue AndAlso (LinkPanel.LinkColor = Color.DeepSkyBlue OrElse LinkBuscador.LinkColor = Color.DeepSkyBlue OrElse LinkCopiador.LinkColor = Color.DeepSkyBlue OrElse LinkInformes.LinkColor = Color.DeepSkyBlue OrElse LinkGas.LinkColor = Color.DeepSkyBlue OrElse LinkBrivedor.LinkColor = Color.DeepSkyBlue) Then
                Close()
            Else
                ActivarControles("Tarea Completada", True)
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vlEjecutable, "Error Subiendo Aplicación a FTP", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Hidden switch. Yes shows all controls with the current status text. No hides the links and
    ''' checkboxes but, through "Enable", keeps buttons visible and other controls enabled.
    ''' </summary>
    Private Sub TxtSecreto_DoubleClick(sender As Object, e As EventArgs) Handles txtSecreto.DoubleClick
        Try
            If MsgBox("Este actualizable, en caso de no estar en su hogar, ha de usarse en la propia carpeta de generación del ejecutable de las aplicaciones;" & vbCr & "no se pueden subir todos a la vez a menos que todos los ejecutables a subir estén en la misma carpeta desde la que se ejecuta el Actualizador." & vbCr & "¿ Quieres Continuar ?", MsgBoxStyle.YesNo, "¡ Atención !") = MsgBoxResult.Yes Then
                ActivarControles(LinkDescarga.Text)

            Else
                ActivarControles(LinkDescarga.Text, False, "Enable")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Mostrando/Ocultando elementos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Fades out from 0.7 to 0 in eight 40 ms steps. Finally closes even if the fade throws, which
    ''' triggers FormClosed.
    ''' </summary>
    Private Sub BtnSalir_Click(sender As Object, e As EventArgs) Handles btnSalir.Click
        Try

            DesactivarControles("Cerrando...")

            For b As Integer = 7 To 0 Step -1
                Me.Opacity = b / 10
                Threading.Thread.Sleep(40)
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Cerrando Aplicación", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Close()
        End Try
    End Sub

    ''' <summary>
    ''' Swaps the close button image while the pointer is over it.
    ''' </summary>
    Private Sub BtnSalir_MouseEnter(sender As Object, e As EventArgs) Handles btnSalir.MouseEnter
        btnSalir.Image = My.Resources.icocierra32
    End Sub

    Private Sub BtnSalir_Mouseleave(sender As Object, e As EventArgs) Handles btnSalir.MouseLeave
        btnSalir.Image = My.Resources.icocerrar32
    End Sub

    ''' <summary>
    ''' Shifts the button one pixel right and up while pressed; MouseUp shifts it back by the same
    ''' amount, so the two must stay symmetric or the button drifts.
    ''' </summary>
    Private Sub BtnSalir_Mousedown(sender As Object, e As EventArgs) Handles btnSalir.MouseDown
        btnSalir.Location = New Point(btnSalir.Left + 1, btnSalir.Top - 1)
    End Sub

    Private Sub BtnSalir_Mouseup(sender As Object, e As EventArgs) Handles btnSalir.MouseUp
        btnSalir.Location = New Point(btnSalir.Left - 1, btnSalir.Top + 1)
    End Sub

    ''' <summary>
    ''' Every close path runs the cleanup, possibly relaunches the target program, then ends the
    ''' whole application, since this form is its only window.
    ''' </summary>
    Private Sub FrmActualizar_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        LimpiarDatosAntiguos()
        Cerrar()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Relaunches the target executable from the working folder unless mirror 0 or mirror 1 has
    ''' both user and password longer than 2 characters. Only those two mirrors are checked. Launch
    ''' errors are swallowed.
    ''' </summary>
    Private Sub Cerrar()
        Try
            If (Len(csaFTP(1, 0)) > 2 AndAlso Len(csaFTP(2, 0)) > 2) OrElse (Len(csaFTP(1, 1)) > 2 AndAlso Len(csaFTP(2, 1)) > 2) Then
                'No hacemos nada
            ElseIf IO.File.Exists(vEjecutable) Then
                Shell(vEjecutable, AppWinStyle.NormalFocus)
            End If

        Catch ex As Exception
            'si falla, no llamamos al principal. Lo dificil es que de fallo pues se ha comprobado previo a llamar al actualizador.
        End Try

    End Sub

    ''' <summary>
    ''' Deletes obsolete values under the machine-wide registry key and leftover files in the
    ''' working and temp folders. Every step shares one Try with an empty Catch, so the first step
    ''' that throws ends the cleanup silently and later deletions are not attempted.
    ''' </summary>
    Private Sub LimpiarDatosAntiguos()

        Try
            Dim rkFirstUse As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\DalviRia", True)
            ' RegistryKey.DeleteValue throws when the named value does not exist, and OpenSubKey
            ' returns Nothing when the key is missing; either ends the cleanup at this point.
            rkFirstUse.DeleteValue("Ace")
            rkFirstUse.DeleteValue("Prensa1")
            rkFirstUse.DeleteValue("Prensa2")
            rkFirstUse.DeleteValue("Botón Salir")
            rkFirstUse.DeleteValue("ModoBusca")

            If File.Exists("PRIVERIO_DalviRia.Actualizador.bak") Then
                My.Computer.FileSystem.DeleteFile("PRIVERIO_DalviRia.Actualizador.bak")
            End If
            If File.Exists("PRIVERIO Panel.anterior.bak") Then
                My.Computer.FileSystem.DeleteFile("PRIVERIO Panel.anterior.bak")
            End If
            If File.Exists("ActualizadorPRIVERIO.exe") Then
                My.Computer.FileSystem.DeleteFile("ActualizadorPRIVERIO.exe")
            End If
            ' This is the backup name Renombra_Backup creates, so the previous executable's backup
            ' is removed when the form closes after an update.
            If File.Exists("PRIVERIO_DalviRia.tool.anterior.bak") Then
                My.Computer.FileSystem.DeleteFile("PRIVERIO_DalviRia.tool.anterior.bak")

            End If

            If File.Exists(Path.GetTempPath & "ServiceBackUp.tmp") Then
                My.Computer.FileSystem.DeleteFile(Path.GetTempPath & "ServiceBackUp.tmp")
            End If

            If File.Exists("ace_LoLLogAnalyser116.exe") Then

                My.Computer.FileSystem.DeleteFile("ace_LoLLogAnalyser116.exe")

            End If

            If File.Exists("LoLRecommendedItems.exe") Then

                My.Computer.FileSystem.DeleteFile("LoLRecommendedItems.exe")

            End If
            If File.Exists("LoLResourceLibrary.dll") Then

                My.Computer.FileSystem.DeleteFile("LoLResourceLibrary.dll")

            End If
            If File.Exists("Updater.exe") Then

                My.Computer.FileSystem.DeleteFile("Updater.exe")

            End If
            If File.Exists("Ionic.Zlib.dll") Then

                My.Computer.FileSystem.DeleteFile("Ionic.Zlib.dll")

            End If
            If File.Exists("LoLLibrary.dll") Then

                My.Computer.FileSystem.DeleteFile("LoLLibrary.dll")

            End If
            If File.Exists("Champions.xml") Then

                My.Computer.FileSystem.DeleteFile("Champions.xml")

            End If
            If File.Exists("Items.xml") Then

                My.Computer.FileSystem.DeleteFile("Items.xml")

            End If
            If File.Exists("Settings.xml") Then

                My.Computer.FileSystem.DeleteFile("Settings.xml")

            End If
            If File.Exists("Ionic.Zip.dll") Then

                My.Computer.FileSystem.DeleteFile("Ionic.Zip.dll")

            End If

            If File.Exists("murmur.log") Then
                My.Computer.FileSystem.DeleteFile("murmur.log")
            End If

            If File.Exists("maestro-server.log") Then
                My.Computer.FileSystem.DeleteFile("maestro-server.log")
            End If
            ' Removes this tool either as its own folder or as loose files with a Resources folder
            ' in the working folder.
            If Directory.Exists("Yaric") Then
                My.Computer.FileSystem.DeleteDirectory("Yaric\Resources", FileIO.DeleteDirectoryOption.DeleteAllContents)
                My.Computer.FileSystem.DeleteDirectory("Yaric", FileIO.DeleteDirectoryOption.DeleteAllContents)
            ElseIf File.Exists("Yaric.exe") Then
                My.Computer.FileSystem.DeleteDirectory("Resources", FileIO.DeleteDirectoryOption.DeleteAllContents)
                My.Computer.FileSystem.DeleteFile(".\Yaric.exe")
                My.Computer.FileSystem.DeleteFile(".\Yaric.libz")
                My.Computer.FileSystem.DeleteFile(".\PatchGuard.exe")
            End If

            If File.Exists("dypcopiador.exe") Then

                My.Computer.FileSystem.DeleteFile(".\dypcopiador.exe")

            End If

        Catch ex As Exception

        End Try


    End Sub

End Class
