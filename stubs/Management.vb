' Stand-in for System.Management, WMI on a remote Windows computer: the computer named in
' \\<server>\root\cimv2 is the folder services/<server> of ServiceFiles, each Win32_Service in
' it a status file.
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management
    Public Class ManagementException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ManagementScope
        Friend ReadOnly Server As String

        Public Sub New(path As String)
            Server = path.TrimStart("\"c).Split("\"c)(0)
        End Sub

        Public Sub Connect()
            ' An unreachable computer raises ManagementException here, whereas real WMI reports
            ' the unavailable RPC server as a COMException.
            If Not Directory.Exists(ComputerFolder(Server)) Then Throw New ManagementException($"The RPC server '{Server}' is unavailable.")
        End Sub
    End Class

    Public Class ObjectQuery
        Public ReadOnly QueryString As String

        Public Sub New(query As String)
            QueryString = query
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly scope As ManagementScope
        Private ReadOnly query As ObjectQuery

        Public Sub New(scope As ManagementScope, query As ObjectQuery)
            Me.scope = scope
            Me.query = query
        End Sub

        ' Finds the service named in the query's Name = '...' literal, undoing its \ escapes.
        Public Function [Get]() As ManagementObjectCollection
            Dim found As New List(Of ManagementObject)()
            ' Only the Name = '...' condition is read, and the class and any other condition are
            ' ignored, whereas WMI evaluates the whole WQL query.
            Dim match As Match = Regex.Match(query.QueryString, "Name\s*=\s*'((?:\\.|[^'\\])*)'", RegexOptions.IgnoreCase)
            If match.Success Then
                Dim statusFile As String = ServiceFile(scope.Server, Regex.Replace(match.Groups(1).Value, "\\(.)", "$1"))
                If File.Exists(statusFile) Then found.Add(New ManagementObject(statusFile))
            End If
            Return New ManagementObjectCollection(found)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Inherits ReadOnlyCollection(Of ManagementObject)
        Implements IDisposable

        Friend Sub New(items As IList(Of ManagementObject))
            MyBase.New(items)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementBaseObject
        Friend ReadOnly Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                ' An unknown property name throws KeyNotFoundException here, whereas WMI throws
                ' ManagementException.
                Return Properties(propertyName)
            End Get
        End Property
    End Class

    Public Class ManagementObject
        Inherits ManagementBaseObject

        Private ReadOnly statusFile As String

        Friend Sub New(statusFile As String)
            Me.statusFile = statusFile
            [Get]()
        End Sub

        ' Reads the service's state again.
        Public Sub [Get]()
            Properties("State") = ReadStatus(statusFile)
        End Sub

        ' Return values as Win32_Service gives them: 0 done, 6 not started, 10 already running.
        Public Function InvokeMethod(methodName As String, inParameters As ManagementBaseObject, options As Object) As ManagementBaseObject
            Dim result As New ManagementBaseObject()
            Dim running As Boolean = ReadStatus(statusFile) = "Running"
            If methodName = "StopService" Then
                result.Properties("ReturnValue") = If(running, 0, 6)
                If running Then WriteStatus(statusFile, "Stopped")
            ElseIf methodName = "StartService" Then
                result.Properties("ReturnValue") = If(running, 10, 0)
                If Not running Then WriteStatus(statusFile, "Running")
            Else
                Throw New ManagementException($"Method '{methodName}' not found.")
            End If
            Return result
        End Function
    End Class
End Namespace
