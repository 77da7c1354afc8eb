' Actualizar un programa: cada nombre de Selecciona_Programa, el arranque sin argumento, la beta, LoL_Extras,
' la limpieza al cerrar y los errores de descarga.
<Collection("Mono")>
Public Class PruebasActualizacion

    ''' <summary>
    ''' Path, relative to Raiz, where each test expects the replaced local executable to end up. It
    ''' should hold "viejo" after a download and be absent when nothing was replaced.
    ''' </summary>
    Private Const cBak As String = "app/PRIVERIO_DalviRia.tool.anterior.bak"

    ' Un escenario con el actualizador al día, el programa servido en vlRemoto y uno viejo en app/vlEjecutable.
    Private Shared Function Servido(vlRemoto As String, vlEjecutable As String) As Escenario
        Dim vlEscenario As New Escenario()
        vlEscenario.Fichero("srv/aplicaciones/actualizador.version", "1.0.0.0")
        ' The served executable is the simulated program, which writes its name to arranques.txt
        ' when launched. The local one is the plain text "viejo", so the backup can be told apart
        ' from the download.
        vlEscenario.Fichero("srv/aplicaciones/" & vlRemoto)
        vlEscenario.Fichero("app/" & vlEjecutable, "viejo")
        Return vlEscenario
    End Function

    ''' <summary>
    ''' Local version paths are where the expected files land under Mono, where backslashes are
    ''' ordinary name characters. The IPBuscador row, for example, expects one file in app whose
    ''' whole name is the D:\...\ipbuscador.v string.
    ''' </summary>
    <Theory>
    <InlineData("Panel", "PRIVERIO Panel.exe", "panel.version", "app/panel.v")>
    <InlineData("IPBuscador", "Dalviria IES.exe", "DalviRia/ipbuscador.version", "app/D:\Dropbox\ProyectosVB\IESip\IESip\bin\Release\ipbuscador.v")>
    <InlineData("MTH", "MTH.exe", "horse.version", "tmp/horse.v")>
    <InlineData("Copiador", "DalviRia Garvenia.exe", "DalviRia/copiador.version", "app/copiador.v")>
    <InlineData("CopiaBrivedor", "Dalviria Copias Brivedor.exe", "DalviRia/copiabrivedor.version", "app/copiabrivedor.v")>
    <InlineData("Informes", "DalviRia Marina.exe", "DalviRia/informes.version", "home/.local/share\Dalviria\informes.v")>
    <InlineData("GAS", "CertificadosGas.exe", "DalviRia/gaslistados.version", "app/gaslistados.v")>
    <InlineData("MSN", "DalviRia_msn.exe", "DalviRia/historialesmsn.version", "app/C:\DalviRia\historialesmsn.v")>
    Public Sub ActualizaElProgramaNombradoYLoVuelveAArrancar(vlPrograma As String, vlEjecutable As String, vlVersionRemota As String, vlVersionLocal As String)
        ' The executable is served from the same folder as the remote version file.
        ' DalviRia/copiador.version gives DalviRia/DalviRia Garvenia.exe, while panel.version has
        ' an empty directory, so Path.Combine leaves just the file name.
        Using vlEscenario = Servido(Path.Combine(Path.GetDirectoryName(vlVersionRemota), vlEjecutable), vlEjecutable)
            vlEscenario.Fichero("srv/aplicaciones/" & vlVersionRemota, "4")
            ' Remote 4 against local 3 makes the remote newer. The test expects no dialogs, the
            ' old file in cBak, the local version rewritten to 4, and exactly one launch of the
            ' executable.
            vlEscenario.Fichero(vlVersionLocal, "3")
            Assert.Empty(vlEscenario.Ejecutar(vlPrograma))
            Assert.Equal("viejo", vlEscenario.Texto(cBak))
            Assert.Equal("4", vlEscenario.Texto(vlVersionLocal))
            Assert.Equal(vlEjecutable & vbLf, vlEscenario.Arranques())
        End Using
    End Sub

    <Theory>
    <InlineData("Panel", "PRIVERIO Panel.exe", "PRIVERIO Panel.exe", "panel.version", "5", False)>
    <InlineData("Panel", "PRIVERIO Panel.exe", "PRIVERIO Panel.exe", "panel.version", "77", True)>
    <InlineData("", "PanelDM.exe", "PRIVERIO Panel.exe", "panel.version", "6", False)>
    <InlineData("", "Dalviria IES.exe", "Dalviria IES.exe", "DalviRia/ipbuscador.version", "2", True)>
    <InlineData("", "DalviRia Garvenia.exe", "DalviRia Garvenia.exe", "DalviRia/copiador.version", "2", True)>
    <InlineData("ClienteRemoto 1.0.0.5", "DalviriaRemoteClientX.exe", "DalviriaRemoteClientX.exe", "DalviRia/clienteremoto.version", "1.0.0.6", True)>
    <InlineData("ClienteRemoto 1.0.0.5", "DalviriaRemoteClientX.exe", "DalviriaRemoteClientX.exe", "DalviRia/clienteremoto.version", "1.0.0.5", False)>
    <InlineData("", "DalviriaRemoteClientX.exe", "DalviriaRemoteClientX.exe", "DalviRia/clienteremoto.version", "1.0.0.6", True)>
    <InlineData("", "DalviriaRemoteClientX.exe", "DalviriaRemoteClientX.exe", "DalviRia/clienteremoto.version", "1.0.0.5", False)>
    Public Sub DescargaSoloSiLaVersionRemotaEsMayorOEsLaBeta(vlArgumentos As String, vlLocal As String, vlEjecutable As String, vlVersionRemota As String, vlVersion As String, vlGuardaCopia As Boolean)
        Using vlEscenario = Servido(Path.Combine(Path.GetDirectoryName(vlVersionRemota), vlEjecutable), vlLocal)
            ' Overwrites the "viejo" text from Servido with the simulated program. This way, even
            ' when nothing is downloaded, whatever gets launched writes arranques.txt.
            vlEscenario.Fichero("app/" & vlLocal)
            ' The beta executable is served in every row, so a row that takes the beta way can
            ' fetch it.
            vlEscenario.Fichero("srv/aplicaciones/beta/PanelDM.exe")
            vlEscenario.Fichero("srv/aplicaciones/" & vlVersionRemota, vlVersion)
            ' panel.v is 77 only in the row whose remote Panel version is 77: equal, not newer,
            ' yet a copy is expected. Every other row sees 5, so remote 5 leaves the Panel alone.
            vlEscenario.Fichero("app/panel.v", If(vlVersion = "77", "77", "5"))
            Assert.Empty(vlEscenario.Ejecutar(vlArgumentos))
            ' The backup file appears only when a download replaced the local executable. Its
            ' presence is therefore the observable sign of a download.
            Assert.Equal(vlGuardaCopia, File.Exists(vlEscenario.Ruta(cBak)))
            Assert.Equal(vlEjecutable & vbLf, vlEscenario.Arranques())
        End Using
    End Sub

    ' Con panel.v = 77 la beta: si falta beta/PanelDM.exe el Panel vuelve de la copia.
    <Theory>
    <InlineData("PRIVERIO Panel.exe", "0", "Error en descarga (Cód.5)")>
    <InlineData("panel.version", "0", "Error Comprabando Versión Remota|Fallo en servidor de internet")>
    <InlineData("beta/PanelDM.exe", "77", "Error en descarga (Cód.5)")>
    Public Sub SinFicheroEnElServidorAvisaYDejaElProgramaEnSuSitio(vlFalta As String, vlVersionLocal As String, vlAvisos As String)
        ' Remote 9 beats local 0, so the first two rows try a normal download. The third uses
        ' local 77 to go the beta way.
        Using vlEscenario = Servido("PRIVERIO Panel.exe", "PRIVERIO Panel.exe")
            vlEscenario.Fichero("srv/aplicaciones/panel.version", "9")
            vlEscenario.Fichero("app/panel.v", vlVersionLocal)
            vlEscenario.Fichero("srv/aplicaciones/beta/PanelDM.exe")
            ' Deleting one served file makes either the download or the version check fail. The
            ' expected dialog titles are given in order, separated by "|".
            File.Delete(vlEscenario.Ruta("srv/aplicaciones/" & vlFalta))
            Assert.Equal(vlAvisos.Split("|"c), vlEscenario.Ejecutar("Panel"))
            ' Comparing the content, not just existence, shows the original bytes are in place
            ' after the failure.
            Assert.Equal("viejo", vlEscenario.Texto("app/PRIVERIO Panel.exe"))
        End Using
    End Sub

    ''' <summary>
    ''' Remote and local Panel are both 5, so only the cleanup on close is under test.
    ''' </summary>
    <Fact>
    Public Sub AlCerrarBorraLosValoresYFicherosAntiguos()
        Using vlEscenario = Servido("PRIVERIO Panel.exe", "PRIVERIO Panel.exe")
            vlEscenario.Fichero("srv/aplicaciones/panel.version", "5")
            vlEscenario.Fichero("app/panel.v", "5")
            ' This path sits under the folder that MONO_REGISTRY_PATH points to in Iniciar, so
            ' LocalMachine values are read from and written there. "Otro" is the value that must
            ' survive.
            vlEscenario.Registro("registro/LocalMachine/software/dalviria", "Ace=1", "Prensa1=1", "Prensa2=1", "Botón Salir=1", "ModoBusca=1", "Otro=1")
            ' "Yaric\Resources/a" creates file a inside a directory whose name contains a
            ' backslash, just as the program sees it under Mono.
            For Each vlSobrante In {"PRIVERIO_DalviRia.Actualizador.bak", "LoLLibrary.dll", "Yaric/a", "Yaric\Resources/a"}
                vlEscenario.Fichero("app/" & vlSobrante, "")
            Next
            Assert.Empty(vlEscenario.Ejecutar("Panel"))
            Assert.Equal({"Otro"}, XElement.Load(vlEscenario.Ruta("registro/LocalMachine/software/dalviria/values.xml")).Elements().Select(Function(v) v.@name))
            ' Only the version file and the executable may remain. arranques.txt is excluded
            ' because the relaunched program writes it, and Order() makes the check independent of
            ' directory listing order.
            Assert.Equal({"panel.v", "PRIVERIO Panel.exe"}, Directory.GetFileSystemEntries(vlEscenario.Carpeta).Select(AddressOf Path.GetFileName).Where(Function(f) f <> "arranques.txt").Order())
        End Using
    End Sub

    ''' <summary>
    ''' Servido puts the "viejo" text in app/HkM.ini and serves HkM.exe under Hkm.
    ''' </summary>
    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub LoLExtrasDescargaLosComplementosSoloEnLaCarpetaPriverio(vlEnPriverio As Boolean)
        Using vlEscenario = Servido("Hkm/HkM.exe", "HkM.ini")
            ' Each served file holds its own relative path as text, so an assertion can tell which
            ' file landed where.
            For Each vlFichero In {"alarm.wav", "Enigma/cache.dat", "Enigma/Enigma Item Changer.exe", "Enigma/Updater.exe", "Enigma/license.txt", "Enigma/version.txt"}
                vlEscenario.Fichero("srv/aplicaciones/" & vlFichero, vlFichero)
            Next
            Directory.CreateDirectory(vlEscenario.Ruta("app/DATA"))
            ' Under Mono, "..\PRIVERIO" is a directory with that literal name inside app. Its
            ' presence alone switches between downloading the extras and the warning.
            If vlEnPriverio Then Directory.CreateDirectory(vlEscenario.Ruta("app/..\PRIVERIO"))
            Dim vlAvisos = vlEscenario.Ejecutar("LoL_Extras")
            If vlEnPriverio Then
                Assert.Empty(vlAvisos)
                Assert.Equal("Enigma/version.txt", vlEscenario.Texto("app/Enigma\version.txt"))
                Assert.Equal("viejo", vlEscenario.Texto("app/Hkm\HkM.ini"))
                Assert.True(File.Exists(vlEscenario.Ruta("app/Hkm\HkM.exe")) AndAlso Directory.Exists(vlEscenario.Ruta("app/Hkm\DATA")))
            Else
                ' A single warning carrying the Windows path is expected, and the absent alarm.wav
                ' shows nothing was fetched.
                Assert.Equal({"No se encuentra C:\Archivos de programa\PRIVERIO"}, vlAvisos)
                Assert.False(File.Exists(vlEscenario.Ruta("app/alarm.wav")))
            End If
        End Using
    End Sub

End Class
