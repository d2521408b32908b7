''' <summary>
''' Tests of the baseline form, run in the shared "Program" collection so they use one run folder
''' and never run in parallel with other program tests. Each test gets a new form, shown with build
''' version 7. It lays its input files, sets the form's fields and clicks a button. It then checks
''' the written files and the form's log file, which it reads through Log.
''' </summary>
<Collection("Program")>
Public Class BaselineTests
    Inherits ProgramTest
    Private ReadOnly mzForm As New Form_CreateWeltavelBaseline

    ''' <summary>
    ''' Each path is added straight onto a work-area base, so each one starts with a backslash; the
    ''' same list both lays the files and checks them.
    ''' </summary>
    Public Shared ReadOnly VDProjFiles As String() = {"\weltavel_installer\weltavel gui client setup\weltavel gui client setup.vdproj", "\weltavel_installer\weltavel eval setup\weltavel eval setup.vdproj", "\weltavel_services\weltavel service setup\weltavel service setup.vdproj", "\weltavel_server_utils\weltavel server utils setup\weltavel server utils setup.vdproj"}
    ''' <summary>
    ''' These folders have no leading backslash, so LayWorkArea and the update test put one between
    ''' the base and the folder.
    ''' </summary>
    Public Shared ReadOnly AssemblyInfoFolders As String() = {"weltavel_gui_client\weltavel gui", "weltavel_gui_client\weltavel controls", "weltavel_gui_client\ZalvaRenGUIUtilities", "weltavel_backend\weltavel common", "weltavel_backend\weltavel exits", "weltavel_backend\weltavel server", "weltavel_backend\weltavel server interface", "weltavel_backend\weltavel ui", "weltavel_backend\ZalvaRenUtilities", "weltavel_installer\weltavel custom installer", "weltavel_server_utils\weltavel server utils", "weltavel_services\weltavel server service", "weltavel_services\weltavel query server service", "weltavel_services\weltavel index server service"}

    Public Sub New(ByVal rzRun As RunFolder)
        MyBase.New(rzRun)
        mzForm.Show()
        ' The 7 typed here is the last part of the 3.1.7 that the update test expects.
        mzForm.txtBuildVersion_z.Text = "7"
    End Sub

    ''' <summary>Lays out the four setup projects and fourteen AssemblyInfo.vb files of a work area.</summary>
    Public Shared Sub LayWorkArea(ByVal rstrBase As String)
        For Each lstrFile As String In VDProjFiles
            ' Each setup project starts at ProductVersion 8:1.0.0, and 1.0.0 is the old value the
            ' update log line names.
            RunFolder.Lay(rstrBase & lstrFile, """DeployProject""" & vbCrLf & "{" & vbCrLf & "    ""ProductVersion"" = ""8:1.0.0""" & vbCrLf & "}" & vbCrLf)
        Next
        For Each lstrFolder As String In AssemblyInfoFolders
            ' Each file starts at 1.0.*; the test compares the whole file afterwards, so nothing
            ' but the version may change.
            RunFolder.Lay(rstrBase & "\" & lstrFolder & "\AssemblyInfo.vb", "<Assembly: AssemblyVersion(""1.0.*"")>" & vbCrLf)
        Next
    End Sub

    Public Shared Function Log(ByVal rzForm As Form_CreateWeltavelBaseline) As String
        ' The log path is read from a private field by reflection, so renaming that field breaks
        ' every log check.
        Return File.ReadAllText(CStr(GetType(Form_CreateWeltavelBaseline).GetField("mstrLogFilePathName", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(rzForm)))
    End Function

    <Fact>
    Public Sub UpdateAssemblyVersionsSetsEverySetupAndAssemblyVersion()
        LayWorkArea("W:\update\weltavel")
        mzForm.txtUpdateAssemblyVersions.Text = "W:\update\weltavel"
        mzForm.cmdUpdateAssemblyVersions.PerformClick()
        For Each lstrFile As String In VDProjFiles
            Assert.Contains("""ProductVersion"" = ""8:3.1.7""", File.ReadAllText("W:\update\weltavel" & lstrFile))
            ' The log names each setup project by its file name, with the old and the new
            ' ProductVersion.
            Assert.Contains(Path.GetFileName(lstrFile) & ": ProductVersion 1.0.0 -> 3.1.7", Log(mzForm))
        Next
        For Each lstrFolder As String In AssemblyInfoFolders
            ' The wildcard build part stays after the new version.
            Assert.Equal("<Assembly: AssemblyVersion(""3.1.7.*"")>" & vbCrLf, File.ReadAllText("W:\update\weltavel\" & lstrFolder & "\AssemblyInfo.vb"))
        Next
    End Sub

    <Fact>
    Public Sub RunNantBuildsAllOrTheTickedParts()
        RunFolder.Lay("W:/nant/weltavel/weltavel_all.build", "<project default=""compile""><target name=""compile"" /></project>")
        RunFolder.Lay("W:/nant/weltavel/Weltavel_Backend/weltavel backend.build", "<project><target name=""compile"" /></project>")
        RunFolder.Lay("W:/nant/weltavel/Weltavel_gui_client/weltavel gui client.build", "<project><target name=""clean"" /></project>")
        mzForm.txtNantDirectory.Text = "W:\nant\weltavel"
        mzForm.cmdNant.PerformClick()
        ' With chkAll ticked, only weltavel_all.build runs; its default target compile exists, so
        ' the build succeeds.
        Assert.Matches("Nant-weltavel_all.build[\s\S]*BUILD SUCCEEDED - 0 non-fatal error", Log(mzForm))

        ' With chkAll unticked, one build file runs for each ticked part instead.
        mzForm.chkAll.Checked = False
        mzForm.chkBackend.Checked = True
        mzForm.chkGUI.Checked = True
        mzForm.cmdNant.PerformClick()
        Dim lstrLog As String = Log(mzForm)
        Assert.Matches("Nant-weltavel backend.build[\s\S]*W:/nant/weltavel/Weltavel_Backend/weltavel backend.build[\s\S]*BUILD SUCCEEDED", lstrLog)
        ' The GUI build file has only a clean target, so asking it for compile fails, and the test
        ' expects that failure in the log.
        Assert.Matches("Nant-weltavel gui client.build[\s\S]*BUILD FAILED[\s\S]*Target 'compile' does not exist", lstrLog)
        ' The build file of a part that is not ticked is never named in the log.
        Assert.DoesNotContain("weltavel services.build", lstrLog)
    End Sub

End Class
