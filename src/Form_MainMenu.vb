Option Strict On
Option Explicit On 

Imports System.ServiceProcess
Imports System.Web.Mail             ' Need to add ref to System.Web

''' <summary>
''' MainMenu form
''' </summary>
Public Class Form_MainMenu

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Display main menu
    ''' </summary>
    Public Shared Function Display() As Form_MainMenu

        ' Show is modeless and returns at once. The form is returned so the caller can keep a
        ' reference to it.
        Dim objForm As New Form_MainMenu
        objForm.Show()
        Return objForm

    End Function

    ''' <summary>
    ''' Create Weltavel Baseline Install Package onto User 
    ''' </summary>
    Private Sub cmdCreateWeltavelBaseline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateWeltavelBaseline.Click

        ' Each click opens a new modeless instance, so repeated clicks give several open forms.
        Dim objForm As New Form_CreateWeltavelBaseline
        objForm.Show()

    End Sub

    ''' <summary>
    ''' Install package (WeltavelInstall.msi) onto Quantum
    ''' </summary>
    Private Sub cmdInstallQuantum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstallQuantum.Click

        Dim objForm As New Form_InstallWeltavel
        ' Initialise is called before Show, so the target server is set before the form appears.
        objForm.Initialise(Form_InstallWeltavel.eInstallServer.Quantum)
        objForm.Show()

    End Sub

    ''' <summary>
    ''' Install package (WeltavelInstall.msi) onto Oakwood
    ''' </summary>
    Private Sub cmdInstallOakwood_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstallOakwood.Click

        Dim objForm As New Form_InstallWeltavel
        objForm.Initialise(Form_InstallWeltavel.eInstallServer.Oakwood)
        objForm.Show()

    End Sub

    ''' <summary>
    ''' Install package (WeltavelInstall.msi) onto Thruster
    ''' </summary>
    Private Sub cmdInstallThruster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInstallThruster.Click

        Dim objForm As New Form_InstallWeltavel
        objForm.Initialise(Form_InstallWeltavel.eInstallServer.Thruster)
        objForm.Show()

    End Sub

    ''' <summary>
    ''' Display the contents of a .msi file
    ''' </summary>
    Private Sub cmdMSIContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMSIContents.Click

        Dim objForm As New Form_MSIContents
        objForm.Show()

    End Sub

    ''' <summary>
    ''' Close the main form
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Delete a Synergy Task
    ''' </summary>
    Private Sub cmdTaskDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTaskDelete.Click

        Dim objSynergyFunctions As New SynergyFunctions
        Dim strName As String

        strName = InputBox("Which Synergy Task do you want to delete?")
        ' InputBox returns an empty string both when the user clicks Cancel and when nothing is
        ' typed, so either way no task is deleted.
        If strName <> "" Then
            objSynergyFunctions.CcmTask_Delete(strName)
        End If

    End Sub

    Private Sub cmdSynergyBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSynergyBackup.Click

        ' This opens the Synergy database utilities form modelessly.
        Dim objForm As New Form_SynergyDatabaseUtils
        objForm.Show()

    End Sub

    ''' <summary>
    ''' Email test
    ''' </summary>
    Private Sub cmdMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMail.Click

        Dim obj As New eMail

        ' The body contains HTML tags, so the format must stay Html for them to render as markup.
        obj.MailFormat = MailFormat.Html
        obj.Body = "hello <h1> me </h1> 222 <a href=""www.vendor-site.example"">fred</a>"
        obj.Subject = "my subject"
        obj.AddAttachment("c:\_temp\a.txt")
        obj.SendMail()

        ' This is reached only if SendMail returns without throwing.
        MsgBox("Email Sent")

    End Sub

    ''' <summary>
    ''' Form loads,. 
    ''' </summary>
    Private Sub Form_MainMenu_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Display the name of the machine running this application in the first status bar
        staStatusBar1.Panels(0).Text = "Machine : " + Environment.MachineName

    End Sub

    Private Sub cmdServices_Display_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServices_Display.Click

        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)
    End Sub

    Private Sub cmdServices_Start_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServices_Start.Click

        ' The status is shown before and after the change so the two can be compared. Each MsgBox
        ' is modal, so the start call only runs after the first box is dismissed.
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)
        gzSC_WeltavelServices.StartAllServices()
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)

    End Sub

    Private Sub cmdServices_Stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServices_Stop.Click

        ' As with Start, the statuses are shown before and after the stop so the change can be
        ' compared.
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)
        gzSC_WeltavelServices.StopAllServices()
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)

    End Sub

    Private Sub cmdServices_StartIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServices_StartIndex.Click

        ' The before and after statuses bracket only the indexing start.
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)
        gzSC_WeltavelServices.StartIndexingService()
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)

    End Sub

    Private Sub cmdServices_StopIndex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServices_StopIndex.Click

        ' The before and after statuses bracket only the indexing stop.
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)
        gzSC_WeltavelServices.StopIndexingService()
        MsgBox(gzSC_WeltavelServices.GetServiceStatuses)

    End Sub

    ''' <summary>
    ''' Compare two lists of files and folders
    ''' </summary>
    Private Sub cmdCompareLists_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCompareLists.Click

        Dim objForm As New Form_CompareLists
        objForm.Show()

    End Sub

End Class
