' Stand-in for System.ServiceProcess.ServiceController, the Windows service control manager on
' this computer: the services are the status files of ServiceFiles.
Imports System.Threading

Namespace System.ServiceProcess
    Public Enum ServiceControllerStatus
        Stopped = 1
        StartPending = 2
        StopPending = 3
        Running = 4
        ContinuePending = 5
        PausePending = 6
        Paused = 7
    End Enum

    Public Class ServiceController
        Implements IDisposable

        Private ReadOnly serviceName As String
        Private ReadOnly statusFile As String

        Public Sub New(name As String)
            serviceName = name
            statusFile = ServiceFile(Environment.MachineName, name)
        End Sub

        Public ReadOnly Property Status As ServiceControllerStatus
            Get
                Dim text As String = ReadStatus(statusFile)
                If text Is Nothing Then Throw New InvalidOperationException($"Service '{serviceName}' was not found on computer '{Environment.MachineName}'.")
                Return [Enum].Parse(GetType(ServiceControllerStatus), text, True)
            End Get
        End Property

        Public Sub [Stop]()
            SetStatus(ServiceControllerStatus.Stopped)
        End Sub

        Public Sub Start()
            SetStatus(ServiceControllerStatus.Running)
        End Sub

        ''' <summary>
        ''' Writes the final status at once, whereas the real class only sends the control request
        ''' and the service passes through the pending states.
        ''' </summary>
        Private Sub SetStatus(newStatus As ServiceControllerStatus)
            Dim current = Status ' throws for a service that does not exist
            WriteStatus(statusFile, newStatus.ToString())
        End Sub

        Public Sub WaitForStatus(desiredStatus As ServiceControllerStatus, timeout As TimeSpan)
            Dim deadline As DateTime = DateTime.UtcNow + timeout
            While Status <> desiredStatus
                If DateTime.UtcNow >= deadline Then Throw New TimeoutException($"Service '{serviceName}' did not reach status {desiredStatus}.")
                Thread.Sleep(50)
            End While
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
