' Reads objects serialized as XML: an SO element holds a ClassName attribute, an optional
' BaseClass, and a Values element whose children are named by key. Each accessor runs an XPath
' from the wrapped node, which may be a whole document or a single value element. Nested objects
' work because a value element or BaseClass holds its own SO element, so the same paths apply one
' level down. The file also controls Windows services: myServiceController starts, stops, pauses
' and continues one service and polls its status, and ServiceController_Weltavel applies this to
' three fixed services in turn.
Option Explicit On 

Imports System.Xml
Imports System.ServiceProcess

Public Class XMLSerializedObject
    Private mzNode As XmlNode

    Public Sub New(ByRef rzNode As XmlNode)
        mzNode = rzNode
    End Sub

    ''' <summary>
    ''' Wraps the document itself, so the paths starting with 'SO' find the root element.
    ''' </summary>
    Public Sub New(ByVal rstrXMLSerializedObject As String)
        Dim lzXmlDocument As New XmlDocument
        lzXmlDocument.LoadXml(rstrXMLSerializedObject)
        mzNode = lzXmlDocument
    End Sub

    Public ReadOnly Property ClassName() As String
        Get
            ' Throws NullReferenceException when there is no SO child or no ClassName attribute.
            Return mzNode.SelectSingleNode("SO").Attributes("ClassName").Value
        End Get
    End Property

    Public ReadOnly Property SerializedBaseClass() As XMLSerializedObject
        Get
            ' A missing BaseClass yields a wrapper around Nothing, on which GetValue throws
            ' KeyNotFoundException and GetValue with a default returns the default.
            Return New XMLSerializedObject(mzNode.SelectSingleNode("SO/BaseClass"))
        End Get
    End Property

    Public Function GetSerializedObject(ByVal rstrKey As String) As XMLSerializedObject
        ' The key goes straight into the XPath, so it must be a valid element name or path step. A
        ' missing key gives a wrapper around Nothing, as with SerializedBaseClass.
        Return New XMLSerializedObject(mzNode.SelectSingleNode("SO/Values/" & rstrKey))
    End Function

    Public Function GetSerializedObjects() As XMLSerializedObjectList
        Dim lzXMLSerializedObjectList As New XMLSerializedObjectList
        Dim lzChildNodeList As XmlNodeList
        Dim lzChildNode As XmlNode

        ' A node without children, or an SO without Values, returns an empty list.
        If mzNode.ChildNodes.Count > 0 AndAlso Not mzNode.SelectSingleNode("SO/Values") Is Nothing Then
            lzChildNodeList = mzNode.SelectSingleNode("SO/Values").ChildNodes
            ' Each child is wrapped as is, so its values are read through the SO element inside
            ' it.
            For Each lzChildNode In lzChildNodeList
                lzXMLSerializedObjectList.Add(New XMLSerializedObject(lzChildNode))
            Next
        End If

        Return lzXMLSerializedObjectList
    End Function

    ''' <summary>
    ''' Tells a missing node (KeyNotFoundException) apart from a missing key under an existing node
    ''' (XMLKeyNotFoundException, carrying the full path).
    ''' </summary>
    Public Function GetValue(ByVal rstrKey As String) As String
        If mzNode Is Nothing Then
            Throw New KeyNotFoundException(Me.GetType, rstrKey)
        Else
            If mzNode.SelectSingleNode("SO/Values/" & rstrKey) Is Nothing Then
                Throw New XMLKeyNotFoundException(Me.GetType, mzNode, "SO/Values/" & rstrKey)
            Else
                Return mzNode.SelectSingleNode("SO/Values/" & rstrKey).InnerText
            End If
        End If
    End Function

    ''' <summary>
    ''' Never throws for a missing node or key. An element that is present but empty returns ''
    ''' rather than the default.
    ''' </summary>
    Public Function GetValue(ByVal rstrKey As String, ByVal rstrDefault As String) As String
        If mzNode Is Nothing Then
            Return rstrDefault
        Else
            If mzNode.SelectSingleNode("SO/Values/" & rstrKey) Is Nothing Then
                Return rstrDefault
            Else
                Return mzNode.SelectSingleNode("SO/Values/" & rstrKey).InnerText
            End If
        End If
    End Function

    ''' <summary>
    ''' Collects the InnerText of each Values child in document order; a child holding a nested
    ''' object gives the joined text of all its descendants. A node with no children, or with no
    ''' Values, gives an empty list.
    ''' </summary>
    Public Function GetValues() As Strings
        Dim lzStrings As New Strings
        Dim lzValuesNode As XmlNode
        Dim lzChildNodeList As XmlNodeList
        Dim lzChildNode As XmlNode

        If mzNode.ChildNodes.Count > 0 Then
            lzValuesNode = mzNode.SelectSingleNode("SO/Values")

            If Not lzValuesNode Is Nothing Then
                lzChildNodeList = lzValuesNode.ChildNodes
                For Each lzChildNode In lzChildNodeList
                    lzStrings.Add(lzChildNode.InnerText)
                Next
            End If
        End If

        Return lzStrings
    End Function

    ''' <summary>
    ''' Treats an element with empty text the same as a missing one, so a key set to '' reports
    ''' False, while GetValue would return ''.
    ''' </summary>
    Public Function Exists(ByVal rstrKey As String) As Boolean
        If mzNode.SelectSingleNode("SO/Values/" & rstrKey) Is Nothing Then
            Return False
        ElseIf mzNode.SelectSingleNode("SO/Values/" & rstrKey).InnerText = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the wrapped node itself, not a copy, so changes made to it show in later reads.
    ''' </summary>
    Public Function XmlNode() As XmlNode
        Return mzNode
    End Function

End Class

''' <summary>
''' Failures are reported differently by method: Start, Stop and status reads show a message box,
''' while Pause and Continue rethrow.
''' </summary>
Public Class myServiceController
    Private mServiceController As ServiceProcess.ServiceController
    ''' <summary>
    ''' Named in the messages, as DisplayName asks the service manager again, which fails for a
    ''' service that is not installed.
    ''' </summary>
    Private mstrServiceName As String

    ''' <summary>
    ''' If the controller cannot be created, the error is shown and mServiceController stays
    ''' Nothing.
    ''' </summary>
    Public Sub New(ByVal rstrServiceName As String)
        mstrServiceName = rstrServiceName
        Try
            mServiceController = New ServiceController(rstrServiceName)
        Catch lzEx As Exception
            MsgBox(lzEx.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


    Public ReadOnly Property GetServiceStatus() As ServiceControllerStatus
        Get
            ' On failure this stays 0, which is no ServiceControllerStatus member, so it equals
            ' neither Stopped nor Running.
            GetServiceStatus = Nothing
            Try
                mServiceController.Refresh()
                GetServiceStatus = mServiceController.Status()
            Catch lzEx As Exception
                MsgBox("Unable to Get Service Status: " & mstrServiceName & vbCrLf & lzEx.ToString)
            End Try

        End Get
    End Property

    Public Sub StopService()
        Dim i As Integer

        Try
            ' Only a running service that accepts stop is stopped. A paused or pending service is
            ' left as it is. Refresh reads the status anew, as another program may have changed it.
            mServiceController.Refresh()
            If mServiceController.Status = ServiceControllerStatus.Running Then
                If mServiceController.CanStop Then
                    mServiceController.Stop()
                    For i = 1 To 50
                        ' GetServiceStatus refreshes on each pass, and a failing read shows a
                        ' message box on each of the up to 50 passes.
                        If GetServiceStatus = ServiceControllerStatus.Stopped Then
                            Exit Sub
                        End If
                        Delay(2)
                    Next
                End If
            End If
        Catch lzEx As Exception
            MsgBox("Unable to Stop Service: " & mstrServiceName & vbCrLf & lzEx.ToString)
        End Try

    End Sub

    Public Sub PauseService()
        Try
            ' Status is not refreshed first, so it may be the value cached by the last Refresh.
            ' Pause returns without waiting for the service to pause.
            If Not mServiceController.Status = ServiceControllerStatus.Paused Then
                If mServiceController.CanPauseAndContinue Then
                    mServiceController.Pause()
                End If
            End If
        Catch lzEx As Exception
            Throw lzEx
        End Try
    End Sub

    Public Sub ContinueService()
        Try
            ' As in PauseService, the status is not refreshed and there is no wait for the service
            ' to resume.
            If mServiceController.Status = ServiceControllerStatus.Paused Then
                If mServiceController.CanPauseAndContinue Then
                    mServiceController.Continue()
                End If
            End If
        Catch lzEx As Exception
            Throw lzEx
        End Try
    End Sub

    Public Sub StartService()
        Dim i As Integer

        Try
            ' Only a stopped service is started. The wait matches StopService, about 100 seconds,
            ' and ends silently on timeout. The status is read anew, as in StopService.
            mServiceController.Refresh()
            If mServiceController.Status = ServiceControllerStatus.Stopped Then
                mServiceController.Start()
                For i = 1 To 50
                    If GetServiceStatus = ServiceControllerStatus.Running Then
                        Exit Sub
                    End If
                    Delay(2)
                Next
            End If
        Catch lzEx As Exception
            MsgBox("Unable to Start Service: " & mstrServiceName & vbCrLf & lzEx.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Waits in 100 ms sleeps while pumping window messages, so Delay(2) takes about 20 passes and
    ''' the form stays responsive.
    ''' </summary>
    Public Sub Delay(ByVal rdblSeconds As Double)
        Dim lzEndTime As Date

        lzEndTime = Now.AddSeconds(rdblSeconds)
        Do While Now <= lzEndTime
            Threading.Thread.Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

End Class


Public Class ServiceController_Weltavel
    Public Const gcstrService_WeltavelServer As String = "Weltavel Server"
    Public Const gcstrService_WeltavelQueryServer As String = "Weltavel Query Server"
    Public Const gcstrService_WeltavelIndexServer As String = "Weltavel Index Server"
    Private mzSC_Server As myServiceController
    Private mzSC_QueryServer As myServiceController
    Private mzSC_IndexServer As myServiceController

    Public Sub New()
        mzSC_Server = New myServiceController(gcstrService_WeltavelServer)
        mzSC_QueryServer = New myServiceController(gcstrService_WeltavelQueryServer)
        mzSC_IndexServer = New myServiceController(gcstrService_WeltavelIndexServer)
    End Sub

    ''' <summary>
    ''' Services start one after another in the order server, query server, index server, each
    ''' waiting up to about 100 seconds before the next.
    ''' </summary>
    Public Sub StartAllServices()
        mzSC_Server.StartService()
        mzSC_QueryServer.StartService()
        mzSC_IndexServer.StartService()
    End Sub

    ''' <summary>
    ''' Stops in the same order as StartAllServices, each service waiting up to about 100 seconds
    ''' before the next.
    ''' </summary>
    Public Sub StopAllServices()
        mzSC_Server.StopService()
        mzSC_QueryServer.StopService()
        mzSC_IndexServer.StopService()
    End Sub

    Public Sub StartIndexingService()
        mzSC_IndexServer.StartService()
    End Sub

    Public Sub StopIndexingService()
        mzSC_IndexServer.StopService()
    End Sub

    ''' <summary>
    ''' A failed read shows a message box and lists the status as 0, the ToString of an enum value
    ''' with no name.
    ''' </summary>
    Public Function GetServiceStatuses() As String
        Dim lstrStatuses As String

        lstrStatuses = "Status of Services.." & vbCrLf

        lstrStatuses = lstrStatuses & gcstrService_WeltavelServer & " = " & mzSC_Server.GetServiceStatus.ToString & vbCrLf
        lstrStatuses = lstrStatuses & gcstrService_WeltavelQueryServer & " = " & mzSC_QueryServer.GetServiceStatus.ToString & vbCrLf
        lstrStatuses = lstrStatuses & gcstrService_WeltavelIndexServer & " = " & mzSC_IndexServer.GetServiceStatus.ToString & vbCrLf

        Return lstrStatuses
    End Function
End Class
