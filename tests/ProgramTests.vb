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

    Private Function Marks() As String()
        Dim file As String = Path.Combine(folder, "marks")
        Return If(IO.File.Exists(file), IO.File.ReadAllLines(file), New String() {})
    End Function

    Private Shared Sub WaitUntil(condition As Func(Of Boolean))
        Dim deadline As DateTime = DateTime.UtcNow.AddSeconds(60)
        While Not condition() AndAlso DateTime.UtcNow < deadline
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
        Start($"[Global]
LogCheckInterval=500
[Server:localhost]
LogFilePath_1={logFile}
NumberOfLines_1=2
SearchTerms_1=Timeout, ERROR
Programmstart={Script("start.sh")}")

        WaitUntil(Function() Marks().Length > 0 AndAlso Not IO.File.Exists(logFile))
        Assert.Equal({"start.sh"}, Marks())
        Assert.False(IO.File.Exists(logFile))
    End Sub
End Class
