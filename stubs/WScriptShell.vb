' Stand-in for the Windows Script Host's WScript.Shell (no Windows shell here), built into 001
' only where the build is not on Windows: CreateObject("WScript.Shell") makes this class by its
' ProgId. SpecialFolders names an existing folder of this machine's user; CreateShortcut returns
' a shortcut whose Save writes it as a small text file at its path.
<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell
    Public ReadOnly Property SpecialFolders(ByVal name As String) As String
        Get
            Dim ordner As String
            Select Case name.ToLowerInvariant()
                Case "allusersdesktop", "desktop"
                    ordner = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                Case "allusersstartmenu", "startmenu"
                    ordner = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "applications")
                Case Else
                    Return ""
            End Select
            IO.Directory.CreateDirectory(ordner)
            Return ordner
        End Get
    End Property

    Public Function CreateShortcut(ByVal pfad As String) As WshShortcut
        Return New WshShortcut With {.FullName = pfad}
    End Function
End Class

Public Class WshShortcut
    Public Property FullName As String
    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""
    Public Property WindowStyle As Integer = 1
    Public Property IconLocation As String = ""
    Public Property Description As String = ""

    Public Sub Save()
        IO.File.WriteAllLines(FullName, {"[Shortcut]", "TargetPath=" & TargetPath, "Arguments=" & Arguments,
                                         "WindowStyle=" & WindowStyle, "IconLocation=" & IconLocation, "Description=" & Description})
    End Sub
End Class
