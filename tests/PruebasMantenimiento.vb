' Modo mantenimiento: subir cada programa y el propio actualizador a los espejos FTP.
<Collection("Mono")>
Public Class PruebasMantenimiento

    ''' <summary>
    ''' Each step answers the next dialog with that title by typing the value and pressing Return.
    ''' Ejecutar consumes them in order, one per dialog.
    ''' </summary>
    Private Const cUsuario As String = "Usuario=type usuario|key Return"
    Private Const cClave As String = "Password=type clave|key Return"
    ''' <summary>
    ''' Ejecutar first moves the pointer to 10,7 inside the window found by title. The relative move
    ''' then lands at 346,21, the close button according to
    ''' ElBotonDeCerrarYEscapeTerminanElPrograma.
    ''' </summary>
    Private Const cSalir As String = "@Actualizador PRIVERIO=mousemove_relative 336 14|click 1"

    Private Shared Function EnMantenimiento(Optional vlEspejos As Boolean = True, Optional vlClave2 As String = "clave") As Escenario
        Dim vlEscenario As New Escenario()
        vlEscenario.Fichero("srv/aplicaciones/actualizador.version", "1.0.0.0")
        vlEscenario.Fichero("srv/aplicaciones/panel.version", "4")
        vlEscenario.Mantenimiento(vlEspejos, vlClave2)
        Return vlEscenario
    End Function

    ''' <summary>
    ''' Link texts keep their "&amp;" because Ejecutar matches them with a regex anchored at the
    ''' start of the window name, escaped with Regex.Escape.
    ''' </summary>
    <Theory>
    <InlineData("Subir PRIVERIO &Panel", "PRIVERIO Panel.exe", "panel.version", "5")>
    <InlineData("Subir &Norravex As Garvenia", "DalviRia Garvenia.exe", "DalviRia/copiador.version", "5")>
    <InlineData("Subir &IES Welratro", "Dalviria IES.exe", "DalviRia/ipbuscador.version", "5")>
    <InlineData("Subir Cliente Remoto", "DalviriaRemoteClientX.exe", "DalviRia/clienteremoto.version", "1.0.0.5")>
    <InlineData("Subir Certificados Telneza", "CertificadosGas.exe", "DalviRia/gaslistados.version", "5")>
    <InlineData("Subir Copias Brivedor", "Dalviria Copias Brivedor.exe", "DalviRia/copiabrivedor.version", "5")>
    <InlineData("Subir &Marina Soportes", "DalviRia Marina.exe", "DalviRia/informes.version", "5", "DalviRia/share/Dalviria/informes.version")>
    <InlineData("Subir M.T.H.", "MTH.exe", "horse.version", "5")>
    Public Sub CadaEnlaceSubeSuProgramaYSuVersionATodosLosEspejos(vlEnlace As String, vlEjecutable As String, vlVersion As String, vlNueva As String, Optional vlEnEspejo As String = Nothing)
        Using vlEscenario = EnMantenimiento()
            vlEscenario.Fichero("srv/aplicaciones/" & vlVersion, "4")
            vlEscenario.Fichero("app/" & vlEjecutable)
            vlEscenario.Ejecutar("", "@" & vlEnlace & "=click 1", cUsuario, cClave, cUsuario, cClave, cUsuario, cClave, cSalir)
            For vlEspejo = 0 To 2
                ' For panel.version the directory is empty, giving "ftp/m0//PRIVERIO Panel.exe",
                ' which Linux resolves like a single slash.
                Assert.True(File.Exists(vlEscenario.Ruta($"ftp/m{vlEspejo}/{Path.GetDirectoryName(vlVersion)}/{vlEjecutable}")))
                ' Only the Informes row gives vlEnEspejo, because its version is published under
                ' DalviRia/share/Dalviria rather than beside the executable.
                Assert.Equal(vlNueva, vlEscenario.Texto($"ftp/m{vlEspejo}/" & If(vlEnEspejo, vlVersion)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SinActualizarVersionSoloSubeElEjecutableDesdeLaCarpetaDeDesarrollo()
        Using vlEscenario = EnMantenimiento()
            ' The development folder path becomes one file name inside app under Mono.
            vlEscenario.Fichero("app/D:\Dropbox\ProyectosVB\DPanel\DPanel\bin\Release\PRIVERIO Panel.exe")
            Dim vlAvisos = vlEscenario.Ejecutar("", "@Actualizar &Versi=click 1", "@Subir PRIVERIO &Panel=click 1", cSalir)
            ' The three empty strings are windows without a title, each answered with the default
            ' Return by Ejecutar.
            Assert.Equal({"", "", "", "Subida versión 4 (solo el ejecutable)."}, vlAvisos)
            For vlEspejo = 0 To 2
                Assert.True(File.Exists(vlEscenario.Ruta($"ftp/m{vlEspejo}/PRIVERIO Panel.exe")))
                Assert.False(File.Exists(vlEscenario.Ruta($"ftp/m{vlEspejo}/panel.version")))
            Next
            ' No local version file is written, matching the final message that only the
            ' executable was uploaded.
            Assert.False(File.Exists(vlEscenario.Ruta("app/panel.v")))
        End Using
    End Sub

    <Theory>
    <InlineData("clave", "Subida Actualización a Versión: 1")>
    <InlineData("mala", "Error de 'Upload Sub'|Error de 'Upload Sub'|Subida Actualización a Versión: 1")>
    Public Sub SubirActualizadorLlevaLaVersionSiguienteALosEspejosQueLaAceptan(vlClave2 As String, vlAvisos As String)
        ' With "mala", the third mirror rejects the login, so two upload errors precede the
        ' success dialog.
        Using vlEscenario = EnMantenimiento(True, vlClave2)
            vlEscenario.Fichero("app/Actualizador.exe", "actualizador")
            Assert.Equal(vlAvisos.Split("|"c), vlEscenario.Ejecutar("", "@Subir Actuali&zador=click 1", "Subida Actualización a Versión: 1=key Return", cSalir))
            Assert.Equal("1.0.0.1", vlEscenario.Texto("app/actualizador.v"))
            For vlEspejo = 0 To 2
                ' Mirrors 0 and 1 always use "clave"; mirror 2 gets the files only when vlClave2
                ' is also "clave".
                Dim vlLlega = vlEspejo < 2 OrElse vlClave2 = "clave"
                Assert.Equal(If(vlLlega, "1.0.0.1", Nothing), vlEscenario.Texto($"ftp/m{vlEspejo}/actualizador.version"))
                Assert.Equal(If(vlLlega, "actualizador", Nothing), vlEscenario.Texto($"ftp/m{vlEspejo}/Actualizador.exe"))
            Next
        End Using
    End Sub

    ' Solo el primer espejo está en el registro: los otros dos fallan en UploadFile y el primero recibe el programa y su versión.
    <Fact>
    Public Sub UnEspejoSinConfigurarNoImpideSubirALosDemas()
        Using vlEscenario = EnMantenimiento()
            ' Saving values.xml again replaces the three mirrors written by Mantenimiento, leaving
            ' only mirror 0.
            vlEscenario.Registro("home/.mono/registry/CurrentUser/software/priverio", "Upload=1", $"FTPs0={vlEscenario.Ftp}m0/", "FTPu0=usuario", "FTPp0=clave")
            vlEscenario.Fichero("app/D:\Dropbox\ProyectosVB\DPanel\DPanel\bin\Release\PRIVERIO Panel.exe")
            vlEscenario.Ejecutar("", "@Subir PRIVERIO &Panel=click 1", cSalir)
            Assert.True(File.Exists(vlEscenario.Ruta("ftp/m0/PRIVERIO Panel.exe")))
            ' The served Panel version 4 is published as 5.
            Assert.Equal("5", vlEscenario.Texto("ftp/m0/panel.version"))
        End Using
    End Sub

    ' Con la carpeta de desarrollo de Informes, su versión sigue en su ruta absoluta; la segunda subida lee la misma versión remota.
    <Fact>
    Public Sub SubirInformesDosVecesConSuCarpetaDeDesarrolloPublicaLaMismaVersion()
        Using vlEscenario = EnMantenimiento()
            vlEscenario.Fichero("srv/aplicaciones/DalviRia/informes.version", "4")
            vlEscenario.Fichero("app/DalviRia Marina.exe")
            ' The trailing backslash is part of the single directory name created inside app.
            Directory.CreateDirectory(vlEscenario.Ruta("app/D:\Dropbox\Proyectos\Marina Informes\MarinaSoportes\bin\Debug\"))
            Dim vlSubida = {"@Subir &Marina Soportes=click 1", cUsuario, cClave, cUsuario, cClave, cUsuario, cClave}
            ' The same seven steps run twice before the window is closed.
            Dim vlAvisos = vlEscenario.Ejecutar("", vlSubida.Concat(vlSubida).Append(cSalir).ToArray())
            Assert.Equal(2, vlAvisos.Where(Function(t) t = "Subida Actualización a Versión: 5").Count())
            ' Only mirror 0 is checked; the count above already shows both uploads reported 5.
            Assert.Equal("5", vlEscenario.Texto("ftp/m0/DalviRia/share/Dalviria/informes.version"))
        End Using
    End Sub

    ' Upload = 1 sin espejos y el Panel al día: ofrece "=> Actualizar <=" con los enlaces de subida.
    Private Shared Function PanelAlDia() As Escenario
        ' Passing False leaves the registry without FTP mirrors, so uploads must ask for a server.
        Dim vlEscenario = EnMantenimiento(False)
        vlEscenario.Fichero("srv/aplicaciones/PRIVERIO Panel.exe")
        vlEscenario.Fichero("app/PRIVERIO Panel.exe", "viejo")
        vlEscenario.Fichero("app/panel.v", "4")
        Return vlEscenario
    End Function

    <Fact>
    Public Sub SinEspejosSubirActualizadorPideServidorUsuarioYClave()
        Using vlEscenario = PanelAlDia()
            vlEscenario.Fichero("app/Actualizador.exe", "actualizador")
            ' With no mirrors configured, the Servidor dialog receives mirror m0's address, then
            ' one user and password pair.
            vlEscenario.Ejecutar("Panel", "@Subir Actuali&zador=click 1", $"Servidor=type {vlEscenario.Ftp}m0/|key Return", cUsuario, cClave, cSalir)
            Assert.Equal("actualizador", vlEscenario.Texto("ftp/m0/Actualizador.exe"))
            Assert.Equal("1.0.0.1", vlEscenario.Texto("ftp/m0/actualizador.version"))
        End Using
    End Sub

    <Fact>
    Public Sub ActualizarDescargaOtraVezElPanelAlDia()
        Using vlEscenario = PanelAlDia()
            ' Ejecutar splits a step at its last "=", so the control text is "=> &Actualizar <="
            ' even though it contains "=" itself. "@fin" then kills the program, which stays open
            ' after this download.
            Assert.Empty(vlEscenario.Ejecutar("Panel", "@=> &Actualizar <==mousemove_relative 170 5|click 1", "@fin"))
            ' A backup of "viejo" shows the up-to-date Panel was downloaded again.
            Assert.Equal("viejo", vlEscenario.Texto("app/PRIVERIO_DalviRia.tool.anterior.bak"))
        End Using
    End Sub

    <Fact>
    Public Sub DobleClicEnElPuntoMuestraUOcultaLosEnlaces()
        Using vlEscenario = EnMantenimiento()
            ' "--" ends xdotool option parsing so -7 reads as a number. From 10,7 the pointer
            ' moves to 3,7 on the control whose name starts with "." and double-clicks there.
            Dim vlDobleClic = "@.=mousemove_relative -- -7 0|click --repeat 2 1"
            ' The first warning is answered with Tab then Return, and the second gets the default
            ' Return. Each "?" step records whether the upload link is showing.
            Assert.Equal({"¡ Atención !", "oculto", "¡ Atención !", "visible"}, vlEscenario.Ejecutar("", vlDobleClic, "¡ Atención !=key Tab|key Return", "?Subir PRIVERIO &Panel", vlDobleClic, "?Subir PRIVERIO &Panel", cSalir))
        End Using
    End Sub

    <Theory>
    <InlineData("@23.1220.v1.0.0.0=key Escape")>
    <InlineData(cSalir)>
    Public Sub ElBotonDeCerrarYEscapeTerminanElPrograma(vlPaso As String)
        Using vlEscenario = EnMantenimiento()
            Assert.Empty(vlEscenario.Ejecutar("", vlPaso))
        End Using
    End Sub

End Class
