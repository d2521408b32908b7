Imports System.Text.RegularExpressions

''' <summary>
''' Checks the database backup and check switches, the backup screen, task deletion, baseline
''' creation and the compare report, reading results from mail, logs, opened files and
''' SynergyFunctions output.
''' </summary>
<Collection("Program")>
Public Class SynergyTests
    Inherits ProgramTest

    Public Sub New(ByVal rzRun As RunFolder)
        MyBase.New(rzRun)
    End Sub

    <Fact>
    Public Sub BackupSwitchMailsStartAndStatusAndWritesTheReport()
        ' Runs the program as a separate mono process with the backup switch. The escaped quotes
        ' pass "Propel" through with its quotes, as the Parameters line in the log shows.
        RunFolder.Run("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AdminSystem.exe") & """ -ccmdbbackup \""Propel\""")
        Dim lstrMail As String = mzRun.Mail
        Assert.Contains("Backing up Synergy Database ""Propel"".  Starting...", lstrMail)
        Assert.Contains("Backing up Synergy Database ""Propel"".   Ended Successfully", lstrMail)
        ' Single requires exactly one matching backup log for Propel.
        Dim lstrLog As String = Directory.GetFiles(".", "F:\Backup\#Synergy\Propel-*.log").Single
        Assert.Contains("Parameters : -ccmdbbackup ""Propel""", File.ReadAllText(lstrLog))
        Assert.Contains("is packed into", File.ReadAllText(lstrLog))
        ' The packed archive sits beside the log, with .cpk in place of .log.
        Assert.True(File.Exists(lstrLog.Replace(".log", ".cpk")))

        ' An unknown database name is reported in the mail as a serious error, and the test goes
        ' on without an exception.
        Global.AdminSystem.AdminSystem.ccmdb_backup("Nowhere")
        Assert.Contains("Backing up Synergy Database ""Nowhere"".   * * * SERIOUS ERROR * * *", mzRun.Mail)
    End Sub

    <Fact>
    Public Sub BackupScreenBacksUpTheChosenDatabase()
        Dim lzForm As New Form_SynergyDatabaseUtils
        lzForm.Show()
        ' Index 1 of the database list is Tutorial4, the name the mail then reports.
        lzForm.cboDatabase.SelectedIndex = 1
        lzForm.cmdBackup.PerformClick()
        Assert.Contains("Backing up Synergy Database ""Tutorial4"".   Ended Successfully", mzRun.Mail)
    End Sub

    <Fact>
    Public Sub CheckMailsStartAndResult()
        ' ccmdb_check is private and shared, so it is reached through reflection.
        Dim lzCheck = GetType(Global.AdminSystem.AdminSystem).GetMethod("ccmdb_check", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' timeout 60 ends the child process if it runs for longer than 60 seconds.
        RunFolder.Run("timeout", "60 mono """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AdminSystem.exe") & """ -ccmdbcheck \""Propel\""")
        ' The target is Nothing because the method is shared, and the array holds its one
        ' argument.
        lzCheck.Invoke(Nothing, {"Nowhere"})
        Dim lstrMail As String = mzRun.Mail
        Assert.Contains("Checking Synergy Database ""Propel"" Starting...", lstrMail)
        Assert.Contains("Checking Synergy Database ""Propel"" Ended Successfully", lstrMail)
        Assert.Contains("Checking Synergy Database ""Nowhere"" ** ERROR **", lstrMail)
    End Sub

    <Fact>
    Public Sub DeleteTaskShowsItDeletesItAsAdminAndRestoresTheRole()
        Dim lzSynergy As New SynergyFunctions
        Dim lstrRole As String = "", lstrTask As String = ""
        lzSynergy.CcmRole_Get(lstrRole)
        ' Creates a task, makes it the default and updates the work area, so that the task has an
        ' associated object to list.
        lzSynergy.CcmTask_Create("Remove the old exits", "kestrel", "Weltavel/3", lstrTask)
        lzSynergy.CcmTask_SetDefault(lstrTask)
        lzSynergy.CcmReconcile_UpdateDB("Weltavel_Backend-3kestrel")
        Dim lzMenu As Form_MainMenu = Form_MainMenu.Display()

        ' The 'Which' prompt is answered with the task number; every other box gets OK.
        Using lzDialogs As New Dialogs(Function(s) If(s.StartsWith("Which"), CObj(lstrTask), DialogResult.OK))
            lzMenu.cmdTaskDelete.PerformClick()
            ' Three boxes appear: the prompt, the task details with its objects, and the success
            ' message.
            Assert.Equal(3, lzDialogs.Texts.Count)
            Assert.Contains("Task" & vbTab & ": " & lstrTask & " " & vbCrLf & "Synopsys" & vbTab & ": Remove the old exits " & vbCrLf & "Status" & vbTab & ": task_assigned" & vbCrLf & "Owner" & vbTab & ": kestrel", lzDialogs.Texts(1))
            Assert.Contains("Associated with Objects : " & vbCrLf & "1) weltavel common.dll-4", lzDialogs.Texts(1))
            Assert.Equal("Task " & lstrTask & " successfully deleted", lzDialogs.Texts(2))
        End Using
        ' A nonzero result from showing the task's objects confirms the task is gone.
        Assert.NotEqual(0, lzSynergy.Ccm_Command("task /show objects " & lstrTask))
        Dim lstrRoleAfter As String = ""
        lzSynergy.CcmRole_Get(lstrRoleAfter)
        ' The role read before the delete must come back unchanged.
        Assert.Equal(lstrRole, lstrRoleAfter)

        Using lzDialogs As New Dialogs(Function(s) If(s.StartsWith("Which"), CObj("999"), DialogResult.OK))
            lzMenu.cmdTaskDelete.PerformClick()
            ' For an unknown task only the prompt appears, and the failure text goes to the opened
            ' output file instead.
            Assert.Equal(1, lzDialogs.Texts.Count)
        End Using
        Assert.Contains("Task '999' does not exist.", File.ReadAllText(mzRun.Opened.Last))
        lzSynergy.CcmRole_Get(lstrRoleAfter)
        Assert.Equal(lstrRole, lstrRoleAfter)
    End Sub

    <Fact>
    Public Sub BaselineKeepsItsDescriptionAndPurposeAndNamesSplitIntoProjectAndVersion()
        Dim lzSynergy As New SynergyFunctions
        ' Zero from the create call means the baseline command succeeded.
        Assert.Equal(0, lzSynergy.CcmBaseline_Create("31Build9", "3.1 Build 9", "Weltavel/3", "System Testing", New KeyedCollection, "3int"))
        Assert.Contains("Creating baseline 31Build9 (3.1 Build 9) for System Testing", lzSynergy.Output)
        Dim lstrProject As String = "", lstrVersion As String = ""
        ' Splits the name at its hyphen into project and version.
        SynergyFunctions.CcmProjectVersion_Split("Weltavel_Backend-3kestrel", lstrProject, lstrVersion)
        Assert.Equal({"Weltavel_Backend", "3kestrel"}, {lstrProject, lstrVersion})
    End Sub

    <Fact>
    Public Sub CompareWeltavelIndentsEachKindOfDifference()
        Dim lzForm As New Form_CreateWeltavelBaseline
        lzForm.Show()
        lzForm.txtVersionCompare1.Text = "3kestrel"
        lzForm.txtVersionCompare2.Text = "3heron"
        lzForm.cmdCompareWeltavel.PerformClick()
        Dim lstrReport As String = File.ReadAllText(mzRun.Opened.Last)
        ' Six report sections start with 'Compare Projects'.
        Assert.Equal(6, Regex.Matches(lstrReport, "^Compare Projects ", RegexOptions.Multiline).Count)
        ' Each indent depth of 50, 60, 70 or 80 spaces heads a different kind of entry, and \r$
        ' requires each line to end in CRLF.
        Assert.Matches("(?m)^ {50}Weltavel_Backend-3heron\r$", lstrReport)
        Assert.Matches("(?m)^ {60}weltavel gui.pdb-4\r$", lstrReport)
        Assert.Matches("(?m)^ {70}weltavel common.dll-4\r$", lstrReport)
        Assert.Matches("(?m)^ {80}weltavel gui.exe-4\r$", lstrReport)
    End Sub

End Class
