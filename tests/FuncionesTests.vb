''' <summary>
''' Checks two helpers: that webRequestPOST returns KO when no server listens, and that verificar
''' blocks until the named process has exited.
''' </summary>
Public Class FuncionesTests

    <Fact>
    Public Sub WebRequestPOST_AnswersKOWhenNothingListens()
        Assert.Equal("KO", funciones.webRequestPOST("&origen=instalador", 5, "http://127.0.0.1:" & PuertoCerrado() & "/"))
    End Sub

    ''' <summary>
    ''' Binds to port 0 so the system picks a free port, then releases it, leaving a port where
    ''' nothing listens.
    ''' </summary>
    Friend Shared Function PuertoCerrado() As Integer
        Dim cerrado As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        cerrado.Start()
        PuertoCerrado = CType(cerrado.LocalEndpoint, Net.IPEndPoint).Port
        cerrado.Stop()
    End Function

    <Fact>
    Public Sub Verificar_WaitsUntilTheProcessEnds()
        Dim nombre As String = "verificar_espera"
        Dim ruta As String = IO.Path.Combine(IO.Path.GetTempPath(), nombre)
        IO.File.Copy("/bin/sleep", ruta, True)
        Dim proceso As Process = Process.Start(ruta, "2")

        Assert.True(funciones.verificar(nombre))
        Assert.True(proceso.HasExited)
    End Sub

End Class
