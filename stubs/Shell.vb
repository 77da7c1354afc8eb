' Sustituto (stub) de Microsoft.VisualBasic.Interaction.Shell para Mono: el Shell de Mono lanza
' FileNotFoundException con un nombre de programa relativo. Este arranca el programa nombrado desde
' la carpeta actual, pasando al Shell real su ruta absoluta entre comillas.
Public Module ShellMono

    Public Function Shell(PathName As String, Optional Style As AppWinStyle = AppWinStyle.MinimizedFocus) As Integer
        Return Interaction.Shell("""" & IO.Path.GetFullPath(PathName) & """", Style)
    End Function

End Module
