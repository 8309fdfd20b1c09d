' Stand-in for the installer's three servers on http://127.0.0.1:8417/: the web service, the download
' server (it sends the stand-in program, stubs/programa, for every .exe) and the push service.
Public Module Servidor

    Sub Main()
        Dim escucha As New HttpListener()
        escucha.Prefixes.Add("http://127.0.0.1:8417/")
        escucha.Start()
        While True
            Atender(escucha.GetContext())
        End While
    End Sub

    Private Sub Atender(contexto As HttpListenerContext)
        Dim ruta As String = contexto.Request.Url.AbsolutePath
        Dim respuesta As Byte() = {}
        If ruta = "/v4/verificar_comunicacion.ashx" AndAlso contexto.Request.HttpMethod = "POST" Then
            respuesta = Text.Encoding.UTF8.GetBytes("OK")
        ElseIf ruta.StartsWith("/Admin/actualizaciones/") AndAlso ruta.EndsWith(".exe") Then
            respuesta = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "programa.exe"))
        ElseIf ruta.StartsWith("/Admin/actualizaciones/") AndAlso ruta.EndsWith(".ico") Then
            respuesta = {0, 0, 1, 0, 0, 0} 'icono en blanco: la cabecera de un .ico sin imágenes
        ElseIf ruta = "/1/messages.xml" AndAlso contexto.Request.HttpMethod = "POST" Then
            Dim campos = Web.HttpUtility.ParseQueryString(New StreamReader(contexto.Request.InputStream).ReadToEnd())
            ' Any non-empty token and user are accepted here, with nothing checked against
            ' registered accounts.
            If campos("token") <> "" AndAlso campos("user") <> "" AndAlso campos("message") <> "" Then
                Dim aviso As String = campos("title") & " | " & campos("message") & " | " & campos("device")
                File.AppendAllText("push.log", aviso & vbLf)
                Console.WriteLine(aviso)
                respuesta = Text.Encoding.UTF8.GetBytes("<hash><status>1</status><request>" & Guid.NewGuid().ToString() & "</request></hash>")
            Else
                contexto.Response.StatusCode = 400
                respuesta = Text.Encoding.UTF8.GetBytes("<hash><status>0</status></hash>")
            End If
        Else
            contexto.Response.StatusCode = 404
        End If
        contexto.Response.ContentLength64 = respuesta.Length
        contexto.Response.OutputStream.Write(respuesta, 0, respuesta.Length)
        contexto.Response.Close()
    End Sub

End Module
