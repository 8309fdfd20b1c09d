' Stand-in, on machines other than Windows, for Interaction.Shell, which Mono starts neither from a
' relative path nor from a file name with backslashes (c:\VelrarenNet\...): a .exe, a .NET program
' here, goes through mono with its full path in quotes; anything else goes to Interaction.Shell.
Module ShellFueraDeWindows

    Public Function Shell(PathName As String, Optional Style As AppWinStyle = AppWinStyle.MinimizedFocus) As Integer
        If PathName.EndsWith(".exe") Then Return Interaction.Shell("mono """ & Path.GetFullPath(PathName) & """", Style)
        Return Interaction.Shell("""" & Path.GetFullPath(PathName) & """", Style)
    End Function

End Module
