' Stand-in, on machines other than Windows, for Interaction.Shell, which Mono starts neither from a
' relative path nor from a file name with backslashes (c:\VelrarenNet\...): a .exe, a .NET program
' here, goes through mono with its full path in quotes; anything else goes to Interaction.Shell.
Module ShellFueraDeWindows

    Public Function Shell(PathName As String, Optional Style As AppWinStyle = AppWinStyle.MinimizedFocus) As Integer
        Dim ruta As String = """" & Path.GetFullPath(PathName) & """"
        If PathName.EndsWith(".exe") Then ruta = "mono " & ruta
        Return Interaction.Shell(ruta, Style)
    End Function

End Module
