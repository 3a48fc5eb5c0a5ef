''' <summary>
''' Runs the built LogdateiChecker.exe in a temporary folder of its own, as the program reads
''' config.ini from its own folder.
''' </summary>
Public Class ProgramTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "LogdateiChecker-" & Guid.NewGuid().ToString("N"))
    Private program As Process

    Public Sub New()
        Directory.CreateDirectory(folder)
        For Each file In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            If file.EndsWith(".dll") OrElse Path.GetFileName(file).StartsWith("LogdateiChecker.exe") Then IO.File.Copy(file, Path.Combine(folder, Path.GetFileName(file)))
        Next
    End Sub

    Private Sub Start(config As String)
        IO.File.WriteAllText(Path.Combine(folder, "config.ini"), config)
        program = Process.Start(Path.Combine(folder, "LogdateiChecker.exe"))
    End Sub

    ''' <summary>Writes a log file of the given lines and returns its path.</summary>
    Private Function Log(name As String, ParamArray lines As String()) As String
        IO.File.WriteAllLines(Path.Combine(folder, name), lines)
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>Writes a Programmstart script that adds its name as a line to the file "marks".</summary>
    Private Function Script(name As String) As String
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllText(file, $"#!/bin/sh{vbLf}echo {name} >> ""{Path.Combine(folder, "marks")}""{vbLf}")
        Process.Start("chmod", $"+x ""{file}""").WaitForExit()
        Return file
    End Function

    ''' <summary>Sets up a running service of the stand-in in stubs/ on the given computer.</summary>
    Private Sub Service(computer As String, name As String)
        Directory.CreateDirectory(Path.Combine(folder, "services", computer))
        IO.File.WriteAllText(Path.Combine(folder, "services", computer, name), "Running" & vbLf)
    End Sub

    ''' <summary>The lines of a file in the program's folder; none where there is no file.</summary>
    Private Function Lines(ParamArray parts As String()) As String()
        Dim file As String = Path.Combine({folder}.Concat(parts).ToArray())
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    Private Sub WaitUntil(condition As Func(Of Boolean))
        Dim deadline As DateTime = DateTime.UtcNow.AddSeconds(30)
        While Not condition() AndAlso DateTime.UtcNow < deadline
            ' Now and then Xvfb refuses a new program its display ("Could not open display") and
            ' the program ends at once; it is then started again. It never ends by itself otherwise.
            If program.HasExited Then program = Process.Start(program.StartInfo)
            Thread.Sleep(100)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If program IsNot Nothing AndAlso Not program.HasExited Then program.Kill()
        program?.WaitForExit()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub RestartsLocalServerWhenATermTurnsUpInTheLastLines()
        Dim logFile As String = Log("server.log", "Start", "Verbindung verloren: error 42", "Ende")
        Service(Environment.MachineName, "DienstA")
        Service(Environment.MachineName, "DienstB")
        Start($"[Global]
LogCheckInterval=500
[Server:localhost]
LogFilePath_1={logFile}
NumberOfLines_1=2
SearchTerms_1=Timeout, ERROR
ServicesToRestart=DienstA, Fehlt, DienstB
Programmstart={Script("start.sh")}")

        WaitUntil(Function() Lines("services", Environment.MachineName, "DienstB").Length = 3)
        Assert.Equal({"start.sh"}, Lines("marks"))
        Assert.False(IO.File.Exists(logFile))
        Assert.Equal({"Running", "Stopped", "Running"}, Lines("services", Environment.MachineName, "DienstA"))
        Assert.Equal({"Running", "Stopped", "Running"}, Lines("services", Environment.MachineName, "DienstB"))
        ' A service that does not exist is only logged.
        Assert.Empty(Lines("services", Environment.MachineName, "Fehlt"))
    End Sub

    <Fact>
    Public Sub RestartsRemoteServerThroughWmi()
        Service("fileserver01", "DienstA")
        Start($"[Global]
LogCheckInterval=500
[Server:fileserver01]
LogFilePath_1={Log("remote.log", "FATAL: kein Speicher")}
NumberOfLines_1=5
SearchTerms_1=fatal
ServicesToRestart=DienstA")

        ' The service takes 7 s to stop: the stop request leaves it "Stop Pending" until then.
        WaitUntil(Function() Lines("services", "fileserver01", "DienstA").Length = 2)
        Dim dienst As String = Path.Combine(folder, "services", "fileserver01", "DienstA")
        IO.File.WriteAllText(dienst, "Running" & vbLf & "Stop Pending" & vbLf)
        Thread.Sleep(7000)
        IO.File.AppendAllText(dienst, "Stopped" & vbLf)
        WaitUntil(Function() Lines("services", "fileserver01", "DienstA").Length = 4)
        Assert.Equal({"Running", "Stop Pending", "Stopped", "Running"}, Lines("services", "fileserver01", "DienstA"))
    End Sub

    <Fact>
    Public Sub EachPassSearchesOnlyTheLastLinesAndRestartsAServerOnce()
        Service(Environment.MachineName, "DienstA")
        Start($"[Global]
LogCheckInterval=500
[Server:localhost]
LogFilePath_1={Log("server.log", "error 1", "error 2", "error 3")}
NumberOfLines_1=3
SearchTerms_1=error
ServicesToRestart=DienstA
Programmstart={Script("start.sh")}
[Server:]
LogFilePath_1={Log("alt.log", "error", "ok", "ok")}
NumberOfLines_1=2
SearchTerms_1=error,
Programmstart={Script("alt.sh")}
[Server:{Environment.MachineName}]
LogFilePath_1={Log("ende.log", "error")}
NumberOfLines_1=1
SearchTerms_1=error
Programmstart={Script("ende.sh")}")

        ' The servers are checked in the order of their sections, so ende.sh ends the first pass.
        ' alt.log's last lines hold no term, and the trailing comma adds no empty one.
        WaitUntil(Function() Lines("marks").Contains("ende.sh"))
        Assert.Equal({"start.sh", "ende.sh"}, Lines("marks"))
        Assert.Equal({"Running", "Stopped", "Running"}, Lines("services", Environment.MachineName, "DienstA"))
    End Sub

    <Fact>
    Public Sub UnparsableIntervalKeepsTheDefault()
        Start($"[Global]
LogCheckInterval=abc
[Server:localhost]
LogFilePath_1={Log("server.log", "error")}
NumberOfLines_1=1
SearchTerms_1=error
Programmstart={Script("start.sh")}")

        WaitUntil(Function() Lines("marks").Length > 0)
        Assert.Equal({"start.sh"}, Lines("marks"))
    End Sub
End Class
