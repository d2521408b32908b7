''' <summary>
''' Drives the ccm and ccmdb command-line tools. Each method builds an argument string and runs the
''' tool, keeping the command, standard output and error in fields that all methods share; Output,
''' Command, Error and FormattedOutput read them, so they reflect only the last command run. Most
''' methods use RunProcess and return its exit code. Those routed through ExecuteSynergyFunction run
''' messageview first; the ones that test the output return 0 only when a fixed completion phrase
''' appears, else 8, whatever the exit code. Codes 4 and 20 come from caught exceptions.
''' </summary>
Friend Class SynergyFunctions
    Private mzProcess As New RunProcess
    ''' <summary>
    ''' ccmdb is run only by the two database methods; every other command goes to ccm.
    ''' </summary>
    Private Const mcstrCCM As String = "C:\Program Files\Telelogic\CM Synergy 6.3\bin\ccm.exe"
    Private Const mcstrCCMdb As String = "C:\Program Files\Telelogic\CM Synergy 6.3\bin\ccmdb.exe"
    ''' <summary>
    ''' Output, error and command are overwritten by each call, messageview included, so read them
    ''' before running the next command.
    ''' </summary>
    Private mstrOutput As String
    Private mstrError As String
    Private mstrCmd As String

    ''' <summary>
    ''' Passes the parameters to ccm unchanged, for commands with no wrapper of their own.
    ''' </summary>
    Public Function Ccm_Command(ByVal rstrSynergyParms As String) As Integer
        Dim lzRunProcess As New RunProcess
        mstrCmd = rstrSynergyParms
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        Return lzRunProcess.ExitCode
    End Function

    ''' <summary>
    ''' The output of 'set role' with no role given is taken as the current role. rstrRole is set
    ''' only on exit code 0, with trailing CR and LF trimmed, so on failure it keeps what the caller
    ''' passed in.
    ''' </summary>
    Public Function CcmRole_Get(ByRef rstrRole As String) As Integer
        Dim lzRunProcess As New RunProcess

        mstrCmd = "set role"
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        If lzRunProcess.ExitCode = 0 Then
            rstrRole = lzRunProcess.Output.TrimEnd(ControlChars.Lf, ControlChars.Cr)
        End If
        Return lzRunProcess.ExitCode
    End Function

    Public Function CcmRole_Set(ByVal rstrRole As String) As Integer
        Dim lzRunProcess As New RunProcess

        mstrCmd = "set role " & rstrRole
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        Return lzRunProcess.ExitCode
    End Function

    ''' <summary>
    ''' Success rests on the task number that ParseVar finds between the markers 'Task ' and '
    ''' created' in the output: an empty result returns 8, anything else returns 0.
    ''' </summary>
    Public Function CcmTask_Create(ByVal rstrSynopsis As String, ByVal rstrResolver As String, _
                             ByVal rstrRelease As String, ByRef rstrTask_Created As String) As Integer

        Dim lzRunProcess As New RunProcess

        ' Cleared first so that a failed command leaves it empty, which the check below turns into
        ' 8.
        rstrTask_Created = ""
        mstrCmd = "task /create  /synopsis """ & rstrSynopsis & """ /resolver " & rstrResolver & " /release  " & rstrRelease
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        If lzRunProcess.ExitCode = 0 Then
            ZalvaRen.Utilities.StringFunctions.ParseVar(lzRunProcess.Output, Nothing, "Task ", rstrTask_Created, _
                                    " created")
        End If
        rstrTask_Created = rstrTask_Created.Trim
        If rstrTask_Created = "" Then
            Return 8
        End If
        Return 0
    End Function

    Public Function CcmTask_SetDefault(ByVal rstrTaskNo As String) As Integer
        Dim lzRunProcess As New RunProcess

        mstrCmd = "task /default " & rstrTaskNo
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        Return lzRunProcess.ExitCode
    End Function

    ''' <summary>
    ''' The exit code is ignored; only the text Task '&lt;number&gt;' checked in, with the number in
    ''' single quotes, gives 0.
    ''' </summary>
    Public Function CcmTask_Checkin(ByVal rstrTaskNo As String) As Integer
        mstrCmd = "task /checkin " & CcmTask_FileSpec(rstrTaskNo)
        ExecuteSynergyFunction(mstrCmd)
        If mstrOutput.IndexOf("Task '" & rstrTaskNo & "' checked in") = -1 Then
            Return 8
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Builds the object name of a task from its number, for example '42' gives
    ''' 'task42-1:task:probtrac'.
    ''' </summary>
    Public Shared Function CcmTask_FileSpec(ByVal rstrTaskNo As String) As String
        Return "task" & rstrTaskNo & "-1:task:probtrac"
    End Function

    ''' <summary>
    ''' Runs as ccm_admin, so the current role is saved and set back on each return path, including
    ''' Cancel. Nothing is deleted unless the user presses OK on a box showing the task's details
    ''' and objects. Any standard error text from the query or show, or a delete whose output lacks
    ''' 'Delete -- complete', writes FormattedOutput to a temp file and stops.
    ''' </summary>
    Public Sub CcmTask_Delete(ByVal rstrTaskNo As String)
        Dim lstrRoleSave As String

        CcmRole_Get(lstrRoleSave)
        CcmRole_Set("ccm_admin")

        Dim lzRunProcess As New RunProcess
        Dim lstrDisplay As String

        ' The #lf# and #tab# markers come back literally in the output and are turned into CRLF
        ' and tab below for the message box.
        mstrCmd = "query /u /n task" & rstrTaskNo & _
            " /f ""Task#tab#: %displayname #lf#Synopsys#tab#: %task_synopsis #lf#Status#tab#: %status#lf#Owner#tab#: %owner"" "
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error

        ' Failure here is judged by any text on standard error, not by the exit code.
        If mstrError.Length > 0 Then
            ZalvaRen.Utilities.FileOperations.String_To_Tempfile(FormattedOutput, "AdminSystem", "", "txt", True)
            CcmRole_Set(lstrRoleSave)
            Exit Sub
        End If

        lstrDisplay = mstrOutput & vbCrLf & vbCrLf
        lstrDisplay = lstrDisplay.Replace("#lf#", vbCrLf)
        lstrDisplay = lstrDisplay.Replace("#tab#", vbTab)

        mstrCmd = "task /show objects " & rstrTaskNo
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)
        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error

        If mstrError.Length > 0 Then
            ZalvaRen.Utilities.FileOperations.String_To_Tempfile(FormattedOutput, "AdminSystem", "", "txt", True)
            CcmRole_Set(lstrRoleSave)
            Exit Sub
        End If

        lstrDisplay = lstrDisplay & "Associated with Objects : " & vbCrLf & mstrOutput & vbCrLf

        If MsgBox(lstrDisplay, MsgBoxStyle.OkCancel, "Delete Task") = MsgBoxResult.Ok Then
            mstrCmd = "delete " & CcmTask_FileSpec(rstrTaskNo)
            lzRunProcess.StartProcess(mcstrCCM, mstrCmd)
            mstrOutput = lzRunProcess.Output
            mstrError = lzRunProcess.Error
            ' CompareMethod.Text makes the match case-insensitive; InStr returns 0 when the phrase
            ' is absent.
            If InStr(1, lzRunProcess.Output, "Delete -- complete", CompareMethod.Text) = 0 Then
                ZalvaRen.Utilities.FileOperations.String_To_Tempfile(FormattedOutput, "Admin System", "", "txt", True)
                CcmRole_Set(lstrRoleSave)
                Exit Sub
            Else
                MsgBox("Task " & rstrTaskNo & " successfully deleted")
            End If
        End If

        CcmRole_Set(lstrRoleSave)
    End Sub

    ''' <summary>
    ''' Only runs the query; its results are left in Output for the caller to read.
    ''' </summary>
    Public Function CcmQueryToList(ByVal rstrQueryParms As String, ByVal rstrResults As String) As Integer
        Dim lzRunProcess As New RunProcess
        mstrCmd = "query " & rstrQueryParms
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        Return lzRunProcess.ExitCode
    End Function

    ''' <summary>
    ''' Every project in the list gets the same version, for example projects A and B with version
    ''' 2.0 add ' /p A-2.0  /p B-2.0 '. An empty list adds no /p options.
    ''' </summary>
    Public Function CcmBaseline_Create(ByVal rstrBaselineName As String, _
                                       ByVal rstrDesc As String, _
                                       ByVal rstrRelease As String, _
                                       ByVal rstrPurpose As String, _
                                       ByVal rcolProjectList As KeyedCollection, _
                                       ByVal rstrVersion As String) As Integer
        Dim lstrProjectVersions As String

        Dim lzRunProcess As New RunProcess
        For Each lstrProject As String In rcolProjectList
            lstrProjectVersions = lstrProjectVersions & " /p " & lstrProject & "-" & rstrVersion & " "
        Next

        mstrCmd = "baseline /create " & rstrBaselineName & " /description """ & _
           rstrDesc & """ /release " & rstrRelease & " /purpose """ & rstrPurpose & """ " & lstrProjectVersions
        ExecuteSynergyFunction(mstrCmd)
        ' The phrase must match exactly, including the two spaces after the first full stop.
        If mstrOutput.IndexOf("Baseline creation complete.  100% complete.") = -1 Then
            Return 8
        End If
        Return 0
    End Function

    Public Function CcmWorkAreaSnapshot(ByVal rstrProjectVersion As String, _
                                        ByVal rstrDirectory As String, _
                                        ByVal rblnRecurse As Boolean) As Integer

        ' Project version and path are both quoted, so either may contain spaces.
        mstrCmd = "wa_snapshot """ & rstrProjectVersion & """ /path """ & rstrDirectory & """ "
        If rblnRecurse Then
            mstrCmd = mstrCmd & " /recurse"
        End If
        ExecuteSynergyFunction(mstrCmd)
        If mstrOutput.IndexOf("Work area snapshot update: 100% complete") = -1 Then
            Return 8
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns ExecuteSynergyFunction's code as is: the ccm exit code, or 20 on an exception. The
    ''' differences are left in Output.
    ''' </summary>
    Public Function CcmProject_Compare(ByVal rstrProject As String, ByVal rstrVersion1 As String, ByVal rstrVersion2 As String) As Integer
        mstrCmd = "diff /p " & rstrProject & "-" & rstrVersion1 & " " & rstrProject & "-" & rstrVersion2
        Return ExecuteSynergyFunction(mstrCmd)
    End Function

    ''' <summary>
    ''' Returns 0 only when the output holds 'Reconfigure complete', else 8.
    ''' </summary>
    Public Function CcmReconfigure(ByVal rstrProjectVersion As String, ByVal rblnRecurse As Boolean) As Integer
        CcmMessageView()

        mstrCmd = "reconfigure /p " & rstrProjectVersion
        If rblnRecurse Then
            mstrCmd = mstrCmd & " /recurse"
        End If
        ExecuteSynergyFunction(mstrCmd)
        If mstrOutput.IndexOf("Reconfigure complete") = -1 Then
            Return 8
        End If
        Return 0
    End Function

    ''' <summary>
    ''' The result is only the exit code, as no completion phrase is checked for this /gui run.
    ''' </summary>
    Public Function CcmReconcileGUI(ByVal rstrProjectVersion As String) As Integer
        CcmMessageView()

        mstrCmd = "reconcile /gui /recurse /ignore_uncontrolled /project " & rstrProjectVersion
        Return ExecuteSynergyFunction(mstrCmd)
    End Function

    ''' <summary>
    ''' Unlike the /gui form, this run is checked for 'Reconcile completed' and returns 8 without
    ''' it.
    ''' </summary>
    Public Function CcmReconcile_UpdateDB(ByVal rstrProjectVersion As String) As Integer
        CcmMessageView()

        mstrCmd = "reconcile /recurse /ignore_uncontrolled /update_db /project " & rstrProjectVersion
        ExecuteSynergyFunction(mstrCmd)
        If mstrOutput.IndexOf("Reconcile completed") = -1 Then
            Return 8
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Sets all three shared fields to messageview's own results, so calling it after another
    ''' command replaces that command's output.
    ''' </summary>
    Public Function CcmMessageView() As Integer
        Dim lzRunProcess As New RunProcess

        lzRunProcess.CreateNoWindow = True
        mstrCmd = "messageview"
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        Return lzRunProcess.ExitCode
    End Function

    ''' <summary>
    ''' Reads only the third line of the 'work_area /show' output. ParseVar splits it into the
    ''' maintain flag, the relative flag, a skipped field and the path between single quotes. Output
    ''' and Error are not updated here, so they still show the previous command, although Command is
    ''' set.
    ''' </summary>
    Public Function CcmWorkArea_Get(ByVal rstrProjectNameVersion As String, ByRef rblnWA_Maintain As Boolean, _
                                                       ByRef rblnWA_Relative As Boolean, ByRef rstrWA_path As String) As Integer

        Dim lzRunProcess As New RunProcess
        Dim lstrOutput As String
        Dim lstrWA_MaintainStr As String
        Dim lstrWA_RelativeStr As String
        Dim lstrWA_pathWithProject As String

        lzRunProcess.CreateNoWindow = True
        mstrCmd = "work_area /show /p """ & rstrProjectNameVersion & """"
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        lstrOutput = lzRunProcess.Output
        ' Lines are split on CRLF only, by swapping each pair for gcchrSeparator first. The third
        ' line (index 2) holds the work area settings, and fewer than three lines returns 8.
        Dim lstrSeparatedStrings() As String = lstrOutput.Replace(vbCrLf, gcchrSeparator).Split(gcchrSeparator)
        If lstrSeparatedStrings.Length < 3 Then
            Return 8
        End If
        lstrOutput = lstrSeparatedStrings(2)

        lstrWA_MaintainStr = ""
        lstrWA_RelativeStr = ""
        lstrWA_pathWithProject = ""
        ZalvaRen.Utilities.StringFunctions.ParseVar(lstrOutput, Nothing, _
                        " ", lstrWA_MaintainStr, " ", lstrWA_RelativeStr, _
                        " ", "", "'", lstrWA_pathWithProject, "'")

        ' CBool accepts text such as 'TRUE' or 'false' and throws InvalidCastException on other
        ' words, which this method does not catch.
        rblnWA_Maintain = CBool(lstrWA_MaintainStr)
        rblnWA_Relative = CBool(lstrWA_RelativeStr)
        ' The project name is appended, for example path 'C:\wa' with 'proj-1.0' gives
        ' 'C:\wa\proj'.
        rstrWA_path = lstrWA_pathWithProject & "\" & CcmProjectVersion_ToProject(rstrProjectNameVersion)

        Return 0
    End Function


    Public Function CcmProject_Show(ByVal rstrProjectVersion As String) As Integer
        Dim lzRunProcess As New RunProcess

        mstrCmd = "project /g /p " & rstrProjectVersion
        lzRunProcess.StartProcess(mcstrCCM, mstrCmd)

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error
        Return lzRunProcess.ExitCode

    End Function

    ''' <summary>
    ''' Splits at the '-' between project and version, the form the other methods build, for example
    ''' 'proj-1.0' gives 'proj' and '1.0'.
    ''' </summary>
    Public Shared Sub CcmProjectVersion_Split(ByVal rstrProjectVersion As String, ByRef rstrProject As String, _
                                              ByRef rstrVersion As String)

        ZalvaRen.Utilities.StringFunctions.ParseVar(rstrProjectVersion, rstrProject, "-", rstrVersion)

    End Sub

    ''' <summary>
    ''' Same split as CcmProjectVersion_Split, keeping only the project part.
    ''' </summary>
    Public Shared Function CcmProjectVersion_ToProject(ByVal rstrProjectVersion As String) As String
        Dim lstrVersion As String
        Dim lstrProject As String

        ZalvaRen.Utilities.StringFunctions.ParseVar(rstrProjectVersion, lstrProject, "-", lstrVersion)
        Return lstrProject
    End Function

    ''' <summary>
    ''' Same split as CcmProjectVersion_Split, keeping only the version part.
    ''' </summary>
    Public Shared Function CcmProjectVersion_ToVersion(ByVal rstrProjectVersion As String) As String
        Dim lstrVersion As String
        Dim lstrProject As String

        ZalvaRen.Utilities.StringFunctions.ParseVar(rstrProjectVersion, lstrProject, "-", lstrVersion)
        Return lstrVersion
    End Function

    ''' <summary>
    ''' Names the saveset and the ccmdb log from the database name and start time, both in one
    ''' backup directory. If the run throws, it returns 4 with the command, exception and process
    ''' output in rstrLogContents. Otherwise it returns 0 whatever the exit code, and
    ''' rstrLogContents holds the start time, command, any log read error, process output, the ccmdb
    ''' log between separator lines, and the end time.
    ''' </summary>
    Public Function Ccmdb_backup(ByVal rstrDatabaseName As String, ByRef rstrLogContents As String, _
                                   ByRef rstrLogFile As String) As Integer

        Dim lstrOutputPre As String = "ccmdb backup start time : " & Now & vbCrLf

        Dim lzRunProcess As New RunProcess

        Dim lstrOutputDB As String
        Dim lstrReadError As String
        Dim lstrOutputPost As String
        Dim lstrError As String

        Dim lstrSavesetTemp As String
        Dim lstrSavesetLongName As String
        Dim lstrDirectoryBackup As String

        ' The time uses hyphens because colons are not allowed in Windows file names; (ddd) adds
        ' the short day name.
        lstrSavesetTemp = rstrDatabaseName & "-" & Now.ToString("yyyy-MM-dd (ddd) HH-mm-ss")
        ZalvaRen.Utilities.FileOperations.String_To_Tempfile("in backup", "Admin System", "AdminSystem-Backup-Diag", "txt", False)

        lstrDirectoryBackup = "F:\Backup\#Synergy\"

        lstrSavesetLongName = lstrDirectoryBackup & lstrSavesetTemp & ".cpk"
        rstrLogFile = lstrDirectoryBackup & lstrSavesetTemp & ".log"

        mstrCmd = "backup " & """\\cmserver.example\databases\" & rstrDatabaseName & """ /t """ & lstrSavesetLongName & _
                """ /o """ & rstrLogFile & """"

        Try
            ' Gives the backup up to 60 * 60 = 3600 seconds, one hour.
            lzRunProcess.MaximumWaitSeconds = 60 * 60
            lzRunProcess.StartProcess(mcstrCCMdb, mstrCmd)

        Catch lzEx As Exception
            rstrLogContents = "Error in ccmdb_backup:" & vbCrLf & mstrCmd & vbCrLf & vbCrLf & lzEx.Message & vbCrLf _
                        & lzEx.StackTrace & vbCrLf & vbCrLf & lzRunProcess.FormattedOutput
            Return 4
        End Try

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error

        lstrError = ""
        ' An unreadable log only adds its read error to the report; it does not change the return
        ' code.
        If ZalvaRen.Utilities.FileOperations.File_To_String(rstrLogFile, lstrOutputDB, lstrReadError) > 0 Then
            lstrError = lstrError & vbCrLf & lstrReadError & vbCrLf
        End If


        lstrOutputPost = vbCrLf & "ccmdb backup end time : " & Now
        Dim lstrBreaker As String = vbCrLf & "______________________________________________________" & vbCrLf
        rstrLogContents = lstrOutputPre & mcstrCCMdb & " " & mstrCmd & vbCrLf
        If lstrError.Length > 0 Then
            rstrLogContents = rstrLogContents & lstrError & vbCrLf
        End If
        rstrLogContents = rstrLogContents & lzRunProcess.FormattedOutput & vbCrLf & lstrBreaker & lstrOutputDB & lstrBreaker


        rstrLogContents = rstrLogContents & lstrOutputPost

        Return 0
    End Function

    ''' <summary>
    ''' Returns 4 with the exception message if the run throws, else ccmdb's exit code. rstrOutput
    ''' gets the command and the process output either way.
    ''' </summary>
    Public Function Ccmdb_check(ByVal rstrDatabaseName As String, ByRef rstrOutput As String) As Integer

        Dim lzRunProcess As New RunProcess

        mstrCmd = "check """ & "\\cmserver.example\databases\" & rstrDatabaseName & """"

        Try
            lzRunProcess.StartProcess(mcstrCCMdb, mstrCmd)
        Catch lzEx As Exception
            rstrOutput = lzEx.Message & vbCrLf & mstrCmd & vbCrLf & lzRunProcess.FormattedOutput
            Return 4
        End Try

        mstrOutput = lzRunProcess.Output
        mstrError = lzRunProcess.Error

        rstrOutput = mstrCmd & vbCrLf & lzRunProcess.FormattedOutput
        Return lzRunProcess.ExitCode
    End Function

    ''' <summary>
    ''' Uses Process directly rather than RunProcess, with no window and only standard output
    ''' redirected, so Error stays empty unless an exception sets it. DoEvents before and after lets
    ''' the form repaint around the blocking run. Any exception returns 20 with the command and
    ''' exception text in Error.
    ''' </summary>
    Private Function ExecuteSynergyFunction(ByVal rstrCmd As String) As Integer

        Try
            System.Windows.Forms.Application.DoEvents()

            mstrError = ""
            mstrOutput = ""

            ' Runs before every command sent through this method, so the reconfigure and reconcile
            ' methods run it twice. It sets the command too, so the one sent here is set again.
            CcmMessageView()
            mstrCmd = rstrCmd

            Using lzProcess As New System.Diagnostics.Process

                lzProcess.StartInfo.FileName = mcstrCCM
                lzProcess.StartInfo.UseShellExecute = False
                lzProcess.StartInfo.Arguments = rstrCmd
                lzProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                lzProcess.StartInfo.RedirectStandardOutput = True

                lzProcess.Start()
                ' Reading to the end before WaitForExit keeps the child from blocking on a full
                ' output pipe while this thread waits.
                mstrOutput = lzProcess.StandardOutput.ReadToEnd
                mstrError = ""
                lzProcess.WaitForExit()

                System.Windows.Forms.Application.DoEvents()
                Return lzProcess.ExitCode
            End Using

        Catch lzEx As Exception
            mstrError = "Exception Executing Synergy Function : " & rstrCmd & vbCrLf & lzEx.ToString
            Return 20
        End Try

    End Function


    Public ReadOnly Property Output() As String
        Get
            Return mstrOutput
        End Get
    End Property

    Public ReadOnly Property Command() As String
        Get
            Return mstrCmd
        End Get
    End Property

    ''' <summary>
    ''' Written to temp files by CcmTask_Delete when a step fails. The Error header follows the
    ''' output text directly.
    ''' </summary>
    Public ReadOnly Property FormattedOutput() As String
        Get
            Return "Executing command : " & mstrCmd & vbCrLf & vbCrLf & "Output" & vbCrLf & "======" & vbCrLf & mstrOutput _
                & "Error" & vbCrLf & "=====" & vbCrLf & mstrError
        End Get
    End Property

    Public ReadOnly Property [Error]() As String
        Get
            Return mstrError
        End Get
    End Property


End Class
