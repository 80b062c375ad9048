Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' The running site (002_ALNEVO/start-site.sh) that the tests call, and its database, which they seed
''' with the sqlite3 command.
''' </summary>
Public Module Site
    Public ReadOnly Url As String = "http://127.0.0.1:54141/LisService.asmx"
    Public ReadOnly Database As String =
        Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../002_ALNEVO/src/Database/LocalInformation.mdb"))

    ''' <summary>Fails the test at once, saying so, when nothing answers at the site's address.</summary>
    Public Sub Required()
        Dim address As New Uri(Url)
        Try
            Using client As New TcpClient(address.Host, address.Port)
            End Using
        Catch ex As SocketException
            Throw New Xunit.Sdk.XunitException("The site is not running at " & Url & " (start it with 002_ALNEVO/start-site.sh): " & ex.Message)
        End Try
    End Sub

    ''' <summary>Runs SQL on a database file with sqlite3 and gives its output.</summary>
    Public Function Sql(file As String, statements As String) As String
        Dim start As New ProcessStartInfo("sqlite3", "-cmd "".timeout 20000"" """ & file & """") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(start)
            p.StandardInput.Write(statements)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            Dim errors As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("sqlite3: " & errors)
            Return output
        End Using
    End Function
End Module
