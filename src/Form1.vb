''' <summary>
''' Runs the whole installation once the window first appears: it checks the server, downloads every
''' program and icon into c:\VelrarenNet, runs the two driver installers, places the shortcuts,
''' sends a push notice, starts Velraren Net, and finally writes and runs a batch file before
''' closing the form.
''' </summary>
Public Class Form1

    Public sitio_DV_linea As Boolean

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        RemoveHandler Shown, AddressOf Form1_Shown 'Mono lo vuelve a lanzar cuando ProgramRun muestra la ventana otra vez
        Label1.Text = "Verificando la conexión con el servidor"
        funciones.sitio_linea()

        Directory.CreateDirectory("c:\VelrarenNet")
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Programs) & "\Velraren Net")

        For Each programa In {"VelrarenNet", "Actualizador Velraren Net", "TeamViewerQS_es-idcnd3anp3", "IngenicoUSBDrivers_3.10_setup", "veriFone", "icono", "iconoTV", "iconoAPN"}
            funciones.Download(programa, "Descargando " & programa & "...")
        Next

        funciones.ProgramRun("IngenicoUSBDrivers_3.10_setup")
        funciones.ProgramRun("veriFone")

        funciones.ShortIcon("escritorio", "icono")
        funciones.ShortIcon("startup", "icono")
        funciones.ShortIcon("menuInicio", "icono")
        funciones.ShortIcon("menuInicio", "iconoTV")
        funciones.ShortIcon("menuInicio", "iconoAPN")

        funciones.enviaPush("Velraren Net quedó instalado en el equipo " & Environment.MachineName, "Instalador Velraren Net", "")
        funciones.ProgramRun("VelrarenNet")

        ' The tests expect this batch file to erase the installer's executable and then itself.
        funciones.Crearbat()
        ' Any failure to start the batch file is swallowed so that the form still closes.
        Try
            Shell("c:\VelrarenNet\KillinstaladorPN.bat", AppWinStyle.Hide)
        Catch ex As Exception
        End Try
        Close()
    End Sub

End Class
