' Sustituto (stub) de los programas que el Actualizador actualiza y vuelve a arrancar (PRIVERIO Panel.exe,
' CertificadosGas.exe, DalviriaRemoteClientX.exe, MTH.exe...). Al arrancar deja una línea con su nombre
' en arranques.txt, en su misma carpeta. Versión de fichero: 1.0.0.5.

Module Programa

    Sub Main()
        Dim vlEjecutable As String = Reflection.Assembly.GetEntryAssembly().Location
        File.AppendAllText(Path.Combine(Path.GetDirectoryName(vlEjecutable), "arranques.txt"), Path.GetFileName(vlEjecutable) & vbLf)
    End Sub

End Module
