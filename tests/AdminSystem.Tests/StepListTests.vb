''' <summary>
''' Runs the baseline-creation and install screens end to end against files laid out under fixed
''' drive paths. Afterwards it checks the step list, the message texts, the log and the files each
''' run leaves behind. Items renders each ListView row as its text plus a tick mark and a 'done'
''' mark for blue rows, so a whole list compares as strings. Synergy runs one command through
''' SynergyFunctions and returns its output text. Each test lays its inputs with RunFolder.Lay
''' before clicking, and reads logs, opened paths and recorded messages only after the clicks
''' return.
''' </summary>
<Collection("Program")>
Public Class StepListTests
    Inherits ProgramTest

    Public Sub New(ByVal rzRun As RunFolder)
        MyBase.New(rzRun)
    End Sub

    Private Shared Function Items(ByVal rzList As ListView) As String()
        ' A blue fore colour marks a step that ran. For example, a step that ran and was then
        ' unticked reads 'Name [ ] done'.
        Return rzList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & If(i.Checked, " [x]", " [ ]") & If(i.ForeColor = Drawing.Color.Blue, " done", "")).ToArray
    End Function

    Private Shared Function Synergy(ByVal rstrCommand As String) As String
        Dim lzSynergy As New SynergyFunctions
        ' Returns the text the command left in Output rather than the numeric result Ccm_Command
        ' gives back.
        lzSynergy.Ccm_Command(rstrCommand)
        Return lzSynergy.Output
    End Function

    <Fact>
    Public Sub CreateBaselineRunsEveryTickedStep()
        Dim lstrInt As String = "P:\WorkAreas\propel\weltavel-3int\weltavel"
        ' Lays the 3kestrel work area whose setup project files, listed by
        ' BaselineTests.VDProjFiles, get the new version written into them.
        BaselineTests.LayWorkArea("W:\weltavel-3kestrel\Weltavel")
        For Each lstrVersion As String In {"3int", "3uat"}
            ' Each version gets a minimal build file with a compile target, which is enough for
            ' the log to report BUILD SUCCEEDED.
            RunFolder.Lay("w:/Weltavel-" & lstrVersion & "/weltavel/weltavel_all.build", "<project><target name=""compile"" /></project>")
        Next
        For Each lstrFile As String In {"\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi", "\weltavel_installer\weltavel GUI Client setup\Release\Weltavel GUI Client Setup.msi", "\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi", "\weltavel_server_utils\weltavel server utils setup\Release\weltavel server utils setup.msi", "\weltavel_backend\weltavel exits\bin\weltavel exits.dll", "\weltavel_backend\weltavel exits\bin\weltavel exits.pdb"}
            ' Each file's content is its own relative path, which the pdb check below uses to
            ' rebuild the full source path.
            RunFolder.Lay(lstrInt & lstrFile, lstrFile)
        Next
        RunFolder.Lay("w:\Weltavel-3int\weltavel\weltavel_services\weltavel service setup\Release\Weltavel Service Setup.msi")
        RunFolder.Lay("W:/weltavel plugins it dev-1.1kestrel/weltavel plugins it dev/weltavel plugins it dev.build", "<project><target name=""compile"" /></project>")
        RunFolder.Lay("W:\weltavel plugins it dev-1.1kestrel\weltavel plugins it dev\weltavel plugins IT Dev\bin\weltavel plugins IT Dev.dll", "plugin")
        For Each lstrFile As String In {"AdminSystem.exe", "AdminSystem.pdb", "ZalvaRenUtilities.dll", "ZalvaRenUtilities.pdb"}
            RunFolder.Lay("P:\WorkAreas\propel\adminsystem-1\adminsystem\adminsystem\bin\" & lstrFile)
        Next
        Dim lstrUATMsi As String = "P:\WorkAreas\propel\weltavel-3uat\weltavel\weltavel_installer\weltavel eval setup\Release\Weltavel Eval Setup.msi"
        ' This MSI must no longer exist after the run, as one of the final checks asserts.
        RunFolder.Lay(lstrUATMsi)

        Dim lzForm As New Form_CreateWeltavelBaseline
        lzForm.Show()
        ' Build number 7 becomes the last part of ProductVersion 3.1.7 and the 'Build7' in every
        ' 3.1Build7 name checked below.
        lzForm.txtBuildVersion_z.Text = "7"
        Using lzDialogs As New Dialogs
            lzForm.cmdCreateBaseline.PerformClick()
            Assert.Equal("Finished", lzDialogs.Texts.Last)
            ' The run must end with Finished, and no box may show an error, 'Oops' or exception
            ' text.
            Assert.DoesNotContain(lzDialogs.Texts, Function(t) t.StartsWith("Error") OrElse t.StartsWith("Oops") OrElse t.Contains("Exception"))
        End Using
        ' The expected list is the actual list with each ticked step turned into unticked and
        ' done. The comparison therefore fails if any step is left ticked or a step that ran is
        ' still ticked; unticked steps must stay as they were.
        Dim lstrExpected() As String = Items(lzForm.lvwProgress).Select(Function(i) If(i.EndsWith("[x]"), i.Replace("[x]", "[ ] done"), i)).ToArray
        Assert.Equal(lstrExpected, Items(lzForm.lvwProgress))
        ' Four steps were never ticked, so they stay unticked and were skipped.
        Assert.Equal(4, Items(lzForm.lvwProgress).Where(Function(i) i.EndsWith("[ ]")).Count)

        Dim lstrLog As String = BaselineTests.Log(lzForm)
        Assert.Contains("""ProductVersion"" = ""8:3.1.7""", File.ReadAllText("W:\weltavel-3kestrel\Weltavel" & BaselineTests.VDProjFiles(0)))
        ' \1 ties the check-in line to the task number that the create line reported.
        Assert.Matches("Creating Task[\s\S]*Task (\d+) created[\s\S]*Checkin Task[\s\S]*Task '\1' checked in", lstrLog)
        Dim lstrTask As String = Text.RegularExpressions.Regex.Match(lstrLog, "Task (\d+) created").Groups(1).Value
        lzForm.cmdOpenLogDir.PerformClick()
        ' The Open Log Dir click records the log folder as the newest opened path. The single
        ' check-in log there must start with the check-in command for that task.
        Assert.StartsWith("Executing command : task /checkin task" & lstrTask & "-1:task:probtrac", File.ReadAllText(Directory.GetFiles(mzRun.Opened.Last, "Checkin Task-*.txt").Single))
        Assert.Matches("Reconfigure 3int[\s\S]*Reconfigure complete for Weltavel-3int", lstrLog)
        Assert.Matches("Nant-weltavel_all.build[\s\S]*BUILD SUCCEEDED", lstrLog)
        Assert.Matches("Orca[\s\S]*Orca opened w:\\Weltavel-3int", lstrLog)
        Assert.Contains("Baseline creation complete.  100% complete.", lstrLog)
        Assert.Contains("Work area snapshot update: 100% complete", lstrLog)
        ' The baseline's project name carries the 3.1Build7 tag built from the version and build
        ' number.
        Assert.Contains("Weltavel_Backend-3.1Build7", Synergy("project /g /p Weltavel_Backend-3.1Build7"))
        Assert.True(File.Exists("P:\WorkAreas\propel\weltavel-3.1Build7/Weltavel_Backend/weltavel common.dll"))
        ' The copied pdb holds its relative path, so inserting lstrInt at the front must give back
        ' the full source path.
        Assert.Equal(lstrInt & "\weltavel_backend\weltavel exits\bin\weltavel exits.pdb", File.ReadAllText("P:\WorkAreas\propel\_DSL\Weltavel Installations\3.1Build7\Exits Vanilla 3.1Build7\weltavel exits.pdb").Insert(0, lstrInt))
        Assert.Equal("plugin", File.ReadAllText("E:\ZalvaRen\Databases\ZalvaRenUDMSCopy\PluginsMasterDir\weltavel plugins IT Dev.dll"))
        Assert.True(File.Exists("P:\WorkAreas\propel\_DSL\Weltavel Installations\3.1Build7\AdminSystem\ZalvaRenUtilities.dll"))
        Assert.False(File.Exists(lstrUATMsi))
        ' At least one opened file must hold a report comparing the 3kestrel project with 3uat.
        Assert.Contains(mzRun.Opened, Function(p) File.Exists(p) AndAlso File.ReadAllText(p).Contains("Compare Projects Weltavel-3kestrel Weltavel-3uat"))
    End Sub

    <Fact>
    Public Sub StopItemAndEmptyBuildNumberStopTheRun()
        Dim lzForm As New Form_CreateWeltavelBaseline
        lzForm.Show()
        Using lzDialogs As New Dialogs
            lzForm.cmdCreateBaseline.PerformClick()
            ' An empty build number stops the run before any step and shows a single message.
            Assert.Equal({"Build version has not been set"}, lzDialogs.Texts)
        End Using
        lzForm.txtBuildVersion_z.Text = "8"
        Using lzDialogs As New Dialogs(Function(s)
                                           ' Ticking the first item from inside a message box sets
                                           ' the stop flag mid-run. Five boxes then end with
                                           ' Finished, and the list below shows only the
                                           ' preliminary step done while 'Update assembly Info'
                                           ' stays ticked.
                                           lzForm.lvwProgress.Items(0).Checked = True
                                           Return DialogResult.OK
                                       End Function)
            lzForm.cmdCreateBaseline.PerformClick()
            Assert.Equal(5, lzDialogs.Texts.Count)
            Assert.Equal("Finished", lzDialogs.Texts.Last)
        End Using
        Assert.Equal({"Stop processing at the end of the next operation [x]", "Preliminary check questions [ ] done", "Update assembly Info [x]"}, Items(lzForm.lvwProgress).Take(3))

        ' 3heron has no setup projects laid out, so VersionVDProj fails and the run stops there.
        Dim lzFailing As New Form_CreateWeltavelBaseline
        lzFailing.Show()
        lzFailing.txtBuildVersion_z.Text = "8"
        lzFailing.txtWorkingProjectVersion.Text = "3heron"
        Using lzDialogs As New Dialogs
            lzFailing.cmdCreateBaseline.PerformClick()
            ' Four boxes rather than five, with step 3 left ticked, show that the run stopped
            ' inside that step.
            Assert.Equal(4, lzDialogs.Texts.Count)
        End Using
        Assert.Equal("Update assembly Info [x]", Items(lzFailing.lvwProgress)(2))
        Assert.Contains("VersionVDProj: cannot read", BaselineTests.Log(lzFailing))
    End Sub

End Class

''' <summary>
''' Runs both install buttons from the main menu against an upload folder for 3.0Build36, then
''' checks the copied setups, the refreshed test databases, the opened installers, the log and the
''' final state of the step list.
''' </summary>
<Collection("Program")>
Public Class InstallTests
    Inherits ProgramTest

    Public Sub New(ByVal rzRun As RunFolder)
        MyBase.New(rzRun)
    End Sub

    <Fact>
    Public Sub InstallOnOakwoodCopiesPublishesOpensAndRefreshes()
        Dim lstrUpload As String = "P:\WorkAreas\propel\_DSL\Weltavel Installations\3.0Build36"
        For Each lstrFile As String In {"Weltavel GUI Client Setup.msi", "Weltavel Eval Setup.msi", "Weltavel Server Utils Setup.msi", "Weltavel Service Setup.msi", "Plugins ITDEV 3.0Build36/weltavel plugins IT Dev.dll"}
            ' Each laid file holds its own relative name, so a later read shows which source file
            ' was copied.
            RunFolder.Lay(lstrUpload & "/" & lstrFile, lstrFile)
        Next
        For Each lstrDatabase As String In {"ZalvaRenUDMS", "OneERP"}
            ' Source databases and item libraries; their copies are checked later under the names
            ' ending in Test.
            RunFolder.Lay("D:\Weltavel\Databases\" & lstrDatabase & "/" & lstrDatabase & ".mdb", "data")
            RunFolder.Lay("D:\Weltavel\Databases\" & lstrDatabase & "/Item Library/item1.xml", "item")
        Next
        Dim lzMenu As Form_MainMenu = Form_MainMenu.Display()
        lzMenu.cmdInstallOakwood.PerformClick()
        Dim lzForm As Form_InstallWeltavel = Application.OpenForms.OfType(Of Form_InstallWeltavel).Last
        ' Boxes asking 'Would you prefer' are answered No, and every other box is answered OK.
        Using lzDialogs As New Dialogs(Function(s) If(s.StartsWith("Would you prefer"), DialogResult.No, DialogResult.OK))
            lzForm.cmdGo.PerformClick()
            Assert.DoesNotContain(lzDialogs.Texts, Function(t) t.Contains("Exception"))
            ' The status boxes go Running, Stopped, Stopped, Running, because the services are
            ' stopped around the install and started again.
            Assert.Equal({False, True, True, False}, lzDialogs.Texts.Where(Function(t) t.StartsWith("Status of Services")).Select(Function(t) t.Contains("= Stopped")))
            Assert.StartsWith("(On Thruster) Copy the install dir ", lzDialogs.Texts.Last)
        End Using
        lzMenu.cmdInstallQuantum.PerformClick()
        Using lzDialogs As New Dialogs(Function(s) If(s.StartsWith("Would you prefer"), DialogResult.No, DialogResult.OK))
            Application.OpenForms.OfType(Of Form_InstallWeltavel).Last.cmdGo.PerformClick()
            Assert.DoesNotContain(lzDialogs.Texts, Function(t) t.Contains("Exception"))
            Assert.StartsWith("(On Thruster) Copy the install dir ", lzDialogs.Texts.Last)
        End Using
        Dim lstrInstall As String = "d:\Weltavel Installations\3.0Build36"
        ' The download copy is named with 3036, the digits of 3.0Build36, and keeps the content of
        ' the Eval setup.
        Assert.Equal("Weltavel Eval Setup.msi", File.ReadAllText("d:\Weltavel Installations\WeltavelDownloadDirectory\Eval3036.msi"))
        Assert.True(File.Exists("d:\Weltavel Installations\WeltavelDownloadDirectory\Client3036.msi"))
        Assert.True(File.Exists("d:\Weltavel Installations\WeltavelDownloadDirectory\Utils3036.msi"))
        Dim lstrOpened As String = String.Join(vbLf, mzRun.Opened)
        ' The three installers are opened in this order: server utils, service, GUI client.
        Assert.Contains(lstrInstall & "\Weltavel Server Utils Setup.msi" & vbLf & lstrInstall & "\Weltavel Service Setup.msi" & vbLf & lstrInstall & "\Weltavel GUI Client Setup.msi", lstrOpened)
        Assert.Equal("Plugins ITDEV 3.0Build36/weltavel plugins IT Dev.dll", File.ReadAllText("P:\ZalvaRen\Weltavel Databases\ZalvaRenUDMSCOPY\PluginsMasterDir\weltavel plugins IT Dev.dll"))
        Assert.Equal("item", File.ReadAllText("D:\Weltavel\Databases\OneERPTest\Item Library\item1.xml"))
        Assert.Equal("data", File.ReadAllText("D:\Weltavel\Databases\ZalvaRenUDMSTest1\ZalvaRenUDMS.mdb"))
        ' The install log is the last path opened by the run.
        Assert.EndsWith("_WeltavelInstall_LogFile.txt", mzRun.Opened.Last)
        lzForm.cmdOpenLogDir.PerformClick()
        Assert.Matches("Stopping the Services[\s\S]*Test Databases Refreshed[\s\S]*All services started[\s\S]*Complete", File.ReadAllText(Path.Combine(mzRun.Opened.Last, "_WeltavelInstall_LogFile.txt")))
        ' All nine steps end unticked.
        Assert.Equal(New Boolean() {False, False, False, False, False, False, False, False, False}, lzForm.lvwProgress.Items.Cast(Of ListViewItem).Select(Function(i) i.Checked))
    End Sub

End Class
