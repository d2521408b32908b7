' Runs a manual, step-by-step server install from a Windows form. Initialise picks the target
' server, fills the per-server folder set and loads a checklist of steps into lvwProgress. The Go
' button then runs InstallWeltavel, which works through the checked steps in list order. Each step
' logs through UpdateProgress, pauses on an OK/Cancel prompt, and is then unchecked and turned
' blue so that a later run skips it. Checking the first list item makes every later step test
' fail, so a running install stops at its next step boundary.
Imports System.ComponentModel
Imports ZalvaRen.Utilities
Imports System.IO

Partial Public Class Form_InstallWeltavel
    Private mProcess As RunProcess
    ''' <summary>
    ''' This name is joined onto the timestamped folder made in Initialise, and every UpdateProgress
    ''' line is appended to that file.
    ''' </summary>
    Private mcstrLogFile As String = "_WeltavelInstall_LogFile.txt"
    Private mstrLogFilePathName As String
    Private mstrLogFileDir As String
    ''' <summary>
    ''' Created only in Initialise, so the status button and both service steps need Initialise to
    ''' have run first.
    ''' </summary>
    Dim mzServiceController_Weltavel As ServiceController_Weltavel

    ''' <summary>
    ''' Initialise fills the Root values for the chosen server; InstallWeltavel fills the
    ''' release-specific folders each time it runs.
    ''' </summary>
    Private mzServerVariables As New ServerVariables
    Private meInstallServer As eInstallServer

    ''' <summary>
    ''' The step labels double as lookup keys. Initialise adds them as list items, and both list
    ''' helpers find an item by exact text, so each label must stay unique. This item is always
    ''' added first and unchecked, because IsListViewItemChecked tests index 0 as the stop switch.
    ''' </summary>
    Dim gstr0000StopAtNextOpportunity As String = "Stop processing at the end of the next operation"
    Dim gstr0100Prelims As String = "Preliminary check questions"
    Dim gstr0200CopyToInstallDir As String = "Move Installation files from Upload dir to Install Dir"
    Dim gstr0400CopyGUIClientToDownload As String = "Copy GUI Client, Eval and Server Utils install files to Download directory"
    Dim gstr0500StopServices As String = "Stop Services"
    Dim gstr0600InstallMSIs As String = "Install MSI files"
    Dim gstr0700CopyPluginsToMasterDir As String = "Copy the Plugins to the PluginMasterDirectories"
    Dim gstr0800UpdateTestDatabase As String = "Update Test Databases"
    Dim gstr0900StartServices As String = "Start Services"

    Dim gstr1000 As String = ""
    Dim gstr1100 As String = ""
    Dim gstr1200 As String = ""
    Dim gstr1300 As String = ""
    Dim gstr1400 As String = ""
    Dim gstr1500 As String = ""
    Dim gstr220Working_CreateTaskForAssemblyVersions As String = "Create Task for Assemblies"
    Dim gstr230Working_ReconcileAssembly As String = "Reconcile to pull in updated Assemblies"
    Dim gstr240Working_CheckinTask As String = "Check in Task"
    Dim gstr250Working_Nant As String = "Run Nant in Working Project"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub


    ''' <summary>
    ''' Must run once before the form is used: it creates the service controller, the log folder and
    ''' the checklist. Every run of InstallWeltavel reads what it sets here.
    ''' </summary>
    Public Sub Initialise(ByVal reInstallServer As eInstallServer)

        mzServiceController_Weltavel = New ServiceController_Weltavel

        meInstallServer = reInstallServer

        ' Hyphens replace the colons in the time because Windows folder names cannot hold colons,
        ' so each form instance gets its own log folder, to the second.
        Dim strTempSubdirectoryPath As String = "Admin System\CreateBaseline-" + Now.ToString("yyyy-MM-dd HH-mm-ss")
        mstrLogFileDir = FileOperations.CreateTempSubDirectory(strTempSubdirectoryPath)
        mstrLogFilePathName = Path.Combine(mstrLogFileDir, mcstrLogFile)

        ' Only Oakwood and Thruster add plugin master directories. The plugin step loops over this
        ' collection, so for Quantum it copies nothing.
        If reInstallServer = eInstallServer.Oakwood Then
            mzServerVariables.UpLoadDirectoryRoot = "P:\WorkAreas\propel\_DSL\Weltavel Installations"
            mzServerVariables.InstallDirectoryRoot = "d:\Weltavel Installations"
            mzServerVariables.DownloadDirectory = "d:\Weltavel Installations\WeltavelDownloadDirectory"

            mzServerVariables.PlugMasterDirectories.Add("C:\Documents and Settings\All Users\Application Data\ZalvaRen\Weltavel\Server\ZalvaRenUDMSCopy\PluginsMasterDir")
            mzServerVariables.PlugMasterDirectories.Add("P:\ZalvaRen\Weltavel Databases\UDMSDemonstration\PluginsMasterDir")
            mzServerVariables.PlugMasterDirectories.Add("P:\ZalvaRen\Weltavel Databases\ZalvaRenUDMSCOPY\PluginsMasterDir")
        End If

        ' Quantum sets no DownloadDirectory and no upload folder, which is why its download and
        ' copy steps start unchecked below: its install folder is where the baseline puts the
        ' files.
        If reInstallServer = eInstallServer.Quantum Then
            mzServerVariables.UpLoadDirectoryRoot = ""
            mzServerVariables.InstallDirectoryRoot = "P:\WorkAreas\propel\_DSL\Weltavel Installations"
        End If

        If reInstallServer = eInstallServer.Thruster Then
            mzServerVariables.UpLoadDirectoryRoot = "D:\Websites\ZalvaRen"
            mzServerVariables.InstallDirectoryRoot = "D:\_Weltavel Installs"
            mzServerVariables.DownloadDirectory = "D:\Websites\ZalvaRen\Downloads\Weltavel"

            mzServerVariables.PlugMasterDirectories.Add("C:\Documents and Settings\All Users\Application Data\ZalvaRen\Weltavel\Server\ZalvaRenUDMS\PluginsMasterDir")
            mzServerVariables.PlugMasterDirectories.Add("C:\Documents and Settings\All Users\Application Data\ZalvaRen\Weltavel\Server\ZalvaRenUDMSTest1\PluginsMasterDir")
            mzServerVariables.TestDatabase_CopyFrom = ""
            mzServerVariables.TestDatabase_CopyFrom = ""
        End If

        ' Insertion order sets each item's index and the order shown, and the steps run top to
        ' bottom in InstallWeltavel whatever the list order.
        Select Case meInstallServer
            Case eInstallServer.Oakwood
                'To allow the process to be stopped
                AddItemsToListview(gstr0000StopAtNextOpportunity, False)

                AddItemsToListview(gstr0100Prelims, True)
                AddItemsToListview(gstr0200CopyToInstallDir, True)
                AddItemsToListview(gstr0400CopyGUIClientToDownload, True)
                AddItemsToListview(gstr0500StopServices, True)
                AddItemsToListview(gstr0600InstallMSIs, True)
                AddItemsToListview(gstr0700CopyPluginsToMasterDir, True)
                AddItemsToListview(gstr0800UpdateTestDatabase, True)
                AddItemsToListview(gstr0900StartServices, True)
            Case eInstallServer.Quantum
                'To allow the process to be stopped
                AddItemsToListview(gstr0000StopAtNextOpportunity, False)

                AddItemsToListview(gstr0100Prelims, True)
                ' Unchecked by default because Quantum has no upload or download directory.
                AddItemsToListview(gstr0200CopyToInstallDir, False)
                AddItemsToListview(gstr0400CopyGUIClientToDownload, False)
                AddItemsToListview(gstr0500StopServices, True)
                AddItemsToListview(gstr0600InstallMSIs, True)
                AddItemsToListview(gstr0700CopyPluginsToMasterDir, True)
                AddItemsToListview(gstr0800UpdateTestDatabase, True)
                AddItemsToListview(gstr0900StartServices, True)
            Case eInstallServer.Thruster
                'To allow the process to be stopped
                AddItemsToListview(gstr0000StopAtNextOpportunity, False)

                AddItemsToListview(gstr0100Prelims, True)
                AddItemsToListview(gstr0200CopyToInstallDir, True)
                AddItemsToListview(gstr0400CopyGUIClientToDownload, True)
                AddItemsToListview(gstr0500StopServices, True)
                AddItemsToListview(gstr0600InstallMSIs, True)
                AddItemsToListview(gstr0700CopyPluginsToMasterDir, True)
                AddItemsToListview(gstr0800UpdateTestDatabase, True)
                AddItemsToListview(gstr0900StartServices, True)
        End Select

    End Sub


    ''' <summary>
    ''' Steps run in a fixed order: copy to the install folder, publish the download packages, stop
    ''' services, install, copy plugins, refresh test data, start services. A step runs only if its
    ''' item is checked and the stop item is not. Cancelling a prompt leaves the current step
    ''' checked, so the next click of Go repeats it.
    ''' </summary>
    Private Sub InstallWeltavel()
        Dim strWeltavelRelease As String
        Dim strWeltavelRelease_ForDatabaseFilename As String
        Dim strDirectory As String

        Try

            ' Example: release "3.2" and build "7" give "3.2Build7" for folder names, and "327"
            ' after the dots are removed for the download file names.
            strWeltavelRelease = txtRelease_xy.Text & "Build" & txtBuildVersion_z.Text
            strWeltavelRelease_ForDatabaseFilename = txtRelease_xy.Text & txtBuildVersion_z.Text
            strWeltavelRelease_ForDatabaseFilename = strWeltavelRelease_ForDatabaseFilename.Replace(".", "")

            ' These paths are built before the empty-build check below, but nothing touches disk
            ' until a step runs.
            mzServerVariables.UpLoadDirectory = mzServerVariables.UpLoadDirectoryRoot & "\" & strWeltavelRelease
            mzServerVariables.InstallDirectory = mzServerVariables.InstallDirectoryRoot & "\" & strWeltavelRelease
            mzServerVariables.InstallDirectoryPluginsITDev = mzServerVariables.InstallDirectory & "\" & gcstrWeltavel_Plugins_IT_Dev_InstallSubDir & " " & strWeltavelRelease

            If txtBuildVersion_z.Text = "" Then
                MsgBox("Build version has not been set")
                Exit Sub
            End If

            'Preliminary checks 
            If IsListViewItemChecked(gstr0100Prelims) Then
                UpdateProgress("Preliminary checks...")

                If OKToContinue("Are you sure you want to install " & strWeltavelRelease & " on this server?") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0100Prelims)
            End If


            If IsListViewItemChecked(gstr0200CopyToInstallDir) Then
                UpdateProgress("Move the install files from the Upload directory to the installation directory...")

                ' The install folder is created first because RecursiveCopyFiles expects its
                ' top-level destination to exist. Overwrite is on, so files from an earlier
                ' attempt at the same release are replaced.
                System.IO.Directory.CreateDirectory(mzServerVariables.InstallDirectory)
                RecursiveCopyFiles(mzServerVariables.UpLoadDirectory, mzServerVariables.InstallDirectory, True, True)

                FileOperations.OpenFile(mzServerVariables.InstallDirectory)

                UpdateProgress("Installation files copied to " & mzServerVariables.InstallDirectory)

                If OKToContinue("Installation files copied to Install Directory.") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0200CopyToInstallDir)
            End If

            If IsListViewItemChecked(gstr0400CopyGUIClientToDownload) Then
                UpdateProgress("Copy Weltavel GUI install to the Web site download dir")

                System.IO.Directory.CreateDirectory(mzServerVariables.DownloadDirectory)
                ' Each package is renamed on the way, for example to the GUI download name
                ' followed by "327.msi". Overwrite is on, so republishing the same build replaces
                ' the earlier file.
                System.IO.File.Copy(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelGUIClientSetup_msi, mzServerVariables.DownloadDirectory & "\" & gcstrWeltavelGUIClientSetup_msiDownloadName & strWeltavelRelease_ForDatabaseFilename & ".msi", True)
                System.IO.File.Copy(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelEvalSetup_msi, mzServerVariables.DownloadDirectory & "\" & gcstrWeltavelEvalSetup_msiDownloadName & strWeltavelRelease_ForDatabaseFilename & ".msi", True)
                System.IO.File.Copy(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelServerUtilsSetup_msi, mzServerVariables.DownloadDirectory & "\" & gcstrWeltavelServerUtilsSetup_msiDownloadName & strWeltavelRelease_ForDatabaseFilename & ".msi", True)

                UpdateProgress("Weltavel GUI, Eval and Server Utils copied to Download dir : " & mzServerVariables.DownloadDirectory)

                If OKToContinue("Weltavel GUI, Eval & Server Utilities copied to Download dir") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0400CopyGUIClientToDownload)
            End If

            ' Services are stopped before the installs and the plugin copy, and restarted only in
            ' the last step. The status box is shown before and after so the user can see the
            ' change.
            If IsListViewItemChecked(gstr0500StopServices) Then
                UpdateProgress("Stopping the Services")

                MsgBox(mzServiceController_Weltavel.GetServiceStatuses)
                mzServiceController_Weltavel.StopAllServices()
                MsgBox(mzServiceController_Weltavel.GetServiceStatuses)

                UpdateProgress("All services stopped")

                If OKToContinue("All services stopped") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0500StopServices)
            End If

            If IsListViewItemChecked(gstr0600InstallMSIs) Then
                UpdateProgress("Installing the MSI files")

                FileOperations.OpenFile(mzServerVariables.InstallDirectory)

                ' The message box holds the run until the user confirms this install has finished,
                ' before the next file is opened.
                FileOperations.OpenFile(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelServerUtilsSetup_msi)
                MsgBox("Click when Server Utililities Update is complete")
                UpdateProgress("Weltavel Server Utils Installed")

                FileOperations.OpenFile(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelServiceSetup_msi)
                MsgBox("Click when Weltavel Server Setup is complete")
                MsgBox("Were there any bespoke Weltavel Exits on this server that now need to be replaced?")

                UpdateProgress("Weltavel Server Installed")

                ' Answering No opens the standard GUI client package; Yes opens the evaluation
                ' package.
                If MsgBox("Would you prefer to install the Evaluation version of Weltavel (which allows a local server) as opposed to the standard GUI (cannot run with a local server)", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    FileOperations.OpenFile(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelGUIClientSetup_msi)
                Else
                    FileOperations.OpenFile(mzServerVariables.InstallDirectory & "\" & gcstrWeltavelEvalSetup_msi)
                End If

                MsgBox("Click when Weltavel Client install is complete")
                UpdateProgress("Weltavel Client Installed")

                UpdateProgress("Weltavel Install complete")

                If OKToContinue("Weltavel Install Complete") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0600InstallMSIs)
            End If

            If IsListViewItemChecked(gstr0700CopyPluginsToMasterDir) Then
                UpdateProgress("Copying the Plugins")

                ' strFilesCopied starts as Nothing, which VB's & operator treats as an empty
                ' string. With two master directories, the message lists two tab-indented lines.
                Dim strFilesCopied, strMsg As String
                For Each strDirectory In mzServerVariables.PlugMasterDirectories

                    ' The source file sits in the release's plugin subfolder. Each master
                    ' directory receives the same file name, and any earlier copy is overwritten.
                    System.IO.File.Copy(mzServerVariables.InstallDirectoryPluginsITDev & "\" & gcstrWeltavel_Plugins_IT_Dev, strDirectory & "\" & gcstrWeltavel_Plugins_IT_Dev, True)


                    strFilesCopied = strFilesCopied & vbTab & strDirectory & vbCrLf
                Next
                strMsg = "Plugins: " & vbCrLf & "    " & gcstrWeltavel_Plugins_IT_Dev & vbCrLf & vbCrLf & "Copied from:" & vbCrLf & mzServerVariables.InstallDirectoryPluginsITDev & vbCrLf & vbCrLf & "Copied to:" & vbCrLf & strFilesCopied
                UpdateProgress(strMsg)

                If OKToContinue("Plugins copied") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0700CopyPluginsToMasterDir)
            End If

            If IsListViewItemChecked(gstr0800UpdateTestDatabase) Then
                UpdateProgress("Refresh test Database")

                ' ZalvaRenUDMS
                UpdateProgress("Copying ZalvaRenUDMS.mdb to ZalvaRenUDMSTest1.mdb")
                ' Two passes are made per database. The first copies only the top-level files,
                ' with overwrite on, so those files are replaced. The second recurses with
                ' overwrite off, so the subfolders gain missing files but keep existing ones, and
                ' the top-level files, now present, are skipped.
                RecursiveCopyFiles("D:\Weltavel\Databases\ZalvaRenUDMS", "D:\Weltavel\Databases\ZalvaRenUDMSTest1", False, True)
                UpdateProgress("ZalvaRenUDMS.mdb copied")

                UpdateProgress("Copying Item Library from ZalvaRenUDMS to ZalvaRenUDMSTest1 ")
                RecursiveCopyFiles("D:\Weltavel\Databases\ZalvaRenUDMS", "D:\Weltavel\Databases\ZalvaRenUDMSTest1", True, False)
                UpdateProgress("ZalvaRenUDMS Item Library copied")

                ' OneERP
                UpdateProgress("Copying OneERP.mdb to OneERPTest.mdb")
                ' The same two-pass refresh for the second database pair.
                RecursiveCopyFiles("D:\Weltavel\Databases\OneERP", "D:\Weltavel\Databases\OneERPTest", False, True)
                UpdateProgress("OneERP.mdb copied")

                UpdateProgress("Copying Item Library from OneERP to OneERPTest ")
                RecursiveCopyFiles("D:\Weltavel\Databases\OneERP", "D:\Weltavel\Databases\OneERPTest", True, False)
                UpdateProgress("OneERP Item Library copied")


                UpdateProgress("Test Databases Refreshed")

                If OKToContinue("Test Databases Refreshed") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0800UpdateTestDatabase)
            End If


            If IsListViewItemChecked(gstr0900StartServices) Then
                UpdateProgress("Starting the Services")

                MsgBox(mzServiceController_Weltavel.GetServiceStatuses)
                mzServiceController_Weltavel.StartAllServices()
                MsgBox(mzServiceController_Weltavel.GetServiceStatuses)

                UpdateProgress("All services started")

                If OKToContinue("All services started") = False Then
                    Exit Sub
                End If
                SetListViewItemChecked(gstr0900StartServices)
            End If

            ' This is the final prompt. Cancel skips the "Complete" entry and does not open the
            ' log file.
            If OKToContinue("(On Thruster) Copy the install dir " & vbCrLf & mzServerVariables.InstallDirectory & vbCrLf & "to \\203.0.113.10\zalvaren\backups\WeltavelDatabaseBackups") = False Then
                Exit Sub
            End If

            UpdateProgress("Complete")
            FileOperations.OpenFile(mstrLogFilePathName)


        Catch ex As Exception
            ' Any exception ends the run here. Steps already finished stay unchecked and blue, and
            ' the failing step is still checked, so clicking Go again resumes at it.
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Returns DialogResult.Retry as an Integer when the return code is positive or an error text
    ''' is present. Otherwise it falls through and returns 0. Because Or evaluates both sides,
    ''' rstrError must not be Nothing.
    ''' </summary>
    Private Function ErrorMessageOnFailure(ByVal rintRC As Integer, ByVal rstrError As String, ByVal rstrFunction As String, ByVal rstrFormattedOutput As String) As Integer
        If rintRC > 0 Or rstrError.Length > 0 Then
            MsgBox("Error " & rstrFunction & vbCrLf & vbCrLf & rstrFormattedOutput)
            Return DialogResult.Retry
        Else

        End If

    End Function


    ''' <summary>
    ''' True only when the user presses OK. Cancel, or closing the box, gives False, and every
    ''' caller then leaves InstallWeltavel.
    ''' </summary>
    Private Function OKToContinue(ByVal rstrMsg As String) As Boolean
        OKToContinue = (MsgBox(rstrMsg & vbCrLf & vbCrLf & ("Press OK to continue or Cancel to stop the build"), MsgBoxStyle.OKCancel) = MsgBoxResult.Ok)
    End Function

    ''' <summary>
    ''' Each entry is a separator line, the current time in default format, and the text, written to
    ''' the single run log.
    ''' </summary>
    Private Sub AppendTextToLogfile(ByVal rstrText As String)
        Dim strLine As String

        strLine = "_______________________________________________________________" & vbCrLf

        FileOperations.File_AppendText(mstrLogFilePathName, strLine & Now & vbCrLf & rstrText, True)
    End Sub

    ''' <summary>
    ''' Also writes the text to a separate file named prefix-yyyyMMdd HH-mm-ss.txt. Two calls with
    ''' the same prefix in the same second target the same file name.
    ''' </summary>
    Private Sub AppendTextToLogfile(ByVal rstrText As String, ByVal rstrTitle_FileNamePrefix As String)
        'Write text to a text file prefixed by the text in "rstrTitle_FileNamePrefix"
        FileOperations.String_To_File(rstrText, mstrLogFileDir & Path.DirectorySeparatorChar & rstrTitle_FileNamePrefix & "-" & Format(Now, "yyyyMMdd HH-mm-ss") & ".txt", True)

        'And also append it to the log file
        AppendTextToLogfile(rstrTitle_FileNamePrefix & vbCrLf & rstrText)
    End Sub

    Private Sub cmdGO_InstallWeltavel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        InstallWeltavel()
    End Sub

    ''' <summary>
    ''' Adds a timestamped line to the on-screen box and to the log file, then scrolls to the end.
    ''' </summary>
    Private Sub UpdateProgress(ByVal rstrWhereWeUpTo As String)
        txtProgress.Text += vbCrLf & Format(Now, "HH:mm:ss") & vbTab & rstrWhereWeUpTo
        AppendTextToLogfile(rstrWhereWeUpTo)

        txtProgress.SelectionStart = txtProgress.Text.Length
        txtProgress.ScrollToCaret()

        ' The install runs on the UI thread. DoEvents lets the form repaint, and lets the user
        ' tick the stop item mid-run, which the next step check then sees.
        Application.DoEvents()
    End Sub

    Private Sub cmdOpenLogDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenLogDir.Click
        FileOperations.OpenFile(mstrLogFileDir)
    End Sub

    ''' <summary>
    ''' Items are keyed only by their text, so adding the same label twice would make lookups find
    ''' only the first.
    ''' </summary>
    Private Sub AddItemsToListview(ByVal rstrText As String, ByVal rblnCheck As Boolean)
        Dim litem As New ListViewItem(rstrText)
        litem.Checked = rblnCheck
        lvwProgress.Items.Add(litem)
    End Sub

    ''' <summary>
    ''' This also unchecks the stop item at index 0 and leaves item colours unchanged, so the next
    ''' Go runs nothing until steps are ticked again.
    ''' </summary>
    Private Sub cmdUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnselectAll.Click
        Dim litem As ListViewItem
        For Each litem In Me.lvwProgress.Items
            litem.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' The list must hold at least one item, since index 0 is read first. If no item matches the
    ''' text, the function returns its default value of False.
    ''' </summary>
    Private Function IsListViewItemChecked(ByVal rstrText As String) As Boolean
        Dim i As Integer

        'The stop allowing me to stop it ...
        If lvwProgress.Items(0).Checked Then
            IsListViewItemChecked = False
            Exit Function
        End If

        ' The scan stops at the first match. Earlier items passed on the way are recoloured, but
        ' later ones are never looked at.
        For i = 0 To lvwProgress.Items.Count - 1
            If lvwProgress.Items.Item(i).Text = rstrText Then
                If lvwProgress.Items.Item(i).Checked Then
                    lvwProgress.Items.Item(i).ForeColor = Color.Green
                    IsListViewItemChecked = True
                    Exit For
                Else
                    IsListViewItemChecked = False
                    Exit For
                End If
            Else
                ' Finished steps turn blue, so an item still green was started but not marked
                ' done. It turns red once a later step is reached past it.
                If lvwProgress.Items.Item(i).ForeColor.ToArgb = Color.Green.ToArgb Then
                    lvwProgress.Items.Item(i).ForeColor = Color.Red
                End If
            End If
        Next i
    End Function

    ''' <summary>
    ''' The name says "checked", but the code unchecks the item and turns it blue. This is what
    ''' marks a step done, so a rerun skips it.
    ''' </summary>
    Private Sub SetListViewItemChecked(ByVal rstrText As String)
        Dim i As Integer

        For i = 0 To lvwProgress.Items.Count - 1
            If lvwProgress.Items.Item(i).Text = rstrText Then
                lvwProgress.Items.Item(i).Checked = False
                lvwProgress.Items.Item(i).ForeColor = Color.Blue
                Application.DoEvents()
                Exit Sub
            End If
        Next i
        ' If no item has the text, nothing changes; only the UI gets a chance to refresh.
        Application.DoEvents()
        Exit Sub
    End Sub

    Private Sub cmdServiceStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdServiceStatus.Click
        MsgBox(mzServiceController_Weltavel.GetServiceStatuses)
    End Sub

    ''' <summary>
    ''' Copies the files of sourceDir into destDir, which must already exist. Subfolders are handled
    ''' only when fRecursive is set: each one is created, then filled by a recursive call before the
    ''' current folder's own files are copied. An existing destination file is replaced only when
    ''' overWrite is set, after its read-only flag is cleared; otherwise it is left as it is. An
    ''' empty folder gives an upper bound of -1, so its loops do not run.
    ''' </summary>
    Private Sub RecursiveCopyFiles(ByVal sourceDir As String, ByVal destDir As String, ByVal fRecursive As Boolean, ByVal overWrite As Boolean)
        ' Subroutine variables.
        Dim sourceFiles() As String
        Dim sourceFolders() As String
        Dim fileName As String
        Dim folderName As String
        Dim i As Integer
        Dim index As Integer

        ' If the sourceDir does not end with a "\" , then append one.
        If Not sourceDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            sourceDir += Path.DirectorySeparatorChar
        End If

        ' If the destDir does not end with a "\" , then append one. The destination is joined with
        ' "\" like every other path of the install, so later steps find the copied files.
        If Not destDir.EndsWith("\") Then
            destDir += "\"
        End If

        ' If recursive then recurse.
        If fRecursive Then

            ' Obtain all directories within sourceDir.
            sourceFolders = Directory.GetDirectories(sourceDir)

            ' Cycle through each directory.
            For i = 0 To sourceFolders.GetUpperBound(0)

                ' Obtain the folder name from the path.
                index = sourceFolders(i).LastIndexOf(Path.DirectorySeparatorChar)
                ' Example: for "D:\A\B\Sub", the last separator is at index 6, so Substring(7, 3)
                ' gives "Sub".
                folderName = sourceFolders(i).Substring(index + 1, sourceFolders(i).Length - (index + 1))

                ' Create the folder.
                Directory.CreateDirectory(destDir + folderName)

                ' Call routine recursively.
                RecursiveCopyFiles(sourceFolders(i), destDir + folderName, fRecursive, overWrite)

            Next i

        End If

        ' Obtain all files within source directory.
        sourceFiles = Directory.GetFiles(sourceDir)

        ' Cycle through each file.
        For i = 0 To sourceFiles.GetUpperBound(0)

            ' Obtain filename from path.
            index = sourceFiles(i).LastIndexOf(Path.DirectorySeparatorChar)
            fileName = sourceFiles(i).Substring(index + 1, sourceFiles(i).Length - (index + 1))

            ' Copy file.
            System.Windows.Forms.Application.DoEvents()
            ' A missing file is copied without overwrite. An existing one is handled by the True
            ' branch.
            Select Case File.Exists(destDir + fileName)

                ' Check file existence.
                Case False
                    ' Copy file.
                    File.Copy(sourceFiles(i), destDir + fileName, False)


                Case True

                    ' Check whether to overwrite existing file.
                    If overWrite = True Then
                        ' Clearing read-only first avoids File.Copy refusing to overwrite a
                        ' read-only target.
                        FileOperations.File_ReadOnlyOff(destDir + fileName)
                        ' Copy file.
                        File.Copy(sourceFiles(i), destDir + fileName, True)
                    End If


            End Select

        Next i

    End Sub


    ''' <summary>
    ''' Per-server folder set. The Root fields and PlugMasterDirectories are fixed per server in
    ''' Initialise; the other directory fields are rebuilt from the release text on each run.
    ''' </summary>
    Private Class ServerVariables
        Public UpLoadDirectoryRoot As String
        Public UpLoadDirectory As String
        Public InstallDirectoryRoot As String
        Public InstallDirectory As String
        Public InstallDirectoryPluginsITDev As String
        Public DownloadDirectory As String
        ''' <summary>
        ''' A VB Collection of folder paths, read with For Each in the plugin step.
        ''' </summary>
        Public PlugMasterDirectories As New Collection
        Public TestDatabase_CopyFrom As String
        Public TestDatabase_CopyTo As String
    End Class

    ''' <summary>
    ''' Initialise has a branch for each of these three values; an unlisted value would leave the
    ''' checklist empty.
    ''' </summary>
    Public Enum eInstallServer
        Oakwood
        Quantum
        Thruster
    End Enum
End Class
