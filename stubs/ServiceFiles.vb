' Stand-in for the services of a Windows computer: each service is the file
' services/<computer>/<service> in the program's folder, whose last line is its status.
Imports System.IO

Friend Module ServiceFiles
    Friend Function ComputerFolder(computer As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "services", computer)
    End Function

    Friend Function ServiceFile(computer As String, service As String) As String
        Return Path.Combine(ComputerFolder(computer), service)
    End Function

    ' Returns Nothing for a service without a file.
    Friend Function ReadStatus(statusFile As String) As String
        If Not File.Exists(statusFile) Then Return Nothing
        Return File.ReadAllLines(statusFile).Last(Function(l) l.Trim() <> "").Trim()
    End Function

    ' Appends the new status, so the file keeps the service's history.
    Friend Sub WriteStatus(statusFile As String, status As String)
        File.AppendAllText(statusFile, status & Environment.NewLine)
    End Sub
End Module
