' Stand-in for the COM class WScript.Shell, which this machine lacks: the special folders are folders
' of that name in the current folder, and a shortcut is saved as text.
<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    Public ReadOnly Property SpecialFolders As New Dictionary(Of String, String) From {
        {"Desktop", Path.GetFullPath("Desktop")}, {"AllUsersStartup", Path.GetFullPath("AllUsersStartup")}}

    Public Function CreateShortcut(ruta As String) As WshShortcut
        Return New WshShortcut With {.FullName = ruta}
    End Function

End Class

Public Class WshShortcut

    Public Property FullName As String
    Public Property IconLocation As String
    Public Property TargetPath As String
    Public Property WindowStyle As Integer
    Public Property Description As String

    Public Sub Save()
        File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "IconLocation=" & IconLocation,
                                      "WindowStyle=" & WindowStyle, "Description=" & Description})
    End Sub

End Class
