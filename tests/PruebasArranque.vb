' El arranque y la comprobación de la versión del propio actualizador (Autocheck_Version).
<Collection("Mono")>
Public Class PruebasArranque

    ''' <summary>
    ''' The Panel is served with version 5 and none exists locally, so a Panel appearing in app
    ''' shows the self-check let the run reach the download.
    ''' </summary>
    Private Shared Function ConPanel(vlVersionActualizador As String) As Escenario
        Dim vlEscenario As New Escenario()
        vlEscenario.Fichero("srv/aplicaciones/actualizador.version", vlVersionActualizador)
        vlEscenario.Fichero("srv/aplicaciones/panel.version", "5")
        vlEscenario.Fichero("srv/aplicaciones/PRIVERIO Panel.exe")
        Return vlEscenario
    End Function

    <Fact>
    Public Sub MismaVersionSigueConElProgramaNombrado()
        Using vlEscenario = ConPanel("1.0.0.0")
            Assert.Empty(vlEscenario.Ejecutar("Panel"))
            ' The launched Panel writing its name shows the run went on past the self-check.
            Assert.Equal("PRIVERIO Panel.exe" & vbLf, vlEscenario.Texto("app/arranques.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub VersionRemotaMayorAvisaYNoDescarga()
        ' A newer remote updater version ends the run after one warning, before any download.
        Using vlEscenario = ConPanel("1.0.0.1")
            Assert.Equal({"Actualizador desactualizado"}, vlEscenario.Ejecutar("Panel"))
            Assert.False(File.Exists(vlEscenario.Ruta("app/PRIVERIO Panel.exe")))
        End Using
    End Sub

    <Theory>
    <InlineData("1.0.0", "Panel")>
    <InlineData("1.0.0.0", "Desconocido")>
    Public Sub VersionCortaONombreDesconocidoTerminaSinAvisos(vlVersion As String, vlPrograma As String)
        ' A three-part version and an unknown program name both end with no dialog and no
        ' download.
        Using vlEscenario = ConPanel(vlVersion)
            Assert.Empty(vlEscenario.Ejecutar(vlPrograma))
            Assert.False(File.Exists(vlEscenario.Ruta("app/PRIVERIO Panel.exe")))
        End Using
    End Sub

    <Fact>
    Public Sub ServidorInalcanzableAvisaYTermina()
        ' No server is started, but Iniciar still points http_proxy at the unused port. Only the
        ' first dialog title is checked.
        Using vlEscenario As New Escenario(False)
            Assert.Equal("Incidencia 'AutoCheck'", vlEscenario.Ejecutar("Panel").First())
        End Using
    End Sub

End Class
