''' <summary>
''' Runs a release build as a checklist whose lvwProgress item texts double as step keys. Load makes
''' a timestamped log folder and lists the steps with default ticks. Create Baseline then calls
''' CreateWeltavelBaseline, which walks the steps in a fixed order and runs each ticked one through
''' the shared m_ccm wrapper, Nant or Orca processes, file copies or OK/Cancel prompts. A finished
''' step is unticked and turned blue, so a later run resumes at the first step still ticked. A
''' failure or Cancel ends the run with that step still ticked, and command output goes to a running
''' log and to per-step files in that folder.
''' </summary>
Public Class Form_CreateWeltavelBaseline

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Const cstrCCM As String = "C:\Program Files\Telelogic\CM Synergy 6.3\bin\ccm.exe"
    Private mProcess As RunProcess
    ''' <summary>
    ''' One wrapper instance serves every ccm call in the run. After each call the code reads its
    ''' FormattedOutput, Error and Output, so those reads must come straight after the call they
    ''' belong to, before any other m_ccm call.
    ''' </summary>
    Private m_ccm As New SynergyFunctions

    ''' <summary>
    ''' Only the file name. Load joins it to the per-run folder to make mstrLogFilePathName, which
    ''' every AppendTextToLogfile call appends to.
    ''' </summary>
    Private mcstrLogFile As String = "_CreateWeltavelBaseline_LogFile.txt"
    Private mstrLogFilePathName As String
    Private mstrLogFileDir As String

    ''' <summary>
    ''' Task number filled by CcmTask_Create in the task step. As a field it keeps its value between
    ''' runs on the same open form, so the reconcile and check-in steps can be re-run later without
    ''' recreating the task. On a freshly opened form with the task step unticked it stays empty.
    ''' </summary>
    Private mstrTask_AssemblyVersions As String

    ' Move these values in from the form 
    Private mstrSynergyVer_Working As String
    ''' <summary>
    ''' Like the working version above, these are refilled from the text boxes at the start of every
    ''' run, so edits made to the boxes between runs take effect on the next run.
    ''' </summary>
    Private mstrSynergyVer_Int As String
    Private mstrSynergyVer_UAT As String
    Private mstrSynergyRelease As String

    ''' <summary>
    ''' Each of these strings is both the display text and the lookup key for its list item. The
    ''' number in each field name orders nothing. List order comes from the Load handler and run
    ''' order from CreateWeltavelBaseline, and the two differ: 390 runs before 385, and the 7xx UAT
    ''' steps run after 610.
    ''' </summary>
    Private gstr000StopAtNextOpportunity As String = "Stop processing at the end of the next operation"

    Private gstr100Prelims As String = "Preliminary check questions"
    Private gstr210Working_Assembly As String = "Update assembly Info"
    Private gstr220Working_CreateTaskForAssemblyVersions As String = "Create Task for Assemblies"
    Private gstr230Working_ReconcileAssembly As String = "Reconcile to pull in updated Assemblies"
    Private gstr240Working_CheckinTask As String = "Check in Task"
    Private gstr250Working_Nant As String = "Run Nant in Working Project"

    Private gstr310Int_Reconfig As String = "Reconfigure Int"
    Private gstr320Int_CompareProjects As String = "Compare Working Project with Int"
    Private gstr330Int_Nant As String = "Run Nant in Int"
    Private gstr335Int_CheckMSIs As String = "Check MSI files to ensure correct files included"
    Private gstr340Int_EditMSIWithORCA As String = "Edit Int MSI Files with ORCA"
    Private gstr350Int_Reconcile As String = "Reconcile Int to pull Product files"
    Private gstr355Int_CopyProductFilesToInstallDir As String = "Copy the Int MSI files to Install Dir"
    Private gstr360Int_CreateBaseline As String = "Create Int Baseline"
    Private gstr370Int_SetVersionsOnBaseline As String = "Set Version on Baseline Objects"
    Private gstr380Int_CopyProductFilesToThruster As String = "Copy the Int MSI files to Thruster NO ACCESS"
    Private gstr385Int_SynergyWASnapshot As String = "Take WorkArea snapshot of the new baseline"
    Private gstr390Int_DailyBackupOfBuild As String = "Take a standard ad-hoc backup of the working project"

    Private gstr410UAT_Reconfig As String = "Reconfigure UAT"
    Private gstr420UAT_CompareProjects As String = "Compare Working Project with UAT"
    Private gstr510Post_ReBuildPlugins As String = "Rebuild the UDMS Plugins (1.1Kestrel, Uses 3Int DLLs)"
    Private gstr520Post_CopyPluginsDLLs As String = "Copy the UDMS Plugin DLL to Installation"
    Private gstr600_CopyAdminSystemToInstallDir As String = "Copy the Admin System exe to the Install Dir"
    Private gstr605_ZipUpSource_AddToInstallDir As String = "Zip up the latest source and add to Install Dir"
    Private gstr610_LaunchFileZilla As String = "Launch File Zilla"

    Private gstr730UAT_Nant As String = "Run Nant in UAT"
    Private gstr740UAT_EditMSIWithORCA As String = "Edit UAT MSI Files with ORCA"
    Private gstr760UAT_DeleteUATMSIs As String = "Delete UAT MSI files to ensure the Edited INT ones are used"

    Private gstr930POST_TaskListInTextFile As String = "Other install tasks to finish off"


    ''' <summary>
    ''' Sets up a fresh log folder each time the form loads; the subfolder name carries the load
    ''' time to the second, so each form instance logs apart from earlier ones. The list items are
    ''' added here in display order, and each Boolean gives that step's default tick.
    ''' </summary>
    Private Sub CreateWeltavelBaseline_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strTempSubDirectoryName As String = "Admin System\CreateBaseline-" & Now.ToString("yyyy-MM-dd HH-mm-ss")
        ' The path CreateTempSubDirectory returns, not the requested name, becomes the log folder
        ' that every later log write uses.
        Dim strTempDir As String = ZalvaRen.Utilities.FileOperations.CreateTempSubDirectory(strTempSubDirectoryName)
        mstrLogFileDir = strTempDir
        mstrLogFilePathName = System.IO.Path.Combine(mstrLogFileDir, mcstrLogFile)
        ' Weltavel Working Project
        Me.txtNantDirectory.Text = "W:\weltavel-X.Y.Z\weltavel"


        ' Must stay the first item, because IsListViewItemChecked reads Items(0) as the stop flag.
        ' It starts unticked so runs proceed until someone ticks it.
        AddItemsToListview(gstr000StopAtNextOpportunity, False)

        AddItemsToListview(gstr100Prelims, True)
        AddItemsToListview(gstr210Working_Assembly, True)
        AddItemsToListview(gstr220Working_CreateTaskForAssemblyVersions, True)
        AddItemsToListview(gstr230Working_ReconcileAssembly, True)
        AddItemsToListview(gstr240Working_CheckinTask, True)
        ' Unticked by default, like the Thruster copy and the UAT Orca edit below, so these steps
        ' only run when ticked by hand.
        AddItemsToListview(gstr250Working_Nant, False)


        AddItemsToListview(gstr310Int_Reconfig, True)
        AddItemsToListview(gstr320Int_CompareProjects, True)
        AddItemsToListview(gstr330Int_Nant, True)
        AddItemsToListview(gstr335Int_CheckMSIs, True)
        AddItemsToListview(gstr340Int_EditMSIWithORCA, True)
        AddItemsToListview(gstr350Int_Reconcile, True)
        AddItemsToListview(gstr355Int_CopyProductFilesToInstallDir, True)
        AddItemsToListview(gstr360Int_CreateBaseline, True)
        AddItemsToListview(gstr370Int_SetVersionsOnBaseline, True)
        AddItemsToListview(gstr380Int_CopyProductFilesToThruster, False)
        AddItemsToListview(gstr385Int_SynergyWASnapshot, True)
        AddItemsToListview(gstr390Int_DailyBackupOfBuild, True)

        AddItemsToListview(gstr410UAT_Reconfig, True)
        AddItemsToListview(gstr420UAT_CompareProjects, True)
        AddItemsToListview(gstr510Post_ReBuildPlugins, True)
        AddItemsToListview(gstr520Post_CopyPluginsDLLs, True)
        AddItemsToListview(gstr600_CopyAdminSystemToInstallDir, True)
        AddItemsToListview(gstr605_ZipUpSource_AddToInstallDir, True)
        AddItemsToListview(gstr610_LaunchFileZilla, True)

        AddItemsToListview(gstr730UAT_Nant, True)
        AddItemsToListview(gstr740UAT_EditMSIWithORCA, False)
        AddItemsToListview(gstr760UAT_DeleteUATMSIs, True)

        AddItemsToListview(gstr930POST_TaskListInTextFile, True)

        ' Starts the timer whose Tick handler calls Application.DoEvents.
        Me.TimerScreenRefresh.Enabled = True

    End Sub

    ''' <summary>
    ''' The text is both the label and the key that IsListViewItemChecked and SetListViewItemChecked
    ''' match exactly, so two steps sharing one text would both resolve to the first of them.
    ''' </summary>
    Private Sub AddItemsToListview(ByVal rstrText As String, ByVal rblnCheck As Boolean)
        Dim objListViewItem As New ListViewItem(rstrText)
        objListViewItem.Checked = rblnCheck
        Me.lvwProgress.Items.Add(objListViewItem)
    End Sub

    ''' <summary>
    ''' Unticks every item, the stop item included, so a following run executes no steps and just
    ''' opens the log and reports Finished.
    ''' </summary>
    Private Sub cmdUnselectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUnselectAll.Click
        Dim objItem As ListViewItem
        For Each objItem In Me.lvwProgress.Items
            objItem.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Decides whether a step runs and colours the list as it goes. A ticked stop item makes every
    ''' step answer False, which skips the rest of a run. Otherwise the scan walks items from the
    ''' top. The matching item returns its tick and, when ticked, turns green as the running step.
    ''' Any earlier item still green, meaning it started but never reached SetListViewItemChecked,
    ''' turns red. Items below the match are not visited.
    ''' </summary>
    Private Function IsListViewItemChecked(ByVal rstrText As String) As Boolean
        Dim blnListViewItemChecked As Boolean

        ' If the first item (stop processing) is checked then return false
        If Me.lvwProgress.Items(0).Checked Then
            Return False
        End If

        Dim i As Integer
        For i = 0 To Me.lvwProgress.Items.Count - 1
            If Me.lvwProgress.Items(i).Text = rstrText Then
                If Me.lvwProgress.Items(i).Checked Then
                    Me.lvwProgress.Items(i).ForeColor = Color.Green
                    Return True
                Else
                    Return False
                End If
            Else
                ' Compared by ARGB value, since Color equality also weighs whether a colour is a
                ' named one.
                If Me.lvwProgress.Items(i).ForeColor.ToArgb = Color.Green.ToArgb Then
                    Me.lvwProgress.Items(i).ForeColor = Color.Red
                End If
            End If
        Next
        ' Reached only when no item has this text. The variable is never assigned, so the result
        ' is False.
        Return blnListViewItemChecked
    End Function

    ''' <summary>
    ''' Marks a step done. It is unticked so a later run skips it, and coloured blue in place of the
    ''' green set when it started. Only the first item with the text is touched, and a text with no
    ''' match changes nothing.
    ''' </summary>
    Private Sub SetListViewItemChecked(ByVal rstrText As String)
        Dim i As Integer
        For i = 0 To Me.lvwProgress.Items.Count - 1
            If Me.lvwProgress.Items(i).Text = rstrText Then
                Me.lvwProgress.Items(i).Checked = False
                Me.lvwProgress.Items(i).ForeColor = Color.Blue
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Runs the ticked steps in a fixed sequence: preliminaries, working project, Int, UAT
    ''' reconfigure and compare, post-build tasks, UAT build and MSI handling, then the finishing
    ''' task list. Each step follows one pattern: check its item, report progress, act, log, test
    ''' the result or ask OK/Cancel, and on success call SetListViewItemChecked. A failure or Cancel
    ''' leaves through Exit Sub and skips the log display at the end. The step that was running
    ''' stays ticked and green.
    ''' </summary>
    Private Sub CreateWeltavelBaseline()

        Dim intRC As Integer
        Dim strBaselineName As String

        ' Taken once at the start, in yyyyMMdd form, and used to name the dated Int baseline
        ' project in the create and version steps.
        Dim strDateCurrent As String = Format(Now(), "yyyyMMdd")
        Dim strVersion_xyz As String
        Dim strInstallDirectory As String
        Dim strPluginsDir As String
        Dim strExitsDir As String
        Dim strAdminSystemDir As String
        Dim strThrusterDirectory As String

        ' With release "3.1" and build "7", strVersion_xyz is "3.1Build7". It names the install
        ' folder, the Thruster folder, the baseline and the workarea snapshot.
        strVersion_xyz = Me.txtRelease_xy.Text & "Build" & Me.txtBuildVersion_z.Text
        ' With the same inputs this is "3.17", and it becomes "317" once the dot is dropped on the
        ' next line.
        strBaselineName = Me.txtRelease_xy.Text & Me.txtBuildVersion_z.Text
        strBaselineName = strBaselineName.Replace(".", "")

        ' Define the Synergy project versions 
        mstrSynergyVer_Working = Me.txtWorkingProjectVersion.Text
        mstrSynergyVer_Int = Me.txtIntProjectVersion.Text
        mstrSynergyVer_UAT = Me.txtUATProjectVersion.Text
        mstrSynergyRelease = Me.txtSynergyRelease.Text

        ' Synergy baselines have the prefixes as supplied, but has _ddmmmyyyy added to the end 
        ' i.e.   "Weltavel/Weltavel-3uat_03mmmyyyy" 

        strInstallDirectory = "P:\WorkAreas\propel\_DSL\Weltavel Installations\" & strVersion_xyz
        ' The plugin, exit and AdminSystem folders all sit under the install folder. For
        ' "3.1Build7" the exits go to the subfolder "Exits Vanilla 3.1Build7".
        strPluginsDir = strInstallDirectory & "\Plugins ITDev " & strVersion_xyz
        strExitsDir = strInstallDirectory & "\Exits Vanilla " & strVersion_xyz
        strAdminSystemDir = strInstallDirectory & "\AdminSystem"
        ' This folder also ends in strVersion_xyz, so each release gets its own folder on the
        ' share.
        strThrusterDirectory = "\\203.0.113.10\d\_Weltavel Installs\" & strVersion_xyz

        ' Log the install baseline creation
        AppendTextToLogfile("Create Weltavel Baseline : " & strVersion_xyz, "")

        ' Filled only by the plugins Nant step, whose success test reads it.
        Dim strOutput As String


        '  Preliminary Checks

        If Me.txtBuildVersion_z.Text = "" Then
            ' Only the build number is checked. The check comes before any step, so an empty build
            ' number stops even runs that tick none of the version-dependent steps.
            MsgBox("Build version has not been set")
            Exit Sub
        End If

        ' The preliminaries are confirmations only. The step is marked done only when all four
        ' prompts get OK, so a Cancel on any of them means all four are asked again next run.
        If IsListViewItemChecked(gstr100Prelims) Then

            UpdateProgress("Preliminary checks...")

            If OKToContinue("Updated Weltavel X.Y Version constant 'gcstrVersion' in Globals.vb?") = False Then Exit Sub
            If OKToContinue("Reconcile working projects.") = False Then Exit Sub
            If OKToContinue("Check in all tasks required for this build.") = False Then Exit Sub

            If OKToContinue("Reconfigure working areas to ensure nothing changes and all is well with the workareas.") = False Then Exit Sub

            SetListViewItemChecked(gstr100Prelims)

        End If

        ' *************************************************************************
        '                          Working project
        ' *************************************************************************
        If IsListViewItemChecked(gstr210Working_Assembly) Then

            UpdateProgress("Updating AssemblyInfo and VDProj versions...")

            ' Returns 0 on success and a positive code when the workarea lookup or a VDProj update
            ' fails. The project name passed is the literal prefix plus the working version.
            intRC = UpdateAssemblyVersions_and_VDProjFiles("Weltavel", mstrSynergyVer_Working)
            ' Any positive code ends the run before the prompt, leaving this step ticked and green
            ' so the next run retries it.
            If intRC > 0 Then Exit Sub

            UpdateProgress("AssemblyInfo updated")

            If OKToContinue("AssemblyInfo and VDProj versions updated") = False Then Exit Sub

            SetListViewItemChecked(gstr210Working_Assembly)

        End If

        ' Create the task to store the version number changes

        If IsListViewItemChecked(gstr220Working_CreateTaskForAssemblyVersions) Then

            UpdateProgress("Creating Task for versions...")

            ' With the form defaults and build "7" the task text reads "Weltavel/3  3.1 Build 7
            ' Version numbers".
            intRC = m_ccm.CcmTask_Create(txtSynergyRelease.Text & "  " & txtRelease_xy.Text & " Build " & txtBuildVersion_z.Text & " Version numbers", "kestrel", txtSynergyRelease.Text, mstrTask_AssemblyVersions)
            ' Logged before the check so the ccm output is kept even when creation fails.
            AppendTextToLogfile(m_ccm.FormattedOutput, "Creating Task")

            ' Success here is judged by whether a task number came back, and only then is intRC
            ' ignored. With no number, ErrorMessageOnFailure stops the run only if intRC is
            ' positive or m_ccm.Error has text.
            If mstrTask_AssemblyVersions = "" Then
                intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Creating Task", m_ccm.FormattedOutput)
                If intRC > 0 Then Exit Sub
            End If

            UpdateProgress("Task " & mstrTask_AssemblyVersions & " created.")

            m_ccm.CcmTask_SetDefault(mstrTask_AssemblyVersions)

            SetListViewItemChecked(gstr220Working_CreateTaskForAssemblyVersions)

        End If

        If IsListViewItemChecked(gstr230Working_ReconcileAssembly) Then

            ' Repeated because this step may run on its own in a later run. If the task step never
            ' ran on this form, mstrTask_AssemblyVersions is empty here.
            m_ccm.CcmTask_SetDefault(mstrTask_AssemblyVersions)

            UpdateProgress("Reconciling " & mstrSynergyVer_Working & "...")

            intRC = m_ccm.CcmReconcile_UpdateDB("Weltavel-" & mstrSynergyVer_Working)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Reconciling " & mstrSynergyVer_Working)
            ' The ccm return code is replaced by ErrorMessageOnFailure's 0 or 4, which is all the
            ' following test looks at. Every ccm step below uses the same pattern.
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Reconciling " & mstrSynergyVer_Working, m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            UpdateProgress("Reconcile of " & mstrSynergyVer_Working & " complete.")

            SetListViewItemChecked(gstr230Working_ReconcileAssembly)

        End If

        If IsListViewItemChecked(gstr240Working_CheckinTask) Then

            UpdateProgress("Checking in Task " & mstrTask_AssemblyVersions)

            ' Checks in the task whose number the task step stored in the field, so this step also
            ' depends on that step having run on this open form.
            intRC = m_ccm.CcmTask_Checkin(mstrTask_AssemblyVersions)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Checkin Task")

            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Checking in Task", m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            UpdateProgress("Task " & mstrTask_AssemblyVersions & " checked in")

            SetListViewItemChecked(gstr240Working_CheckinTask)

        End If

        ' Nant's exit code is not tested here, so the confirmation prompt that follows is the only
        ' gate before the Int steps.
        If IsListViewItemChecked(gstr250Working_Nant) Then

            UpdateProgress("Running Nant on " & mstrSynergyVer_Working & "...")

            ' An empty literal goes to RunNant's ByRef output parameter, so this build's output is
            ' kept only in the log files.
            RunNant("w:\Weltavel-" & mstrSynergyVer_Working & "\weltavel", "weltavel_all.build", "")

            UpdateProgress("Nant complete")

            If OKToContinue("now check the msi files in the Working Project to ensure they all contain the right builds ") = False Then Exit Sub
            SetListViewItemChecked(gstr250Working_Nant)

        End If

        ' *************************************************************************
        '                           Int project
        ' *************************************************************************
        m_ccm.CcmRole_Set("build_mgr")

        If IsListViewItemChecked(gstr310Int_Reconfig) Then

            UpdateProgress("Reconfiguring " & mstrSynergyVer_Int & "...")

            m_ccm.CcmProject_Show("weltavel-" & mstrSynergyVer_Int)
            intRC = m_ccm.CcmReconfigure("Weltavel-" & mstrSynergyVer_Int, True)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Reconfigure " & mstrSynergyVer_Int)
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Reconfiguring " & mstrSynergyVer_Int, m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            UpdateProgress("Reconfigure of " & mstrSynergyVer_Int & " complete")

            SetListViewItemChecked(gstr310Int_Reconfig)

        End If


        ' CompareWeltavelProjects gives back nothing that is checked. The step is marked done
        ' before its prompt, so a Cancel there still leaves it done.
        If IsListViewItemChecked(gstr320Int_CompareProjects) Then

            UpdateProgress("Comparing Projects " & mstrSynergyVer_Working & " & " & mstrSynergyVer_Int & "...")

            AdminSystemCommon.CompareWeltavelProjects(mstrSynergyVer_Working, mstrSynergyVer_Int)

            UpdateProgress("Compare of Projects " & mstrSynergyVer_Working & " & " & mstrSynergyVer_Int & " complete")


            SetListViewItemChecked(gstr320Int_CompareProjects)

            ' The prompt lists the earlier working and Int steps as a summary before the Int
            ' build, whether or not they ran in this run.
            If OKToContinue("Reconciled " & mstrSynergyVer_Working & " to pull in AssemblyInfo Updates" & vbCrLf & "Checked in Task for Version Nos" & vbCrLf & "Reconciled " & mstrSynergyVer_Int & vbCrLf & "Compared Working & Int projects" & vbCrLf & vbCrLf & vbCrLf & "Ready to run Nant in " & mstrSynergyVer_Int) = False Then Exit Sub

        End If

        If IsListViewItemChecked(gstr330Int_Nant) Then

            UpdateProgress("Running Nant on " & mstrSynergyVer_Int & "...")

            RunNant("w:\Weltavel-" & mstrSynergyVer_Int & "\weltavel", "weltavel_all.build", "")

            UpdateProgress("Nant complete")

            ' As with the working build, the exit code is dropped and only this prompt stands
            ' between the build and the MSI checks.
            If OKToContinue("Nant of " & mstrSynergyVer_Int & " complete") = False Then Exit Sub
            SetListViewItemChecked(gstr330Int_Nant)
        End If
        '--------------------------------------------------------------------------------
        ' Check the INT MSI files to ensure they have the correct files included

        If IsListViewItemChecked(gstr335Int_CheckMSIs) Then

            ' A manual check only. The run pauses on the prompt, and the step is done once OK is
            ' pressed.
            UpdateProgress("Need to manually check the MSIs...")

            If OKToContinue("now check the 4 msi files in " & mstrSynergyVer_Int & " to ensure the contents are correct") = False Then Exit Sub

            UpdateProgress("MSIs manually checked")

            SetListViewItemChecked(gstr335Int_CheckMSIs)

        End If


        If IsListViewItemChecked(gstr340Int_EditMSIWithORCA) Then

            UpdateProgress("Editing INT MSI with Orca...")

            ' The same instructions are written to the log and shown in the prompt, so the log
            ' records what the person editing was asked to change.
            AppendTextToLogfile("About to use Orca to edit the MSI files in int" & vbCrLf & _
            "Edit Table=Property, Row=FolderForm_AllUsers, Change Value from ""ME"" to ""ALL""" & vbCrLf & _
            "Table=Property, Add Row=ALLUSERS, Value=2", "Edit Orca")

            If OKToContinue("About to use Orca to edit the MSI files in int" & vbCrLf & _
            "Edit Table=Property, Row=FolderForm_AllUsers, Change Value from ""ME"" to ""ALL""" & vbCrLf & _
            "Table=Property, Add Row=ALLUSERS, Value=2") = False Then Exit Sub


            ' Each call opens one MSI and waits up to 3000 seconds for the editor to close before
            ' the next one opens. Exit codes are logged but not tested. The four paths are the
            ' Release outputs of the Int Nant build, so they must match its folder layout.
            RunOrcaToEditMSIFile("w:\Weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi")
            RunOrcaToEditMSIFile("W:\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_installer\weltavel gui client setup\Release\Weltavel GUI Client Setup.msi")
            RunOrcaToEditMSIFile("W:\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi")
            RunOrcaToEditMSIFile("W:\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_server_utils\weltavel server utils setup\Release\weltavel server utils setup.msi")

            ' Asked after all four editor sessions close, as the last confirmation before the step
            ' is marked done.
            If OKToContinue("Manually edited int MSI files") = False Then Exit Sub

            SetListViewItemChecked(gstr340Int_EditMSIWithORCA)

        End If

        If IsListViewItemChecked(gstr350Int_Reconcile) Then

            UpdateProgress("Reconciling " & mstrSynergyVer_Int & "...")

            m_ccm.CcmRole_Set("build_mgr")

            intRC = m_ccm.CcmReconcile_UpdateDB("Weltavel-" & mstrSynergyVer_Int)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Reconciling " & mstrSynergyVer_Int)
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Reconciling " & mstrSynergyVer_Int, m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            UpdateProgress("Reconcile of " & mstrSynergyVer_Int & " complete")

            SetListViewItemChecked(gstr350Int_Reconcile)

        End If


        ' Copy the required files from the int reconciled workarea to the installation dir
        If IsListViewItemChecked(gstr355Int_CopyProductFilesToInstallDir) Then

            UpdateProgress("Copying int install files to installation directory...")

            ' CreateDirectory does nothing when the folder already exists, so it is the copies
            ' below, not this call, that limit reruns.
            System.IO.Directory.CreateDirectory(strInstallDirectory)
            System.IO.Directory.CreateDirectory(strExitsDir)
            ' These copies do not overwrite and sit outside any Try. A rerun into a folder that
            ' already holds the files throws out of CreateWeltavelBaseline and leaves this step
            ' ticked, while the button handler's Finally still re-enables the button.
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi", _
            strInstallDirectory & "\" & gcstrWeltavelServiceSetup_msi)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_installer\weltavel GUI Client setup\Release\Weltavel GUI Client Setup.msi", _
            strInstallDirectory & "\" & gcstrWeltavelGUIClientSetup_msi)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi", _
            strInstallDirectory & "\" & gcstrWeltavelEvalSetup_msi)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_server_utils\weltavel server utils setup\Release\weltavel server utils setup.msi", _
            strInstallDirectory & "\weltavel server utils setup.msi")
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_backend\weltavel exits\bin\weltavel exits.dll", _
            strExitsDir & "\weltavel exits.dll")
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_backend\weltavel exits\bin\weltavel exits.pdb", _
            strExitsDir & "\weltavel exits.pdb")

            ' Opens the install folder once all six files are in place.
            ZalvaRen.Utilities.FileOperations.OpenFile(strInstallDirectory, "")

            UpdateProgress("Copying complete")

            SetListViewItemChecked(gstr355Int_CopyProductFilesToInstallDir)

        End If

        If IsListViewItemChecked(gstr360Int_CreateBaseline) Then

            UpdateProgress("Creating the baseline in " & mstrSynergyVer_Int & "...")

            intRC = m_ccm.CcmBaseline_Create(strVersion_xyz, strVersion_xyz, mstrSynergyRelease, "Integration Testing", AdminSystemCommon.GetWeltavelSynergyProjects(), mstrSynergyVer_Int)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Create Baseline " & strVersion_xyz)
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Creating Baseline " & strVersion_xyz, m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            ' The dated name is the Int version plus "_" plus strDateCurrent, the same name the
            ' version step queries next. Both use the date taken when the run started.
            m_ccm.CcmProject_Show("weltavel-" & mstrSynergyVer_Int & "_" & strDateCurrent)

            UpdateProgress("Create of " & mstrSynergyVer_Int & " baseline complete")

            SetListViewItemChecked(gstr360Int_CreateBaseline)

        End If

        If IsListViewItemChecked(gstr370Int_SetVersionsOnBaseline) Then

            UpdateProgress("Setting new baseline version (projects & products) to be :" & strVersion_xyz)

            ' Query the Int baseline to find what date has been assigned
            intRC = m_ccm.Ccm_Command("query /v " & mstrSynergyVer_Int & "_" & strDateCurrent)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Query for date")
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Querying for dates", m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            ' Change the version numbers
            m_ccm.CcmRole_Set("ccm_admin")

            ' Issued straight after the query above, with the trailing '@' left for ccm to
            ' resolve, so the two commands stay adjacent and in this order.
            intRC = m_ccm.Ccm_Command("attr /m version /v " & strVersion_xyz & " @")

            AppendTextToLogfile(m_ccm.FormattedOutput, "Modify Version ")
            ' Any text in Output counts as a failure: intRC 0 with output becomes 4, so
            ' ErrorMessageOnFailure shows it and returns 4. A clean attr run is expected to print
            ' nothing.
            If m_ccm.Output.Length > 0 Then intRC = intRC + 4

            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Amending Attributes", m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            UpdateProgress("New baseline versions set")

            SetListViewItemChecked(gstr370Int_SetVersionsOnBaseline)

            ' Back to build_mgr only on success. An exit above leaves ccm_admin set until the next
            ' run sets build_mgr at the start of the Int section.
            m_ccm.CcmRole_Set("build_mgr")

        End If


        ' Place a copy of the installation files onto Thruster

        If IsListViewItemChecked(gstr380Int_CopyProductFilesToThruster) Then

            UpdateProgress("Copying " & mstrSynergyVer_Int & " install files to Thruster installation directory...")

            ' Unticked by default. Like the install-folder copies, these do not overwrite, so the
            ' folder must not already hold these four files.
            System.IO.Directory.CreateDirectory(strThrusterDirectory)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi", _
            strThrusterDirectory & "\" & gcstrWeltavelServiceSetup_msi)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_installer\weltavel GUI Client setup\Release\Weltavel GUI Client Setup.msi", _
            strThrusterDirectory & "\" & gcstrWeltavelGUIClientSetup_msi)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi", _
            strThrusterDirectory & "\" & gcstrWeltavelEvalSetup_msi)
            System.IO.File.Copy("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_Int & "\weltavel\weltavel_server_utils\weltavel server utils setup\Release\weltavel server utils setup.msi", _
            strThrusterDirectory & "\weltavel server utils setup.msi")

            UpdateProgress("Copying complete")
            ' Cancel here leaves the step ticked though the copies are done, so a rerun would meet
            ' the non-overwriting copies again.
            If OKToContinue(mstrSynergyVer_Int & " Install files copyied to " & vbCrLf & strThrusterDirectory) = False Then Exit Sub

            SetListViewItemChecked(gstr380Int_CopyProductFilesToThruster)

        End If

        If IsListViewItemChecked(gstr390Int_DailyBackupOfBuild) Then
            ' Not a Synergy task - MANUAL
            UpdateProgress("Manually take ad-hoc backup of workarea...")


            ' Nothing here checks the backup. It is done by hand, and the message box only waits
            ' for OK.
            MsgBox("Create a backup copy of Weltavel-" & mstrSynergyVer_Working & " to the backup directory and name it " & strVersion_xyz & vbCrLf & "Let it chunder in the background while you continue...")

            UpdateProgress("Assume manual backup taken")

            If OKToContinue("Manual backup of " & mstrSynergyVer_Working & " taken.") = False Then Exit Sub

            SetListViewItemChecked(gstr390Int_DailyBackupOfBuild)

        End If

        If IsListViewItemChecked(gstr385Int_SynergyWASnapshot) Then

            UpdateProgress("Creating a Synergy snapshot of the new baseline...")

            ' The snapshot goes to a workarea folder named after the release, for example
            ' weltavel-3.1Build7.
            intRC = m_ccm.CcmWorkAreaSnapshot("weltavel-" & strVersion_xyz, "P:\WorkAreas\propel\weltavel-" & strVersion_xyz, True)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Workarea snapshot of " & strVersion_xyz)
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Workarea snapshot of " & strVersion_xyz, m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub


            UpdateProgress("Synergy Workarea snapshot taken of Weltavel-" & strVersion_xyz)

            SetListViewItemChecked(gstr385Int_SynergyWASnapshot)

        End If


        ' *************************************************************************
        '                           UAT project
        ' *************************************************************************
        m_ccm.CcmRole_Set("build_mgr")

        If IsListViewItemChecked(gstr410UAT_Reconfig) Then

            UpdateProgress("Reconfiguring " & mstrSynergyVer_UAT & "...")

            m_ccm.CcmProject_Show("weltavel-" & mstrSynergyVer_UAT)
            intRC = m_ccm.CcmReconfigure("weltavel-" & mstrSynergyVer_UAT, True)
            AppendTextToLogfile(m_ccm.FormattedOutput, "Reconfigure " & mstrSynergyVer_UAT)
            intRC = ErrorMessageOnFailure(intRC, m_ccm.Error, "Reconfiguring " & mstrSynergyVer_UAT, m_ccm.FormattedOutput)
            If intRC > 0 Then Exit Sub

            UpdateProgress("Reconfigure of uat complete")

            If OKToContinue(mstrSynergyVer_UAT & " Reconfigured.") = False Then Exit Sub

            m_ccm.CcmProject_Show("weltavel-" & mstrSynergyVer_UAT)

            SetListViewItemChecked(gstr410UAT_Reconfig)

        End If

        If IsListViewItemChecked(gstr420UAT_CompareProjects) Then

            UpdateProgress("Comparing Projects " & mstrSynergyVer_Working & " & " & mstrSynergyVer_UAT & "...")

            AdminSystemCommon.CompareWeltavelProjects(mstrSynergyVer_Working, mstrSynergyVer_UAT)

            UpdateProgress("Compare of Projects " & mstrSynergyVer_Working & " & " & mstrSynergyVer_UAT & " complete")

            If OKToContinue(mstrSynergyVer_Working & " & " & mstrSynergyVer_UAT & " compared.") = False Then Exit Sub

            SetListViewItemChecked(gstr420UAT_CompareProjects)

        End If
        ' *************************************************************************
        '                           Post Build Actions
        ' *************************************************************************
        '    Rebuild the UDMS Plugins, which use the Int release versions of the DLLs
        UpdateProgress("Post Build Tasks...")

        ' Shared by the rebuild and copy steps, so the copy step reads the DLL from the folder the
        ' rebuild writes into, whether or not the rebuild ran this time.
        Dim strWeltavelPlugins As String = "W:\weltavel plugins it dev-1.1kestrel\weltavel plugins it dev"

        If IsListViewItemChecked(gstr510Post_ReBuildPlugins) Then

            UpdateProgress("Running Nant on UDMS Plugins...")

            RunNant(strWeltavelPlugins, "weltavel plugins it dev.build", strOutput)
            ' Success is read from Nant's text, not its exit code: the output must contain "BUILD
            ' SUCCEEDED - 0 non-fatal error". Any other output ends the run with this step still
            ' ticked.
            If strOutput.IndexOf("BUILD SUCCEEDED - 0 non-fatal error") = -1 Then
                UpdateProgress("Nant on Plugins complete - with errors")
                Exit Sub
            Else
                UpdateProgress("Nant on Plugins complete - successful")
                ' Only a successful build is marked done. The copy step below can still be ticked
                ' and run later even if this build never passed.
                SetListViewItemChecked(gstr510Post_ReBuildPlugins)
            End If

        End If

        If IsListViewItemChecked(gstr520Post_CopyPluginsDLLs) Then

            UpdateProgress("Copying the UDMS Plugins...")

            ' Starts with a backslash so it can be appended straight to a folder path. The source
            ' file comes from the separate ...DevFull constant under the plugins build folder.
            Dim strFileName As String = "\" & gcstrWeltavel_Plugins_IT_Dev

            Try
                System.IO.Directory.CreateDirectory(strPluginsDir)
                ' The old DLL is deleted first because the copy that follows does not overwrite.
                ' File.Delete raises no error when the file is absent.
                System.IO.File.Delete(strPluginsDir & strFileName)
                System.IO.File.Copy(strWeltavelPlugins & "\" & gcstrWeltavel_Plugins_IT_DevFull, strPluginsDir & strFileName)
                If OKToContinue("Plugins copied to : " & strPluginsDir) = False Then Exit Sub
            Catch ex As Exception
                MsgBox("Oops : " & ex.ToString)
            End Try

            Dim strTargetCopyDir As String
            Try
                strTargetCopyDir = "P:\ZalvaRen\Weltavel Databases\UDMSDemonstration\PluginsMasterDir"
                ' This copy and the three after it overwrite, and each has its own Try. A missing
                ' target folder shows the exception and moves on to the next target, and only
                ' Cancel on a prompt stops the run.
                System.IO.File.Copy(strPluginsDir & strFileName, strTargetCopyDir & strFileName, True)
                If OKToContinue("Plugins copied to : " & strTargetCopyDir) = False Then Exit Sub
            Catch ex As Exception
                MsgBox("Oops : " & ex.ToString)
            End Try


            Try
                strTargetCopyDir = "P:\ZalvaRen\Weltavel Databases\ZalvaRenUDMSCopy\PluginsMasterDir"
                System.IO.File.Copy(strPluginsDir & strFileName, strTargetCopyDir & strFileName, True)
                If OKToContinue("Plugins copied to : " & strTargetCopyDir) = False Then Exit Sub
            Catch ex As Exception
                MsgBox("Oops : " & ex.ToString)
            End Try

            Try
                strTargetCopyDir = "E:\ZalvaRen\Databases\UDMSDemonstration\PluginsMasterDir"
                System.IO.File.Copy(strPluginsDir & strFileName, strTargetCopyDir & strFileName, True)
                If OKToContinue("Plugins copied to : " & strTargetCopyDir) = False Then Exit Sub
            Catch ex As Exception
                MsgBox("Oops : " & ex.ToString)
            End Try

            Try
                strTargetCopyDir = "E:\ZalvaRen\Databases\ZalvaRenUDMSCopy\PluginsMasterDir"
                System.IO.File.Copy(strPluginsDir & strFileName, strTargetCopyDir & strFileName, True)
                If OKToContinue("Plugins copied to : " & strTargetCopyDir) = False Then Exit Sub
            Catch ex As Exception
                MsgBox("Oops : " & ex.ToString)
            End Try

            If OKToContinue("Copy of Plugins complete") = False Then Exit Sub
            SetListViewItemChecked(gstr520Post_CopyPluginsDLLs)

        End If

        If IsListViewItemChecked(gstr600_CopyAdminSystemToInstallDir) Then
            Try
                UpdateProgress("Copying AdminSystem exe to the installation directory...")
                ' A failed copy shows the exception and skips the remaining copies in this block.
                ' The step still goes on to its prompt and can be marked done.
                System.IO.Directory.CreateDirectory(strAdminSystemDir)
                System.IO.File.Copy("P:\WorkAreas\propel\adminsystem-1\adminsystem\adminsystem\bin\AdminSystem.exe", strAdminSystemDir & "\AdminSystem.exe")
                System.IO.File.Copy("P:\WorkAreas\propel\adminsystem-1\adminsystem\adminsystem\bin\AdminSystem.pdb", strAdminSystemDir & "\AdminSystem.pdb")
                System.IO.File.Copy("P:\WorkAreas\propel\adminsystem-1\adminsystem\adminsystem\bin\ZalvaRenUtilities.dll", strAdminSystemDir & "\ZalvaRenUtilities.dll")
                System.IO.File.Copy("P:\WorkAreas\propel\adminsystem-1\adminsystem\adminsystem\bin\ZalvaRenUtilities.pdb", strAdminSystemDir & "\ZalvaRenUtilities.pdb")

            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try

            ' Opens the install folder, which is the parent of the AdminSystem subfolder just
            ' filled.
            ZalvaRen.Utilities.FileOperations.OpenFile(strInstallDirectory, "")

            UpdateProgress("Copying complete")

            If OKToContinue("AdminSystem.exe copied to " & vbCrLf & strInstallDirectory) = False Then Exit Sub

            SetListViewItemChecked(gstr600_CopyAdminSystemToInstallDir)

        End If

        If IsListViewItemChecked(gstr605_ZipUpSource_AddToInstallDir) Then

            UpdateProgress("Copy source to the installation directory...")


            ' Zipping and copying the source is manual, and OK marks the step done.
            If OKToContinue("Click when you have manually done the zipping & copying (of the latest source to installation directory)") = False Then Exit Sub

            SetListViewItemChecked(gstr605_ZipUpSource_AddToInstallDir)

        End If
        If IsListViewItemChecked(gstr610_LaunchFileZilla) Then

            UpdateProgress("Launching File Zilla...")

            ' The upload itself is manual. The prompt holds the run until it is confirmed.
            ZalvaRen.Utilities.FileOperations.OpenFile("C:\Program Files\FileZilla\FileZilla.exe", Nothing)

            UpdateProgress("File Zilla Launched")

            If OKToContinue("File Zilla Launched - manually copy the Install directory (" & strInstallDirectory & " ) to Thruster (www.zalvaren.example\'the website root')") = False Then Exit Sub

            SetListViewItemChecked(gstr610_LaunchFileZilla)

        End If
        If IsListViewItemChecked(gstr730UAT_Nant) Then

            UpdateProgress("Running Nant on " & mstrSynergyVer_UAT & "...")

            ' Exit code dropped again, with the prompt as the only gate before the UAT MSI steps.
            RunNant("w:\Weltavel-" & mstrSynergyVer_UAT & "\weltavel", "weltavel_all.build", "")

            UpdateProgress("Nant on " & mstrSynergyVer_UAT & " complete")

            If OKToContinue("Nant run in " & mstrSynergyVer_UAT) = False Then Exit Sub

            SetListViewItemChecked(gstr730UAT_Nant)

        End If

        If IsListViewItemChecked(gstr740UAT_EditMSIWithORCA) Then

            UpdateProgress("Editing UAT MSI with Orca...")


            If OKToContinue("About to run Orca on the 3 release MSI files in UAT") = False Then Exit Sub

            ' Two prompts come before the first file opens: a notice, then the edits to make in
            ' each file.
            If OKToContinue("Edit the MSI files in UAT" & vbCrLf & _
                                                    "Edit Table=Property, Row=FolderForm_AllUsers, Change Value from ""ME"" to ""ALL""" & vbCrLf & _
                                                    "Table=Property, Add Row=ALLUSERS, Value=2") = False Then Exit Sub

            RunOrcaToEditMSIFile("w:\Weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi")
            RunOrcaToEditMSIFile("W:\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_installer\weltavel GUI Client setup\Release\Weltavel GUI Client Setup.msi")
            RunOrcaToEditMSIFile("W:\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi")
            RunOrcaToEditMSIFile("W:\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_server_utils\weltavel server utils setup\Release\weltavel server utils setup.msi")

            ' Asked after the four editor sessions, as with the Int edit step.
            If OKToContinue("UAT MSI files have been edited") = False Then Exit Sub

            SetListViewItemChecked(gstr740UAT_EditMSIWithORCA)

        End If

        If IsListViewItemChecked(gstr760UAT_DeleteUATMSIs) Then

            UpdateProgress("Deleting UAT install files")

            ' File.Delete raises no error when a file is already gone, as long as its folder
            ' exists, so this step can be repeated.
            System.IO.File.Delete("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi")
            System.IO.File.Delete("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_installer\weltavel GUI Client setup\Release\Weltavel GUI Client Setup.msi")
            System.IO.File.Delete("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi")
            System.IO.File.Delete("P:\WorkAreas\propel\weltavel-" & mstrSynergyVer_UAT & "\weltavel\weltavel_server_utils\weltavel server utils setup\Release\weltavel server utils setup.msi")

            UpdateProgress("Deleting complete")
            If OKToContinue("UAT Install files deleted") = False Then Exit Sub
            SetListViewItemChecked(gstr760UAT_DeleteUATMSIs)

        End If

        If IsListViewItemChecked(gstr930POST_TaskListInTextFile) Then

            UpdateProgress("Post install task list")

            Dim strInstall_Other_Tasks_File As String
            strInstall_Other_Tasks_File = "\\fileserver.example\files\ZalvaRen\Weltavel Documentation\Build & Install - Finishing Off Tasks.doc"
            ' Opens the finishing-tasks document, and the message box then holds the run showing
            ' the document's path.
            ZalvaRen.Utilities.FileOperations.OpenFile(strInstall_Other_Tasks_File, "")
            MsgBox("Perform the post install tasks defined in" & vbCrLf & "\\fileserver.example\files\ZalvaRen\Weltavel Documentation\Build & Install - Finishing Off Tasks.doc")

            UpdateProgress("Post install task list in hand")

            If OKToContinue("Post install tasks in hand?") = False Then Exit Sub

            SetListViewItemChecked(gstr930POST_TaskListInTextFile)

        End If


        ' Opens the main log at the end. A ticked stop item lets a run reach this point with every
        ' remaining step skipped.
        ZalvaRen.Utilities.FileOperations.OpenFile(mstrLogFilePathName, Nothing)
        UpdateProgress("Finished")

        MsgBox("Finished")

    End Sub

    ''' <summary>
    ''' Returns 4 and shows the step name, error text and formatted output when the code is positive
    ''' or the error text is non-empty. Code 0 with error text "x" still gives 4. Otherwise it
    ''' returns the function's default 0 with no message. Callers overwrite intRC with this result
    ''' and test only for &gt; 0.
    ''' </summary>
    Private Function ErrorMessageOnFailure(ByVal rintRC As Integer, _
                                           ByVal rstrError As String, _
                                           ByVal rstrFunction As String, ByVal rstrFormattedOutput As String) As Integer
        If rintRC > 0 Or rstrError.Length > 0 Then
            MsgBox("Error in :" & rstrFunction & vbCrLf & rstrError & vbCrLf & vbCrLf & rstrFormattedOutput)
            ErrorMessageOnFailure = 4
        Else
            ' No Error 
        End If
    End Function

    ''' <summary>
    ''' True only when OK is pressed. Cancel, or closing the box, gives False, and callers then
    ''' leave CreateWeltavelBaseline.
    ''' </summary>
    Private Function OKToContinue(ByVal rstrMsg As String) As Boolean
        OKToContinue = (MsgBox(rstrMsg & vbCrLf & vbCrLf & "Press OK to continue or Cancel to stop the build", MsgBoxStyle.OKCancel) = MsgBoxResult.OK)
    End Function

    ''' <summary>
    ''' Looks up the workarea folder for project, hyphen and version (project "A" and version "3"
    ''' give "A-3") and hands it to the overload below. Returns 4 when no folder comes back,
    ''' otherwise that overload's result.
    ''' </summary>
    Private Function UpdateAssemblyVersions_and_VDProjFiles(ByVal rstrProject As String, _
                                                            ByVal rstrVersion As String) As Integer
        Dim strBaseDirectory As String
        ' The workarea path comes back in strBaseDirectory. An empty value means Synergy returned
        ' nothing for a name such as "Weltavel-3kestrel".
        m_ccm.CcmWorkArea_Get(rstrProject & "-" & rstrVersion, False, False, strBaseDirectory)

        If strBaseDirectory = "" Then
            MsgBox("Looked at Synergy to find the Workarea baseline for project " & rstrProject & "-" & rstrVersion & " and nothing was returned. Is Synergy currently running?")
            UpdateAssemblyVersions_and_VDProjFiles = 4
            Exit Function
        End If

        UpdateAssemblyVersions_and_VDProjFiles = UpdateAssemblyVersions_and_VDProjFiles(strBaseDirectory)
    End Function

    ''' <summary>
    ''' Writes version x.y.z from the form into four VDProj files, then x.y.z.* into fourteen
    ''' AssemblyInfo.vb files, all under the given workarea folder; "3.1" and "7" give "3.1.7" and
    ''' "3.1.7.*". The first VDProj update returning a positive code stops the work and returns that
    ''' code. Earlier VDProj files are left changed and no AssemblyInfo file is touched.
    ''' AssemblyInfo results are not tested, so once all four VDProj files pass the function returns
    ''' 0.
    ''' </summary>
    Private Function UpdateAssemblyVersions_and_VDProjFiles(ByVal rstrBaseDirectory As String) As Integer
        Dim intRC As Integer
        Dim strVersionXYZ As String = Me.txtRelease_xy.Text & "." & Me.txtBuildVersion_z.Text
        Dim strVersionXYZW As String

        ' VDProj Version Update
        intRC = SetVDProjVersionCaller(rstrBaseDirectory & "\weltavel_installer\weltavel gui client setup", "weltavel gui client setup.vdproj", strVersionXYZ)
        If intRC > 0 Then
            UpdateAssemblyVersions_and_VDProjFiles = intRC
            Exit Function
        End If

        intRC = SetVDProjVersionCaller(rstrBaseDirectory & "\weltavel_installer\weltavel eval setup", "weltavel eval setup.vdproj", strVersionXYZ)
        If intRC > 0 Then
            UpdateAssemblyVersions_and_VDProjFiles = intRC
            Exit Function
        End If

        intRC = SetVDProjVersionCaller(rstrBaseDirectory & "\weltavel_services\weltavel service setup", "weltavel service setup.vdproj", strVersionXYZ)
        If intRC > 0 Then
            UpdateAssemblyVersions_and_VDProjFiles = intRC
            Exit Function
        End If

        intRC = SetVDProjVersionCaller(rstrBaseDirectory & "\weltavel_server_utils\weltavel server utils setup", "weltavel server utils setup.vdproj", strVersionXYZ)
        If intRC > 0 Then
            UpdateAssemblyVersions_and_VDProjFiles = intRC
            Exit Function
        End If

        ' Weltavel Assembly Info update
        'Having this use x.x.x.* is much more maintainable.
        strVersionXYZW = strVersionXYZ & ".*"

        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_gui_client\weltavel gui\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_gui_client\weltavel controls\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_gui_client\ZalvaRenGUIUtilities\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_backend\weltavel common\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_backend\weltavel exits\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_backend\weltavel server\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_backend\weltavel server interface\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_backend\weltavel ui\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_backend\ZalvaRenUtilities\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_installer\weltavel custom installer\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_server_utils\weltavel server utils\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_services\weltavel server service\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_services\weltavel query server service\AssemblyInfo.vb", strVersionXYZW)
        ZalvaRen.Utilities.FileOperations.AssemblyInfo_SetVersion(rstrBaseDirectory & "\weltavel_services\weltavel index server service\AssemblyInfo.vb", strVersionXYZW)

    End Function

    ''' <summary>
    ''' Clears the read-only flag on the file so SetVDProjVersion can rewrite it. It logs that
    ''' call's output under a title naming the file and returns its code, which callers treat as
    ''' failure when positive.
    ''' </summary>
    Public Function SetVDProjVersionCaller(ByVal rstrVDProgPath As String, _
                                           ByVal rstrVDProjFile As String, _
                                           ByRef rstrNewVersion As String) As Integer
        ZalvaRen.Utilities.FileOperations.File_ReadOnlyOff(rstrVDProgPath & "\" & rstrVDProjFile)
        Dim intRC As Integer
        Dim strOutput As String
        intRC = AdminSystemCommon.SetVDProjVersion(rstrVDProgPath & "\" & rstrVDProjFile, rstrNewVersion, strOutput)
        AppendTextToLogfile(strOutput, "Updating Version for " & rstrVDProjFile)
        SetVDProjVersionCaller = intRC
    End Function

    ''' <summary>
    ''' Appends a separator line, the current time and the text to the run's main log file.
    ''' </summary>
    Private Sub AppendTextToLogfile(ByVal rstrText As String)
        'Append the string to the file 
        Dim strSeperatorLine As String = "_______________________________________________________________" & vbCrLf
        ZalvaRen.Utilities.FileOperations.File_AppendText(mstrLogFilePathName, strSeperatorLine & Now() & vbCrLf & rstrText, True)
    End Sub

    ''' <summary>
    ''' With a non-empty title, the text is first saved whole to its own file named title, hyphen,
    ''' yyyyMMdd HH-mm-ss and .txt in the log folder, so title "Orca" gives a file starting "Orca-".
    ''' Title and text then go to the main log. An empty title skips the separate file. Names carry
    ''' seconds only, so two calls with one title in the same second get the same name.
    ''' </summary>
    Private Sub AppendTextToLogfile(ByVal rstrText As String, ByVal rstrTitle_FileNamePrefix As String)
        If rstrTitle_FileNamePrefix <> "" Then
            ' To save the ouput of the runprocess just save the output straightout
            ZalvaRen.Utilities.FileOperations.String_To_File(rstrText, _
                                                     mstrLogFileDir & System.IO.Path.DirectorySeparatorChar & _
                                                     rstrTitle_FileNamePrefix & _
                                                     "-" & Format(Now(), "yyyyMMdd HH-mm-ss") & ".txt", True)
        End If
        AppendTextToLogfile(rstrTitle_FileNamePrefix & vbCrLf & rstrText)
    End Sub

    Private Sub cmdCreateBaseline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateBaseline.Click
        ' Off while a run is in progress, so a click handled during the run cannot start another.
        cmdCreateBaseline.Enabled = False
        ' The Finally re-enables the button even when an exception escapes the run.
        Try
            CreateWeltavelBaseline()
        Finally
            cmdCreateBaseline.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Compares any two versions typed into the compare boxes, outside the checklist.
    ''' </summary>
    Private Sub cmdCompareWeltavel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCompareWeltavel.Click
        AdminSystemCommon.CompareWeltavelProjects(Me.txtVersionCompare1.Text, Me.txtVersionCompare2.Text)
    End Sub

    ''' <summary>
    ''' Takes a workarea folder path directly and skips the ccm workarea lookup. Its return code is
    ''' discarded, so failures show only in message boxes and the log.
    ''' </summary>
    Private Sub cmdUpdateAssemblyVersions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdateAssemblyVersions.Click
        UpdateAssemblyVersions_and_VDProjFiles(Me.txtUpdateAssemblyVersions.Text)
    End Sub

    Private Sub UpdateProgress(ByVal rstrWhereWeUpTo As String)
        ' DoEvents lets the form repaint and handle clicks between long steps, which is how
        ' ticking the stop item mid-run takes effect. Create Baseline itself stays disabled until
        ' the run ends.
        Me.txtProgress.Text &= vbCrLf & Format(Now, "HH:mm:ss") & vbTab & rstrWhereWeUpTo
        ' Moving the caret to the end and scrolling keeps the newest line in view.
        Me.txtProgress.SelectionStart = Me.txtProgress.Text.Length
        Me.txtProgress.ScrollToCaret()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A ticked chkAll builds everything from weltavel_all.build. Otherwise RunNantWeltavel builds
    ''' only the ticked parts.
    ''' </summary>
    Private Sub cmdNant_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNant.Click
        If Me.chkAll.CheckState = CheckState.Checked Then
            UpdateProgress("Nant build of " & Me.txtNantDirectory.Text & "weltavel_all.build")
            RunNant(Me.txtNantDirectory.Text, "weltavel_all.build", "")
        Else
            RunNantWeltavel(Me.txtNantDirectory.Text)
        End If

    End Sub

    ''' <summary>
    ''' Builds the ticked parts in a fixed order: backend, services, GUI client, installer. Each
    ''' build's exit code is dropped, so a failing part does not stop the next one.
    ''' </summary>
    Private Function RunNantWeltavel(ByVal rstrDirectory As String) As Integer
        Dim intRC As Integer

        If Me.chkBackend.CheckState = CheckState.Checked Then
            UpdateProgress("Nant build of " & rstrDirectory & "Backend")
            RunNant(rstrDirectory & "\Weltavel_Backend", "weltavel backend.build", "")
        End If

        If Me.chkServices.CheckState = CheckState.Checked Then
            UpdateProgress("Nant build of " & rstrDirectory & "Services")
            RunNant(rstrDirectory & "\Weltavel_Services", "weltavel services.build", "")
        End If

        If Me.chkGUI.CheckState = CheckState.Checked Then
            UpdateProgress("Nant build of " & rstrDirectory & "GUI")
            RunNant(rstrDirectory & "\Weltavel_gui_client", "weltavel gui client.build", "")
        End If

        If Me.chkInstaller.CheckState = CheckState.Checked Then
            UpdateProgress("Nant build of " & rstrDirectory & "Installer")
            RunNant(rstrDirectory & "\weltavel_installer", "weltavel installer.build", "")
        End If

        UpdateProgress("Nant builds complete")

        Return intRC
    End Function


    ''' <summary>
    ''' Runs Nant's compile target on the build file inside the given folder, waiting up to 3000
    ''' seconds (50 minutes). The formatted output goes to rstrOutput and to a log file titled
    ''' "Nant-" plus the build file name, and the exit code is the result.
    ''' </summary>
    Private Function RunNant(ByVal rstrDirectory As String, _
                             ByVal rstrBuildFile As String, _
                             ByRef rstrOutput As String) As Integer
        ' The wait cursor covers the blocking run and is reset once the process returns or fails
        ' to start.
        Cursor.Current = Cursors.WaitCursor

        Dim objRunProcess As New RunProcess

        objRunProcess.WorkingDirectory = rstrDirectory
        objRunProcess.MaximumWaitSeconds = 3000
        Try
            ' The build file name is quoted so names with spaces, such as "weltavel backend.build",
            ' pass as one argument, and "compile" is the target. A launch failure is shown and the
            ' run carries on, reading whatever output and exit code the process object holds.
            objRunProcess.StartProcess("c:\program files\Nant\Nant-0.85\bin\Nant.exe", _
                "-buildfile:""" & rstrBuildFile & """ compile")
        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & "Directory : " & rstrDirectory & vbCrLf & "BuildFile : " & rstrBuildFile)
        End Try

        Cursor.Current = Cursors.Default

        ' rstrOutput is ByRef, so this hands the output back to callers such as the plugins step,
        ' which reads it for its success text.
        rstrOutput = objRunProcess.FormattedOutput

        AppendTextToLogfile(objRunProcess.FormattedOutput, "Nant-" & rstrBuildFile)
        RunNant = objRunProcess.ExitCode

    End Function

    ''' <summary>
    ''' Opens one MSI in Orca for hand editing, after a message naming the file. The path is quoted
    ''' because it contains spaces. It waits up to 3000 seconds, logs the file name and output under
    ''' "Orca", and returns the exit code. Unlike RunNant, it does not catch a launch failure.
    ''' </summary>
    Private Function RunOrcaToEditMSIFile(ByVal rstrMSIFile As String) As Integer

        Cursor.Current = Cursors.WaitCursor

        Dim objRunProcess As New RunProcess
        MsgBox("Edit : " & rstrMSIFile)
        objRunProcess.MaximumWaitSeconds = 3000
        objRunProcess.StartProcess("c:\program files\orca\orca.exe", """" & rstrMSIFile & """")

        Cursor.Current = Cursors.Default

        AppendTextToLogfile("Orca edit of: " & rstrMSIFile & vbCrLf & vbCrLf & objRunProcess.FormattedOutput, "Orca")
        RunOrcaToEditMSIFile = objRunProcess.ExitCode

    End Function


    Private Sub cmdOpenLogDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenLogDir.Click
        ' Opens the per-run log folder set up in Load.
        ZalvaRen.Utilities.FileOperations.OpenFile(mstrLogFileDir)
    End Sub

    ''' <summary>
    ''' Pumps pending messages on each tick. The timer is enabled at the end of Load.
    ''' </summary>
    Private Sub ScreenRefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerScreenRefresh.Tick
        Application.DoEvents()
    End Sub

End Class
