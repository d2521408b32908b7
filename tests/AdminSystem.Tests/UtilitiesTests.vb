Imports ZalvaRen.Utilities

Public Class UtilitiesTests

    <Fact>
    Public Sub ParseVarReadsTheTemplate()
        Dim lstrMSI As String = "unset"
        ' With Nothing in the first slot, the text before the first delimiter is dropped, and the
        ' closing quote ends the path. An empty input on the next call resets lstrMSI from its old
        ' value to "".
        StringFunctions.ParseVar("-ccmdbbackup ""x"" -msi ""C:\x.msi""", Nothing, "-msi " & Chr(34), lstrMSI, Chr(34), Nothing, "", "")
        Assert.Equal("C:\x.msi", lstrMSI)
        StringFunctions.ParseVar("", Nothing, "-msi " & Chr(34), lstrMSI, Chr(34), Nothing, "", "")
        Assert.Equal("", lstrMSI)

        Dim lstrTask As String = "", lstrRest As String = ""
        ' The last variable takes whatever follows the last delimiter, here the period and line
        ' break after " created".
        StringFunctions.ParseVar("Task 42 created." & vbCrLf, Nothing, "Task ", lstrTask, " created", lstrRest)
        Assert.Equal("42", lstrTask)
        Assert.Equal("." & vbCrLf, lstrRest)

        Dim lstrMaintain As String = "", lstrRelative As String = "", lstrPath As String = ""
        ' A literal "" in a variable slot drops that piece, here the empty text between the third
        ' space and the opening quote.
        StringFunctions.ParseVar("Weltavel-3kestrel TRUE FALSE 'W:\weltavel-3kestrel'", Nothing, " ", lstrMaintain, " ", lstrRelative, " ", "", "'", lstrPath, "'")
        Assert.Equal({"TRUE", "FALSE", "W:\weltavel-3kestrel"}, {lstrMaintain, lstrRelative, lstrPath})

        Dim lstrProject As String = "", lstrVersion As String = ""
        ' With only one delimiter, the text before it goes to the first variable and the rest to
        ' the second.
        StringFunctions.ParseVar("Weltavel-3kestrel", lstrProject, "-", lstrVersion)
        Assert.Equal({"Weltavel", "3kestrel"}, {lstrProject, lstrVersion})

        Dim lstrName As String = "", lstrType As String = "", lstrSize As String = "", lstrVer As String = "", lstrLast As String = "x"
        ' The trailing "" delimiter and "" slot still leave lstrLast with "1033", not the "x" it
        ' started with.
        StringFunctions.ParseVar("WELTAV~1.EXE|weltavel gui.exe 123456 3.1.7.0 1033", "", "|", lstrName, ".", lstrType, " ", lstrSize, " ", lstrVer, " ", lstrLast, "", "")
        Assert.Equal({"weltavel gui", "exe", "123456", "3.1.7.0", "1033"}, {lstrName, lstrType, lstrSize, lstrVer, lstrLast})
        ' A delimiter that is not found leaves the rest before it and "" after it.
        StringFunctions.ParseVar("readme.txt 2", "", "|", lstrName, ".", lstrType, " ", lstrSize)
        ' The values that the previous call left in these variables are overwritten with "" rather
        ' than kept.
        Assert.Equal({"", "", ""}, {lstrName, lstrType, lstrSize})
    End Sub

    <Fact>
    Public Sub FileToStringGivesTheReasonForAnUnreadableFile()
        Dim lstrContents As String = "old", lstrError As String = ""
        ' A nonzero return signals failure, and the stale "old" contents must be cleared, not left
        ' in place.
        Assert.True(FileOperations.File_To_String(Path.Combine(Path.GetTempPath, "no such folder", "x.log"), lstrContents, lstrError) > 0)
        Assert.Contains("x.log", lstrError)
        Assert.Equal("", lstrContents)
    End Sub

    <Fact>
    Public Sub RunProcessKeepsTheOutputLeftWhenTheProcessEnds()
        Dim lzRun As New RunProcess
        ' The 5 ms delay per line slows the handler so the process can exit before all lines are
        ' handled, yet Output must still hold all 100.
        AddHandler lzRun.OutputLine, Sub(l) Threading.Thread.Sleep(5)
        lzRun.StartProcess("seq", "100")
        Assert.Equal(100, lzRun.Output.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length)
    End Sub

    <Fact>
    Public Sub RunProcessInItsOwnThreadRunsAgainAndReportsAFileThatCannotStart()
        Dim lzRun As New RunProcess With {.UseNewThread = True}
        Dim lzDone As New Threading.AutoResetEvent(False)
        ' Waiting on this event with a 10-second limit makes a run that never completes fail the
        ' test instead of hanging it.
        AddHandler lzRun.ExecutionComplete, Sub(t) lzDone.Set()
        For Each lstrWord As String In {"one", "two"}
            lzRun.StartProcess("echo", lstrWord)
            Assert.True(lzDone.WaitOne(10000))
            ' Output holds only the latest run's text, so the same RunProcess can be reused.
            Assert.Equal(lstrWord & vbCrLf, lzRun.Output)
        Next
        lzRun.StartProcess("no such program")
        Assert.True(lzDone.WaitOne(10000))
        ' A program that cannot start still raises ExecutionComplete and reports exit code -1.
        Assert.Equal(-1, lzRun.ExitCode)
    End Sub

    <Fact>
    Public Sub AssemblyInfoSetVersionChangesOnlyTheVersion()
        Dim lstrFile As String = Path.GetTempFileName
        File.WriteAllText(lstrFile, "<Assembly: AssemblyTitle(""Weltavel"")>" & vbCrLf & "<Assembly: AssemblyVersion(""1.0.*"")>" & vbCrLf & "<Assembly: AssemblyFileVersion(""1.0.0.0"")>" & vbCrLf)
        FileOperations.AssemblyInfo_SetVersion(lstrFile, "3.1.7.*")
        ' The title and file-version lines and the line endings must come back unchanged.
        Assert.Equal("<Assembly: AssemblyTitle(""Weltavel"")>" & vbCrLf & "<Assembly: AssemblyVersion(""3.1.7.*"")>" & vbCrLf & "<Assembly: AssemblyFileVersion(""1.0.0.0"")>" & vbCrLf, File.ReadAllText(lstrFile))
    End Sub

End Class
