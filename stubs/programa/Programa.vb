' Stand-in for every program that the installer downloads and runs (Velraren Net, its updater,
' TeamViewer, the card-reader drivers): it notes the path it was started from in ejecutados.txt.
Module Programa

    Sub Main()
        IO.File.AppendAllText("ejecutados.txt", Reflection.Assembly.GetEntryAssembly().Location & vbLf)
        Threading.Thread.Sleep(1000)
    End Sub

End Module
