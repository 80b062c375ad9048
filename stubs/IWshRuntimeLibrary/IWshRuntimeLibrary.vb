' Stand-in for the Windows Script Host object model (COM type library IWshRuntimeLibrary,
' "WScript.Shell"), which exists only on Windows. It holds just the members the client installer
' (003) calls. A special folder is the folder of that name in the user's home (Desktop is
' ~/Desktop); a shortcut is saved as a text file holding its target, arguments and description.
Namespace Global.IWshRuntimeLibrary

    Public Class WshShell
        Public ReadOnly Property SpecialFolders As New IWshCollection

        Public Function CreateShortcut(ByVal PathLink As String) As Object
            Return New IWshShortcut With {.FullName = PathLink}
        End Function
    End Class

    Public Class WshShellClass
        Inherits WshShell
    End Class

    Public Class IWshCollection
        Public Function Item(ByVal Index As Object) As Object
            Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), CStr(Index))
        End Function
    End Class

    Public Class IWshShortcut
        Public Property FullName As String
        Public Property Description As String = ""
        Public Property IconLocation As String = ""
        Public Property TargetPath As String = ""
        Public Property Arguments As String = ""
        Public Property WorkingDirectory As String = ""

        Public Sub Save()
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FullName))
            IO.File.WriteAllLines(FullName, {"Target=" & TargetPath, "Arguments=" & Arguments, "Description=" & Description})
        End Sub
    End Class

End Namespace
