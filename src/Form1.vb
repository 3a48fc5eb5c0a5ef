Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.ServiceProcess
Imports System.Management
Imports System.Text.RegularExpressions

Public Class Form1
    Public ueberpruefungen As Integer = 0
    Public diensteneustart As Integer = 0
    Public arbeitet As Boolean = False

    Private Class LogConfig
        Public LogFilePath As String
        ''' <summary>
        ''' Stays 0 when no valid NumberOfLines_ key follows the LogFilePath_ key. ReadLastLines
        ''' then returns no lines, and this log can never trigger a restart.
        ''' </summary>
        Public NumberOfLines As Integer
        Public SearchTerms As List(Of String)
    End Class

    Private Class ServerConfig
        Public ServerName As String
        Public LogConfigurations As New List(Of LogConfig)()
        Public ServicesToRestart As New List(Of String)()
        Public ProgrammStartPfad As String = ""
    End Class
    ''' <summary>
    ''' The key is the section name with the default, case-sensitive comparer, so "srv01" and
    ''' "SRV01" become two separate servers.
    ''' </summary>
    Private ReadOnly ServerConfigurations As New Dictionary(Of String, ServerConfig)()
    Private LogCheckInterval As Integer = 5000 ' Standardintervall in Millisekunden

    Private WithEvents LogCheckTimer As New System.Windows.Forms.Timer()
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label_start.Text = Now().ToString
        LoadConfiguration("config.ini")
        ' The interval is set after LoadConfiguration so that a configured LogCheckInterval takes
        ' effect.
        LogCheckTimer.Interval = LogCheckInterval
        LogCheckTimer.Start()
        ' The "/" operator divides as floating point, so 2500 ms is shown as 2.5.
        LogOutputTextBox.AppendText($"[{Now}] Anwendung gestartet. Überprüfe Logdateien alle {LogCheckInterval / 1000} Sekunden.{Environment.NewLine}")
    End Sub

    Private Sub LoadConfiguration(filePath As String)
        ' The current directory is set to the program folder so that the relative path read by
        ' File.ReadLines is the same file as configFilePath.
        Directory.SetCurrentDirectory(Application.StartupPath)
        ' Die Datei liegt im selben Verzeichnis wie das Programm
        Dim configFilePath As String = Path.Combine(Application.StartupPath, filePath)

        ' Überprüfen, ob der Pfad korrekt ist
        Dim baseDirectory As New Uri(Application.StartupPath & Path.DirectorySeparatorChar) ' DirectorySeparatorChar verwenden, um sicherzustellen, dass es korrekt ist
        ' The IsBaseOf check fails for a filePath that is rooted or climbs out with "..".
        Dim config As New Uri(configFilePath)

        ' Überprüfe, ob der Pfad eine gültige Datei im aktuellen Verzeichnis ist
        If Not baseDirectory.IsBaseOf(config) Then
            MessageBox.Show("Ungültiger Pfad: Die Datei config.ini muss im Programmverzeichnis liegen.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            If Not File.Exists(configFilePath) Then
                MessageBox.Show($"Konfigurationsdatei '{configFilePath}' nicht gefunden.", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)

            Else
                Dim currentServer As ServerConfig = Nothing

                ' Lesen der Konfigurationsdatei
                For Each line In File.ReadLines(filePath)
                    line = line.Trim()
                    ' A "[Global]" header is skipped but does not reset currentServer.
                    ' LogCheckInterval is therefore read only before the first server section;
                    ' after one, it falls into the server branch as an unknown key and is ignored.
                    If Not String.IsNullOrWhiteSpace(line) AndAlso Not line.StartsWith(";") AndAlso Not line.StartsWith("[Global]") Then
                        ' "[Server:" is 8 characters; Length - 9 also drops the closing bracket.
                        ' For example, "[Server:srv01]" (14 characters) gives Substring(8, 5) =
                        ' "srv01".
                        If line.StartsWith("[Server:") AndAlso line.EndsWith("]") Then
                            ' Neuer Server-Abschnitt
                            Dim serverName As String = line.Substring(8, line.Length - 9)
                            ' A repeated section name adds to the existing ServerConfig instead of
                            ' replacing it.
                            If ServerConfigurations.ContainsKey(serverName) Then
                                currentServer = ServerConfigurations(serverName)
                            Else
                                currentServer = New ServerConfig() With {.ServerName = serverName, .ServicesToRestart = New List(Of String)()}
                                ServerConfigurations.Add(serverName, currentServer)
                            End If
                        ElseIf currentServer IsNot Nothing Then
                            ' Mandanten-spezifische Log-Konfiguration oder allgemeine Dienste
                            Dim parts As String() = line.Split(New Char() {"="c}, 2)
                            ' The split is limited to 2 parts, so a value may itself contain "=".
                            If parts.Length = 2 Then
                                Dim configKey As String = parts(0).Trim()
                                Dim configValue As String = parts(1).Trim()

                                ' The text after "LogFilePath_" is ignored. NumberOfLines_ and
                                ' SearchTerms_ always bind to the most recently added log of the
                                ' current server, so key order matters.
                                If configKey.StartsWith("LogFilePath_") Then
                                    ' Neuer Logdatei-Pfad für den aktuellen Server
                                    Dim newLogConfig As New LogConfig() With {.LogFilePath = configValue, .SearchTerms = New List(Of String)()}
                                    currentServer.LogConfigurations.Add(newLogConfig)
                                ElseIf configKey.StartsWith("NumberOfLines_") Then
                                    ' Anzahl der zu prüfenden Zeilen für die zuletzt hinzugefügte Logdatei des aktuellen Servers
                                    Dim numLines As Integer
                                    ' A value that does not parse leaves NumberOfLines unchanged.
                                    If Integer.TryParse(configValue, numLines) AndAlso currentServer.LogConfigurations.Count > 0 Then
                                        currentServer.LogConfigurations.Last().NumberOfLines = numLines
                                    End If
                                ElseIf configKey.StartsWith("SearchTerms_") Then
                                    ' Suchbegriffe für die zuletzt hinzugefügte Logdatei des aktuellen Servers
                                    If currentServer.LogConfigurations.Count > 0 Then
                                        ' Terms are split on commas and trimmed. An empty entry,
                                        ' for example from a trailing comma, is dropped, as
                                        ' IndexOf would find "" in every line.
                                        currentServer.LogConfigurations.Last().SearchTerms.AddRange(configValue.Split(New Char() {","c}).Select(Function(s) s.Trim()).Where(Function(s) s <> ""))
                                    End If
                                ElseIf configKey = "ServicesToRestart" Then
                                    ' Dienste zum Neustart (können auch in der globalen Sektion sein, werden hier aber dem aktuellen Server zugeordnet)
                                    currentServer.ServicesToRestart.AddRange(configValue.Split(New Char() {","c}).Select(Function(s) s.Trim()))
                                ElseIf configKey = "Programmstart" Then
                                    ' Programmstart-Pfad
                                    currentServer.ProgrammStartPfad = configValue
                                End If
                            End If
                        ElseIf line.StartsWith("LogCheckInterval=") Then
                            ' Allgemeine Einstellung (falls vorhanden)
                            Dim parts As String() = line.Split(New Char() {"="c}, 2)
                            If parts.Length = 2 Then
                                ' A value that does not parse leaves the 5000 default.
                                Dim interval As Integer
                                If Integer.TryParse(parts(1).Trim(), interval) Then LogCheckInterval = interval
                            End If
                        End If
                    End If
                Next
                'wenn vorhanden binden
                For Each serverEntry In ServerConfigurations
                    Dim server = serverEntry.Value
                    ' Log-Konfigurationen sind bereits in server.LogConfigurations
                    For Each logConfiguration In server.LogConfigurations
                    Next
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Windows Forms timer raises Tick on the UI thread. All sleeps and service waits (up to 30
    ''' s per service) block the form meanwhile.
    ''' </summary>
    Private Sub LogCheckTimer_Tick(sender As Object, e As EventArgs) Handles LogCheckTimer.Tick
        CheckLogs() ' Log-Überprüfung im selben Thread ausführen
    End Sub

    Private Sub CheckLogs()
        'hole alle mandanten ab 
        'pruefe ob mendant eintraege hat
        'wenn ja gucke in welchem server -> log pfad angegeben ist der mandant
        'wenn ja gefunden dann 
        'eintrag gefunden -> server readlast x lines  check ob suchtext existiert
        'wenn suchtext existiert 
        'dienst restart
        'alles hoch

        If Not arbeitet Then
            arbeitet = True
            ueberpruefungen += 1

            ' Durchlaufe alle konfigurierten Server
            For Each serverEntry In ServerConfigurations
                Dim serverKey As String = serverEntry.Key ' Schlüssel des Servers
                Dim server As ServerConfig = serverEntry.Value
                Dim neugestartet As Boolean = False

                ' Überprüfungsmeldung mit Servernamen am Anfang
                If CheckBox_log.Checked Then LogMessage($"[{Now}] Überprüfe Server: [Server:{serverKey}]")

                ' Durchlaufe alle Log-Konfigurationen für den aktuellen Server
                For Each logConfiguration In server.LogConfigurations
                    If CheckBox_log.Checked Then LogMessage($"[{Now}] Überprüfe Mandant: [Mandant:{server.ServerName}], Logdatei: '{logConfiguration.LogFilePath}'")

                    ' Überprüfe, ob die Datei existiert
                    If Not File.Exists(logConfiguration.LogFilePath) Then
                        LogMessage($"[{Now}] FEHLER -->  Datei '{logConfiguration.LogFilePath}' auf Server '{server.ServerName}' nicht gefunden oder erreichbar!")
                        ' 0 To 150 is 151 rounds of 5 ms, about 0.75 s in total. DoEvents keeps
                        ' the form responsive during the wait.
                        For i = 0 To 30 * 5 ' kurz warten
                            Thread.Sleep(5) ' Wartet 5 Millisekunden
                            System.Windows.Forms.Application.DoEvents()
                        Next
                        ' This leaves the log loop, so the remaining log files of the same server
                        ' are not checked in this pass.
                        Exit For ' Weiter mit dem nächsten Server, wenn die aktuelle Logdatei nicht existiert
                    End If

                    ' Lese die letzten 'NumberOfLines' Zeilen
                    Dim lastLines As List(Of String) = ReadLastLines(logConfiguration.LogFilePath, logConfiguration.NumberOfLines)

                    ' Überprüfe die gelesenen Zeilen auf Suchbegriffe
                    For Each logLine In lastLines
                        For Each searchTerm In logConfiguration.SearchTerms
                            ' Ordinal, case-insensitive substring match.
                            If logLine.IndexOf(searchTerm, StringComparison.OrdinalIgnoreCase) >= 0 Then
                                LogMessage($"[{Now}] FEHLER gefunden! Eintrag '{searchTerm}' in Datei '{logConfiguration.LogFilePath}' auf Server '{server.ServerName}' gefunden. Zeile: {logLine.Trim()}")

                                ' Führe die Dienstaktionen für den aktuellen Server aus
                                PerformServiceAction(server.ServicesToRestart, server.ServerName, "Stop")
                                ' Eine kurze Verzögerung, um sicherzustellen, dass der Prozess heruntergefahren ist, bevor wir starten
                                Thread.Sleep(500)

                                ' Versuche, die konfigurierten Programme zu starten
                                If Not String.IsNullOrEmpty(server.ProgrammStartPfad) Then
                                    Try
                                        LogMessage($"[{Now}] Führe Programmstart aus: '{server.ProgrammStartPfad}' auf Server '{server.ServerName}'...")
                                        ' Process.Start launches on the machine running this form,
                                        ' even when the section names a remote server.
                                        Process.Start(server.ProgrammStartPfad)
                                        LogMessage($"[{Now}] Programmstart erfolgreich ausgeführt.")
                                    Catch ex As Exception
                                        LogMessage($"[{Now}] FEHLER beim Ausführen von Programmstart '{server.ProgrammStartPfad}': {ex.Message} (Auch Berechtigungen prüfen!)")
                                    End Try
                                End If


                                ' Versuche, das Log-File zu löschen
                                LogMessage($"[{Now}] Versuche, Logdateien auf Server '{server.ServerName}' zu löschen...")
                                Dim deletedFiles = New List(Of String)()
                                Dim deletionErrors = New List(Of String)()
                                ' Deletes every configured log of this server, not only the file
                                ' that matched. It runs between Stop and Start, while the services
                                ' are stopped.
                                For Each deleteConfiguration In server.LogConfigurations
                                    Try
                                        If File.Exists(deleteConfiguration.LogFilePath) Then
                                            File.Delete(deleteConfiguration.LogFilePath)
                                            deletedFiles.Add(deleteConfiguration.LogFilePath) ' Hinzufügen zur erfolgreichen Löschliste
                                            LogMessage($"[{Now}] Logdatei '{deleteConfiguration.LogFilePath}' auf Server '{server.ServerName}' gelöscht.")
                                        Else
                                            LogMessage($"[{Now}] Logdatei '{deleteConfiguration.LogFilePath}' auf Server '{server.ServerName}' nicht gefunden.")
                                        End If
                                    Catch ex As Exception
                                        deletionErrors.Add($"Fehler beim Löschen von '{deleteConfiguration.LogFilePath}': {ex.Message}") ' Hinzufügen zur Fehlerliste
                                        LogMessage($"[{Now}] Fehler beim Löschen der Logdatei '{deleteConfiguration.LogFilePath}' auf Server '{server.ServerName}': {ex.Message}")
                                    End Try
                                Next

                                ' Fasse die Ergebnisse der Löschvorgänge zusammen
                                If deletedFiles.Count > 0 Then
                                    LogMessage($"[{Now}] Folgende Logdateien auf Server '{server.ServerName}' wurden gelöscht: {String.Join(", ", deletedFiles)}")
                                End If
                                If deletionErrors.Count > 0 Then
                                    LogMessage($"[{Now}] Fehler beim Löschen folgender Logdateien auf Server '{server.ServerName}': {String.Join(Environment.NewLine & "  - ", deletionErrors)}")
                                End If

                                ' Starte die Dienste für den aktuellen Server wieder
                                PerformServiceAction(server.ServicesToRestart, server.ServerName, "Start")

                                ' One match restarts the server once in this pass: the loops over
                                ' its search terms, lines and log files end here.
                                neugestartet = True
                                Exit For
                            End If
                        Next
                        If neugestartet Then Exit For
                    Next
                    If neugestartet Then Exit For
                Next
            Next
            Label_ueberpruefungen.Text = ueberpruefungen
            arbeitet = False
        End If
    End Sub

    ''' <summary>
    ''' Returns up to numberOfLines non-empty lines, oldest first. An error is logged, and no line
    ''' is returned for it.
    ''' </summary>
    Private Function ReadLastLines(filePath As String, numberOfLines As Integer) As List(Of String)
        Dim lines As New List(Of String)()
        Try
            ' FileShare.ReadWrite allows reading while another process keeps the file open for
            ' writing.
            Using fs As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Const CHUNK_SIZE As Integer = 4096 ' 4KB pro Leseeinheit
                Dim fileLength As Long = fs.Length
                Dim currentPosition As Long = 0
                Dim linesRead As Integer = 0

                ' Lese die Datei rückwärts in Blöcken
                While currentPosition < fileLength AndAlso linesRead < numberOfLines
                    Dim chunkSize As Long = Math.Min(fileLength - currentPosition, CHUNK_SIZE)
                    ' Reads the file backwards in 4096-byte chunks. For a 10000-byte file without line feeds:
                    ' offset -4096 reads bytes 5904–9999, then -8192 reads 1808–5903, then a
                    ' 1808-byte chunk at -10000 reads 0–1807.
                    fs.Seek(-currentPosition - chunkSize, SeekOrigin.End)
                    ' VB array bounds are upper indexes, hence chunkSize - 1 for chunkSize
                    ' bytes.
                    Dim bytes(chunkSize - 1) As Byte
                    fs.Read(bytes, 0, chunkSize)
                    ' Unless the chunk starts the file, the bytes up to its first line feed may
                    ' end a line that begins before it: they are read again with the next chunk,
                    ' so lines and characters across the border stay whole.
                    Dim skip As Integer = If(currentPosition + chunkSize < fileLength, Array.IndexOf(bytes, CByte(10), 0, CInt(chunkSize) - 1) + 1, 0)

                    Dim chunk As String = Encoding.UTF8.GetString(bytes, skip, chunkSize - skip)
                    Dim rawLines As String() = chunk.Split(New String() {vbCrLf, vbCr, vbLf}, StringSplitOptions.None)

                    ' Füge die gelesenen Zeilen an den Anfang der Liste ein (in umgekehrter Reihenfolge)
                    For i As Integer = rawLines.Length - 1 To 0 Step -1
                        ' Empty strings are skipped, so blank lines and the final line break
                        ' do not count towards numberOfLines.
                        If Not String.IsNullOrEmpty(rawLines(i)) AndAlso linesRead < numberOfLines Then
                            lines.Insert(0, rawLines(i))
                            linesRead += 1
                        End If
                    Next
                    currentPosition += chunkSize - skip
                End While

                ' Stelle sicher, dass wir nicht mehr Zeilen als gefordert zurückgeben
                While lines.Count > numberOfLines
                    lines.RemoveAt(0) ' Entferne die ältesten Zeilen
                End While
            End Using
        Catch ex As FileNotFoundException
            ' Datei nicht gefunden
            LogMessage($"[{Now}] Datei nicht gefunden: {filePath}")
        Catch ex As Exception
            ' Allgemeine Fehlerbehandlung
            LogMessage($"[{Now}] Fehler: beim Lesen der Datei: {filePath} - {ex.Message}")
        End Try
        Return lines
    End Function

    Private Sub PerformServiceAction(serviceNames As List(Of String), serverName As String, action As String)
        ' Austausch von Stop und Start

        'zählen (ein Neustart ruft Stop und Start auf und zählt einmal)
        If action.ToLower() = "start" Then diensteneustart += 1

        ' A section name that is empty, "localhost" or this machine's name (case-insensitive) uses
        ' ServiceController. Any other name goes through WMI.
        If String.IsNullOrEmpty(serverName) OrElse serverName.ToLower() = "localhost" Or serverName.ToLower = My.Computer.Name.ToLower Then
            ' Lokaler Server oder localhost explizit angegeben
            For Each serviceName In serviceNames
                Try
                    Using service As New ServiceController(serviceName)
                        If action.ToLower() = "stop" Then
                            If service.Status = ServiceControllerStatus.Running Then
                                LogMessage($"[{Now}] Versuche, Dienst '{serviceName}' auf lokalem Server zu stoppen...")
                                service.Stop()
                                ' On timeout WaitForStatus throws. The catch below logs it, and
                                ' the loop goes on with the next service.
                                service.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                                LogMessage($"[{Now}] Dienst '{serviceName}' auf lokalem Server wurde erfolgreich gestoppt.")
                            Else
                                LogMessage($"[{Now}] Dienst '{serviceName}' auf lokalem Server ist nicht im Status 'Running'. Aktueller Status: {service.Status}")
                            End If
                        ElseIf action.ToLower() = "start" Then
                            ' Starts only from Stopped. If the stop did not complete within its 30
                            ' s wait (for example, the service is still StopPending), the start is
                            ' skipped and only logged.
                            If service.Status = ServiceControllerStatus.Stopped Then
                                LogMessage($"[{Now}] Versuche, Dienst '{serviceName}' auf lokalem Server zu starten...")
                                service.Start()
                                service.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                                LogMessage($"[{Now}] Dienst '{serviceName}' auf lokalem Server wurde erfolgreich gestartet.")
                            Else
                                LogMessage($"[{Now}] Dienst '{serviceName}' auf lokalem Server ist nicht im Status 'Stopped'. Aktueller Status: {service.Status}")
                            End If
                        End If
                    End Using
                Catch ex As InvalidOperationException
                    LogMessage($"[{Now}] Fehler beim Ausführen der Aktion '{action}' für Dienst '{serviceName}' auf lokalem Server: Dienst nicht gefunden oder Zugriff verweigert.")
                Catch ex As Exception
                    LogMessage($"[{Now}] Unerwarteter Fehler beim Ausführen der Aktion '{action}' für Dienst '{serviceName}' auf lokalem Server: {ex.Message}")
                End Try
            Next
        Else
            ' Remote-Server
            For Each serviceName In serviceNames
                Try
                    LogMessage($"[{Now}] Versuche, WMI-Scope für Server: '{serverName}' zu erstellen...")
                    ' No ConnectionOptions are given, so the connection uses the credentials of
                    ' the running user.
                    Dim scope As New ManagementScope($"\\{serverName}\root\cimv2")
                    scope.Connect()
                    ' Escapes backslash and single quote for the WQL string literal, e.g. a'b
                    ' becomes a\'b.
                    Dim escapedServiceName As String = serviceName.Replace("\", "\\").Replace("'", "\'")
                    Dim query As New ObjectQuery($"SELECT * FROM Win32_Service WHERE Name = '{escapedServiceName}'")
                    Dim searcher As New ManagementObjectSearcher(scope, query)
                    Dim services As ManagementObjectCollection = searcher.Get()

                    If services.Count > 0 Then
                        For Each svcObject As ManagementObject In services
                            ' State is compared in lower case. Pending states match neither
                            ' "running" nor "stopped" and are only logged.
                            Dim status As String = svcObject("State").ToString().ToLower()
                            If action.ToLower() = "stop" Then
                                If status = "running" Then
                                    LogMessage($"[{Now}] Versuche, Dienst '{serviceName}' auf Server '{serverName}' zu stoppen...")
                                    Dim result As ManagementBaseObject = svcObject.InvokeMethod("StopService", Nothing, Nothing)
                                    ' A ReturnValue of 0 means success for Win32_Service methods.
                                    If result("ReturnValue").ToString() = "0" Then
                                        ' StopService returns once the request is accepted. After
                                        ' 5 s the wait goes on while State is not yet "Stopped", 30 s
                                        ' at most as on the local server, as the later Start acts
                                        ' only on a stopped service.
                                        Dim deadline As DateTime = Now.AddSeconds(30)
                                        Thread.Sleep(5000)
                                        svcObject.Get()
                                        While svcObject("State").ToString().ToLower() <> "stopped" AndAlso Now < deadline
                                            Thread.Sleep(500)
                                            svcObject.Get()
                                        End While
                                        LogMessage($"[{Now}] Dienst '{serviceName}' auf Server '{serverName}' wurde erfolgreich gestoppt.")
                                    Else
                                        LogMessage($"[{Now}] Fehler beim Stoppen des Dienstes '{serviceName}' auf Server '{serverName}'. Rückgabewert: {result("ReturnValue")}")
                                    End If
                                Else
                                    LogMessage($"[{Now}] Dienst '{serviceName}' auf Server '{serverName}' ist nicht im Status 'Running'. Aktueller Status: {status}")
                                End If
                            ElseIf action.ToLower() = "start" Then
                                If status = "stopped" Then
                                    LogMessage($"[{Now}] Versuche, Dienst '{serviceName}' auf Server '{serverName}' zu starten...")
                                    Dim result As ManagementBaseObject = svcObject.InvokeMethod("StartService", Nothing, Nothing)
                                    If result("ReturnValue").ToString() = "0" Then
                                        LogMessage($"[{Now}] Dienst '{serviceName}' auf Server '{serverName}' wurde erfolgreich gestartet.")
                                    Else
                                        LogMessage($"[{Now}] Fehler beim Starten des Dienstes '{serviceName}' auf Server '{serverName}'. Rückgabewert: {result("ReturnValue")}")
                                    End If
                                Else
                                    LogMessage($"[{Now}] Dienst '{serviceName}' auf Server '{serverName}' ist nicht im Status 'Stopped'. Aktueller Status: {status}")
                                End If
                            End If
                        Next
                    Else
                        LogMessage($"[{Now}] Dienst '{serviceName}' auf Server '{serverName}' nicht gefunden.")
                    End If
                    services.Dispose()
                    searcher.Dispose()
                Catch ex As ManagementException
                    LogMessage($"[{Now}] Fehler bei der WMI-Verbindung oder -Abfrage auf Server '{serverName}': {ex.Message}")
                Catch ex As Exception
                    LogMessage($"[{Now}] Unerwarteter Fehler beim Ausführen der Aktion '{action}' für Dienst '{serviceName}' auf Server '{serverName}': {ex.Message}")
                End Try
            Next
        End If

        label_diensteneustart.Text = diensteneustart

    End Sub

    Private Sub LogMessage(message As String)
        ' Schreibt eine formatierte Nachricht in die Log-Textbox
        If LogOutputTextBox.InvokeRequired Then
            ' Invoke runs AppendLog on the UI thread and waits for it to finish.
            LogOutputTextBox.Invoke(New Action(Of String)(AddressOf AppendLog), message)
        Else
            AppendLog(message)
        End If
    End Sub

    Private Sub AppendLog(message As String)
        ' Fügt eine Nachricht zur Log-Textbox hinzu und scrollt nach unten
        LogOutputTextBox.AppendText(message & Environment.NewLine)
        ' Scrolls so the newest line stays visible.
        LogOutputTextBox.ScrollToCaret()
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Stoppt den Timer beim Schließen der Anwendung
        LogCheckTimer.Stop()
    End Sub

    Private Function GetLogNameKey(logPath As String, mandant As String, counter As Integer) As String
        ' Order matters: "visjobprocessor" is also contained in "visjobprocessorft", so the FT
        ' test must come first.
        If logPath.ToLower().Contains("solr.log") Then
            Return $"LogFilePath_{mandant}_Solr"
        ElseIf logPath.ToLower().Contains("visjobprocessorft") Then
            Return $"LogFilePath_{mandant}_JobProcessorFT"
        ElseIf logPath.ToLower().Contains("visjobprocessor") Then
            Return $"LogFilePath_{mandant}_JobProcessorBase"
        Else
            Return $"LogFilePath_{mandant}_{counter}"
        End If
    End Function
    Private Function ExtractTenantName(pfad As String) As String
        ' RegEx-Muster zur Extraktion des Mandantennamens
        Dim reg As New Regex("VISJobProcessorFT_(.+?)(Ref|Prod)?\d+_Logs\\VISJobProcessor\.log", RegexOptions.IgnoreCase)
        Dim match = reg.Match(pfad)

        If match.Success Then
            Return match.Groups(1).Value
        Else
            ' Alternative Extraktionsmuster (falls die erste nicht funktioniert)
            match = Regex.Match(pfad, "VISJobProcessorFT_(.+)", RegexOptions.IgnoreCase)
            If match.Success Then
                Return match.Groups(1).Value
            Else
                ' The "|" separates the whole pattern, so a path matched only by "-Search" leaves
                ' group 1 empty and the result is "".
                match = Regex.Match(pfad, "VIS_(.+?)_REF|-Search", RegexOptions.IgnoreCase)
                If match.Success Then
                    Return match.Groups(1).Value.Replace("_REF", "")
                End If
            End If
        End If

        Return String.Empty ' Wenn kein Mandantenname gefunden wird
    End Function

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        Dim url As String = "https://www.autor.example"
        Try
            Process.Start(url)
        Catch ex As Exception
            MessageBox.Show("Fehler beim Öffnen der Webseite: " & ex.Message)
        End Try
    End Sub
End Class
