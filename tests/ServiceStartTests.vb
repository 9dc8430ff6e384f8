Imports System.Diagnostics
Imports System.IO
Imports Xunit

Public Class ServiceStartTests
    ''' <summary>
    ''' Starts the built service as the README does, with a one-second interval: its first tick
    ''' reaches the database connection, which fails here (the connection string's keywords are
    ''' hidden), so the failure is in the event log and the service ends with exit code 1.
    ''' </summary>
    <Fact>
    Public Sub FirstTickReachesTheDatabaseAndEndsWithExitCode1()
        Dim binDir As String = AppDomain.CurrentDomain.BaseDirectory
        Dim runDir As String = Path.Combine(Path.GetTempPath(), "sellavik-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(runDir)
        For Each f In Directory.GetFiles(binDir, "*.dll").Concat({Path.Combine(binDir, "App.exe")})
            File.Copy(f, Path.Combine(runDir, Path.GetFileName(f)))
        Next
        File.WriteAllText(Path.Combine(runDir, "App.exe.config"), File.ReadAllText(Path.Combine(binDir, "App.exe.config")).Replace("""intervalSeconds"" value=""300""", """intervalSeconds"" value=""1"""))
        Dim start As New ProcessStartInfo("mono-service", "--debug -l:service.lock App.exe") With {.WorkingDirectory = runDir, .UseShellExecute = False}
        start.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Path.Combine(runDir, "log")
        Using service = Process.Start(start)
            Assert.True(service.WaitForExit(60000), "the service did not end")
            Assert.Equal(1, service.ExitCode)
        End Using
        Dim entries As String = String.Join("", Directory.GetFiles(Path.Combine(runDir, "log"), "*.log", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f)))
        Assert.Contains("Source: SellaVik", entries)
        Assert.Contains("initialization string", entries)
    End Sub
End Class
