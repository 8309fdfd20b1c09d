Imports System.IO
Imports System.Net

Public Class funciones


    Public Shared post_msg_push As String

    Public Shared Sub esperarSegundos(segundos As Double) 'Esta funcion hace esperar sin congelar la aplicacion
        Dim Esperar As TimeSpan = TimeSpan.Parse("0.00:00:" & segundos.ToString.Replace(",", "."))
        Dim TmpFin As DateTime = DateTime.Now.Add(Esperar)
        Dim Tmp As DateTime = DateTime.Now
        While DateTime.Compare(Tmp, TmpFin) < 0
            Tmp = DateTime.Now
            Application.DoEvents() 'de procesar mensajes de windows
        End While
    End Sub


    Public Shared Sub sitio_linea()
        While Form1.sitio_DV_linea = False
            Try
                'Solo verifica si el sitio esta disponible
                Dim verificacion As String = webRequestPOST("&origen=instalador", 10, ConfigurationManager.AppSettings("servicio"))

                If verificacion = "OK" Then
                    Form1.sitio_DV_linea = True
                Else
                    Form1.sitio_DV_linea = False
                End If
            Catch ex As Exception
                Form1.sitio_DV_linea = False

            End Try
        End While

    End Sub


    Public Shared Function Download(programa As String, mensaje As String) As Boolean
        Try
            Form1.Label1.Text = mensaje
            Form1.Label3.Text = "Por favor espere..."
            esperarSegundos(0.01)

            Dim wclient As New System.Net.WebClient
            Dim errorDescarga As Exception = Nothing

            AddHandler wclient.DownloadProgressChanged, AddressOf OnDownloadProgressChanged
            AddHandler wclient.DownloadFileCompleted, Sub(sender, e) errorDescarga = e.Error


            If programa.Contains("icono") = False Then
                wclient.DownloadFileAsync(New Uri(ConfigurationManager.AppSettings("descargas") & programa & ".exe"), "c:\VelrarenNet\" & programa & ".exe")
            Else
                wclient.DownloadFileAsync(New Uri(ConfigurationManager.AppSettings("descargas") & programa & ".ico"), "c:\VelrarenNet\" & programa & ".ico")
            End If


            While wclient.IsBusy = True
                esperarSegundos(0.1)
            End While

            RemoveHandler wclient.DownloadProgressChanged, AddressOf OnDownloadProgressChanged

            esperarSegundos(0.5)
            If errorDescarga IsNot Nothing Then Throw errorDescarga
            Return True
        Catch ex As Exception
            MsgBox("Ocurrio un problema al descargar " & programa)
            esperarSegundos(0.25)
            Return False
        End Try

    End Function

    Public Shared Function ProgramRun(programa As String) As Boolean
        Try


            If programa = "IngenicoUSBDrivers_3.10_setup" Or programa = "veriFone" Then
                Form1.Label1.Text = "Instalando y configurando el lector de tarjetas"
                Form1.Label3.Text = "Por favor espere aprox. 5 minutos."
            Else
                Form1.Label1.Text = "Ejecutando " & programa & ".exe"
            End If


            esperarSegundos(0.1)
            Try
                Shell("c:\VelrarenNet\" & programa & ".exe", AppWinStyle.MinimizedFocus)
            Catch ex As Exception
                MessageBox.Show("Ocurrio un problema al ejecutar el sistema, inténtelo de manera manual.", "Instalador Velraren Net")
            End Try


            If programa = "IngenicoUSBDrivers_3.10_setup" Or programa = "veriFone" Then
                Form1.Visible = False
                verificar(programa)
                Form1.Visible = True
            End If


            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try


    End Function

    Public Shared Function verificar(programa As String) As Boolean
        Dim instalando As Boolean = True
        While instalando = True
            Dim processlist() As Process = Process.GetProcesses 'CABECERA 
            Dim proceso As Process
            For Each proceso In processlist 'Condición para buscar en la lista de procesos 
                If proceso IsNot Nothing Then 'Si la lista de procesos no está vacia 
                    Try
                        If (proceso.ProcessName = programa) Then 'Si el proceso buscado se encuentra en la lista 
                            instalando = True
                            Exit For
                        Else
                            instalando = False
                        End If
                    Catch ex As InvalidOperationException 'El proceso terminó después de tomar la lista
                    End Try
                End If
            Next 'Recorre el siguiente en la lista de procesos 
        End While ' CIERRE DEL BUCLE 
        Return True
    End Function

    Private Shared Sub OnDownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        Form1.ProgressBar1.Value = e.ProgressPercentage
    End Sub


    Public Shared Function Crearbat() As Boolean

        Dim path As String = System.IO.Path.Combine(Application.StartupPath, System.IO.Path.GetFileNameWithoutExtension(Application.ExecutablePath))

        Dim fs As System.IO.FileStream = System.IO.File.Create("c:\VelrarenNet\KillinstaladorPN.bat")
        Dim info As Byte() = New System.Text.UTF8Encoding(True).GetBytes("ping 127.0.0.0 -n 3 -w 1000 > nul" & vbCrLf &
            "ping 127.0.0.2 -n 3 -w 1000 > nul" & vbCrLf &
            "ping 127.0.0.3 -n 3 -w 1000 > nul" & vbCrLf &
            "Erase """ & path & ".exe""" & vbCrLf &
            "Erase ""c:\VelrarenNet\KillinstaladorPN.bat""")
        fs.Write(info, 0, info.Length)
        fs.Close()

        Return True
    End Function

    Public Shared Function ShortIcon(Ubicacion As String, nombreIcono As String) As Boolean
        If nombreIcono = "icono" Then
            Dim wsh As Object
            wsh = CreateObject("WScript.Shell")
            Dim DesktopPath As String

            If Ubicacion = "startup" Then
                DesktopPath = wsh.SpecialFolders.Item("AllUsersStartup")
            ElseIf Ubicacion = "menuInicio" Then
                DesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.Programs) & "\Velraren Net"
            Else
                DesktopPath = wsh.SpecialFolders.Item("Desktop")
            End If

            Dim oShellLink = wsh.CreateShortcut(DesktopPath & "\" & "Velraren Net" & ".lnk")
            oShellLink.IconLocation = "c:\VelrarenNet\" & "icono" & ".ico, 0"
            oShellLink.TargetPath = "c:\VelrarenNet\" & "VelrarenNet" & ".exe"
            oShellLink.WindowStyle = 1
            oShellLink.Description = "Velraren Net v3"
            oShellLink.Save()
            Return True
        ElseIf nombreIcono = "iconoTV" Then 'si es el icono especial de TV.
            Dim wsh As Object
            wsh = CreateObject("WScript.Shell")



            Dim DesktopPath As String
            DesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.Programs) & "\Velraren Net"


            Dim oShellLink = wsh.CreateShortcut(DesktopPath & "\" & "Asistencia Remota" & ".lnk")
            oShellLink.IconLocation = "c:\VelrarenNet\" & "iconoTV" & ".ico, 0"
            oShellLink.TargetPath = "c:\VelrarenNet\" & "TeamViewerQS_es-idcnd3anp3.exe"
            oShellLink.WindowStyle = 1
            oShellLink.Description = "TeamViewer Velraren"
            oShellLink.Save()



            Return True

        ElseIf nombreIcono = "iconoAPN" Then 'si es el icono especial de APN.
            Dim wsh As Object
            wsh = CreateObject("WScript.Shell")



            Dim DesktopPath As String
            DesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.Programs) & "\Velraren Net"


            Dim oShellLink = wsh.CreateShortcut(DesktopPath & "\" & "Actualizador Velraren Net" & ".lnk")
            oShellLink.IconLocation = "c:\VelrarenNet\" & "iconoAPN" & ".ico, 0"
            oShellLink.TargetPath = "c:\VelrarenNet\" & "Actualizador Velraren Net" & ".exe"
            oShellLink.WindowStyle = 1
            oShellLink.Description = "Actualizador de Velraren"
            oShellLink.Save()
            Return True
        End If

    End Function


    Public Shared Function enviaPush(mensaje As String, titulo As String, destinatarios As String, Optional prioridad As String = "1") As Boolean

        Dim negritas As String = "<b>Mensaje: </b>"


        post_msg_push = "&token=<PUSHOVER_APP_TOKEN>&user=<PUSHOVER_USER_KEY>&message=" & WebUtility.UrlEncode(negritas & mensaje) & "&title=" & WebUtility.UrlEncode(titulo) & "&device=" & WebUtility.UrlEncode(destinatarios) & "&html=1"
        Try
            Hilo_Push()
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function


    Public Shared Sub Hilo_Push()

        Try
            ' Create a request using a URL that can receive a post. 
            Dim request As WebRequest = WebRequest.Create(ConfigurationManager.AppSettings("push"))
            ' Set the Method property of the request to POST.
            request.Method = "POST"
            CType(request, HttpWebRequest).UserAgent = ".NET Framework Example Client"
            ' Set the Credentials property of the request to the default system credentials.
            request.Credentials = CredentialCache.DefaultNetworkCredentials

            Dim postBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(post_msg_push)

            request.ContentType = "application/x-www-form-urlencoded"

            request.ContentLength = postBytes.Length

            ' Get the request stream.
            Dim dataStreamPost As Stream = request.GetRequestStream()
            ' Write the data to the request stream.
            dataStreamPost.Write(postBytes, 0, postBytes.Length)
            ' Close the Stream object.
            dataStreamPost.Close()

            ' Get the response.
            Dim response As WebResponse = request.GetResponse()
            ' Display the status.
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            ' Get the stream containing content returned by the server.
            Dim dataStream As Stream = response.GetResponseStream()
            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(dataStream)
            ' Read the content.
            Dim responseFromServer As String = reader.ReadToEnd()


            ' Cleanup the streams and the response.
            reader.Close()
            dataStream.Close()
            response.Close()

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Public Shared Function webRequestPOST(parametrosPOST As String, timeoutSegundos As Integer, url As String) As String

        Dim post As String = ""

        Try
            ' Create a request using a URL that can receive a post. 
            Dim request As WebRequest = WebRequest.Create(url)
            ' Set the Method property of the request to POST.
            request.Method = "POST"
            CType(request, HttpWebRequest).UserAgent = "Velraren NET"
            ' Set the Credentials property of the request to the default system credentials.
            request.Credentials = CredentialCache.DefaultNetworkCredentials

            Dim postBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(parametrosPOST)

            request.ContentType = "application/x-www-form-urlencoded"

            request.ContentLength = postBytes.Length

            request.Timeout = timeoutSegundos * 1000

            ' Get the request stream.
            Dim dataStreamPost As Stream = request.GetRequestStream()
            ' Write the data to the request stream.
            dataStreamPost.Write(postBytes, 0, postBytes.Length)
            ' Close the Stream object.
            dataStreamPost.Close()

            ' Get the response.
            Dim response As WebResponse = request.GetResponse()
            ' Display the status.
            Console.WriteLine(CType(response, HttpWebResponse).StatusDescription)
            ' Get the stream containing content returned by the server.
            Dim dataStream As Stream = response.GetResponseStream()
            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(dataStream)
            ' Read the content.
            Dim responseFromServer As String = reader.ReadToEnd()
            post = responseFromServer
            ' Cleanup the streams and the response.
            reader.Close()
            dataStream.Close()
            response.Close()


            Return post

        Catch ex As Exception
            Return "KO"
        End Try

    End Function

End Class

Public Class nota_de_version

End Class
