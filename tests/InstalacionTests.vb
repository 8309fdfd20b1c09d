Public Class InstalacionTests

    <Fact>
    Public Sub Form1_RunsTheWholeInstallation()
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' The server loops forever, so it runs on a background thread that ends with the test
        ' process.
        Dim servidor As New Threading.Thread(AddressOf Global.servidor.Servidor.Main) With {.IsBackground = True}
        servidor.Start()

        Dim ventana = InstaladorPN.My.MyProject.Forms.Form1
        ' Main runs until the form closes itself at the end of its Shown handler, so the checks
        ' below see the finished installation.
        InstaladorPN.My.MyApplication.Main(New String() {})

        Assert.True(ventana.sitio_DV_linea)
        Assert.Equal(100, ventana.ProgressBar1.Value)
        Using cliente As New Net.WebClient()
            For Each archivo In {"VelrarenNet.exe", "Actualizador Velraren Net.exe", "TeamViewerQS_es-idcnd3anp3.exe", "IngenicoUSBDrivers_3.10_setup.exe", "veriFone.exe", "icono.ico", "iconoTV.ico", "iconoAPN.ico"}
                ' Each saved file must match the served size exactly, so a truncated download
                ' fails.
                Assert.Equal(cliente.DownloadData("http://127.0.0.1:8417/Admin/actualizaciones/" & archivo).Length, New FileInfo("c:\VelrarenNet\" & archivo).Length)
            Next
        End Using

        Dim ejecutados As String = ""
        ' Waits up to 50 × 200 ms, about 10 s, for the last program started to record itself.
        For intento = 1 To 50 'VelrarenNet se inicia al final, sin esperarlo
            If File.Exists("ejecutados.txt") Then ejecutados = File.ReadAllText("ejecutados.txt")
            If ejecutados.Contains("\VelrarenNet.exe") Then Exit For
            Threading.Thread.Sleep(200)
        Next
        Assert.Contains("c:\VelrarenNet\IngenicoUSBDrivers_3.10_setup.exe", ejecutados)
        Assert.Contains("c:\VelrarenNet\veriFone.exe", ejecutados)
        Assert.Contains("c:\VelrarenNet\VelrarenNet.exe", ejecutados)

        For Each acceso In New Dictionary(Of String, String) From {
                {"Desktop\Velraren Net.lnk", "VelrarenNet.exe"}, {"AllUsersStartup\Velraren Net.lnk", "VelrarenNet.exe"},
                {"\Velraren Net\Velraren Net.lnk", "VelrarenNet.exe"}, {"\Velraren Net\Asistencia Remota.lnk", "TeamViewerQS_es-idcnd3anp3.exe"},
                {"\Velraren Net\Actualizador Velraren Net.lnk", "Actualizador Velraren Net.exe"}}
            Assert.Contains("TargetPath=c:\VelrarenNet\" & acceso.Value, File.ReadAllLines(acceso.Key))
        Next

        ' The logged text shows that a bold Mensaje prefix is added ahead of the message sent by
        ' the form.
        Assert.Contains("Instalador Velraren Net | <b>Mensaje: </b>Velraren Net quedó instalado en el equipo " & Environment.MachineName, File.ReadAllText("push.log"))

        Dim bat As String = File.ReadAllText("c:\VelrarenNet\KillinstaladorPN.bat")
        Assert.Contains("Erase """ & Windows.Forms.Application.ExecutablePath & """", bat)
        ' The batch file must end by erasing itself, after it erases the installer.
        Assert.EndsWith("Erase ""c:\VelrarenNet\KillinstaladorPN.bat""", bat)
    End Sub

    <Fact>
    Public Sub Download_AnswersFalseWhenTheServerDoesNotAnswer()
        Dim ajustes = Configuration.ConfigurationManager.AppSettings
        Dim descargas As String = ajustes("descargas")
        ' AppSettings is read-only at run time, so clearing the internal IsReadOnly flag by
        ' reflection lets the test point descargas at a closed port.
        GetType(Specialized.NameObjectCollectionBase).GetProperty("IsReadOnly", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(ajustes, False)
        ajustes("descargas") = "http://127.0.0.1:" & FuncionesTests.PuertoCerrado() & "/"
        Dim cerrarAviso As New Windows.Forms.Timer With {.Interval = 200, .Enabled = True} 'cierra el MsgBox del error
        AddHandler cerrarAviso.Tick, Sub()
                                         For Each aviso In Windows.Forms.Application.OpenForms.OfType(Of Windows.Forms.Form).Where(Function(f) f.Modal).ToList()
                                             aviso.Close()
                                         Next
                                     End Sub
        Try
            Assert.False(funciones.Download("VelrarenNet", "Descargando VelrarenNet..."))
        Finally
            cerrarAviso.Dispose()
            ajustes("descargas") = descargas
            InstaladorPN.My.MyProject.Forms.Form1 = Nothing 'la instalación empieza con una ventana nueva
        End Try
    End Sub

End Class
