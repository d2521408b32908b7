' Stand-in for the Windows service manager, where there is none (Mono on Linux throws
' NotImplementedException from every member of its ServiceController). Only the members that
' AdminSystem calls. Each service is one line "<name>|<status>" of services.txt in the current
' folder (stubs/layout seeds it); a change is written at once. Like the service manager's own,
' a controller keeps the status it first read until Refresh.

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
    Private Const mcstrStateFile As String = "services.txt"
    Private ReadOnly mstrName As String
    Private mnStatus As ServiceControllerStatus?

    Public Sub New(ByVal name As String)
        mstrName = name
    End Sub

    ''' <summary>The next read of Status reads the file again.</summary>
    Public Sub Refresh()
        mnStatus = Nothing
    End Sub

    ''' <summary>The name it was made with; like Status, a name not in the file is not found.</summary>
    Public ReadOnly Property DisplayName As String
        Get
            Dim leStatus As ServiceControllerStatus = Query()
            Return mstrName
        End Get
    End Property

    Public ReadOnly Property Status As ServiceControllerStatus
        Get
            If Not mnStatus.HasValue Then mnStatus = Query()
            Return mnStatus.Value
        End Get
    End Property

    Private Function Query() As ServiceControllerStatus
        For Each lstrLine As String In File.ReadAllLines(mcstrStateFile)
            Dim lastrParts() As String = lstrLine.Split("|"c)
            If lastrParts(0) = mstrName Then Return CType([Enum].Parse(GetType(ServiceControllerStatus), lastrParts(1)), ServiceControllerStatus)
        Next
        Throw New InvalidOperationException("Service " & mstrName & " was not found on computer '.'.")
    End Function

    Public ReadOnly Property CanStop As Boolean
        Get
            Return Status <> ServiceControllerStatus.Stopped
        End Get
    End Property

    Public ReadOnly Property CanPauseAndContinue As Boolean
        Get
            Return Status <> ServiceControllerStatus.Stopped
        End Get
    End Property

    Public Sub Start()
        Change("start", ServiceControllerStatus.Stopped, ServiceControllerStatus.Running)
    End Sub

    Public Sub [Stop]()
        Change("stop", ServiceControllerStatus.Running, ServiceControllerStatus.Stopped)
    End Sub

    Public Sub Pause()
        Change("pause", ServiceControllerStatus.Running, ServiceControllerStatus.Paused)
    End Sub

    Public Sub [Continue]()
        Change("continue", ServiceControllerStatus.Paused, ServiceControllerStatus.Running)
    End Sub

    ''' <summary>Takes the service from one status to the other; from any other status it cannot.</summary>
    Private Sub Change(ByVal rstrVerb As String, ByVal reFrom As ServiceControllerStatus, ByVal reTo As ServiceControllerStatus)
        If Query() <> reFrom Then
            Throw New InvalidOperationException("Cannot " & rstrVerb & " " & mstrName & " service on computer '.'.")
        End If
        Dim lastrLines() As String = File.ReadAllLines(mcstrStateFile)
        For i As Integer = 0 To lastrLines.Length - 1
            If lastrLines(i).Split("|"c)(0) = mstrName Then lastrLines(i) = mstrName & "|" & reTo.ToString
        Next
        File.WriteAllLines(mcstrStateFile, lastrLines)
    End Sub

End Class
