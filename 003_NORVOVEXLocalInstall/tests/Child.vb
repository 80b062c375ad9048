Imports System.IO

''' <summary>
''' The program works beside Application.StartupPath, the folder of the process's first assembly
''' (under a test runner, the runner's own folder). So a test copies this assembly, with the
''' program, into a folder of its own and runs one of its Public Shared Subs there in a new process.
''' Started with no steps to run, it stands in for a program that is launched and records its start.
''' </summary>
Public Module Child

    Public Function Main() As Integer
        Dim steps As String = Environment.GetEnvironmentVariable("TEST_STEPS")
        If String.IsNullOrEmpty(steps) Then
            File.AppendAllText(Path.Combine(Application.StartupPath, "ran.log"), Path.GetFileName(Application.ExecutablePath) & " " & Command() & vbLf)
            Return 0
        End If
        Try
            Dialogs.OnOwnThread(Sub() GetType(Child).Assembly.GetTypes().Select(Function(c) c.GetMethod(steps)).First(Function(m) m IsNot Nothing).Invoke(Nothing, Nothing))
            Return 0
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
            Return 1
        End Try
    End Function

    ''' <summary>Copies this test folder into Dir, keeping what is there, and runs Exe there with Arguments.</summary>
    Public Function Run(dir As String, exe As String, arguments As String, Optional steps As String = "") As String
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        For Each d As String In Directory.GetDirectories(bin, "*", SearchOption.AllDirectories)
            Directory.CreateDirectory(Path.Combine(dir, d.Substring(bin.Length)))
        Next
        For Each f As String In Directory.GetFiles(bin, "*", SearchOption.AllDirectories)
            If Not File.Exists(Path.Combine(dir, f.Substring(bin.Length))) Then File.Copy(f, Path.Combine(dir, f.Substring(bin.Length)))
        Next
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(dir, exe) & """ " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("TEST_STEPS") = steps
        info.EnvironmentVariables("HOME") = dir
        Using p As Process = Process.Start(info)
            If Not p.WaitForExit(120000) Then p.Kill()
            Dim output As String = p.StandardOutput.ReadToEnd()
            If p.ExitCode <> 0 Then Throw New Xunit.Sdk.XunitException(output)
            Return output
        End Using
    End Function

    ''' <summary>Fixture data straight through SQLite, values as parameters.</summary>
    Public Sub Sql(database As String, text As String, ParamArray values() As Object)
        Using connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & database)
            connection.Open()
            Using command As Mono.Data.Sqlite.SqliteCommand = connection.CreateCommand()
                command.CommandText = text
                For Each value As Object In values
                    command.Parameters.Add(New Mono.Data.Sqlite.SqliteParameter With {.Value = value})
                Next
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Module
