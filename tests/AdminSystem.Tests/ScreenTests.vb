''' <summary>
''' Drives the main menu and the list-comparison screen through button clicks, then checks what each
''' click produces: open forms, message-box texts, a sent mail or a report file. Messages are read
''' from the Dialogs scope, whose optional function answers each box as it appears. Reports are read
''' through LastReport from the newest path in mzRun.Opened. The services test edits services.txt in
''' the working folder and puts the original back in a Finally block, so later tests see the full
''' list.
''' </summary>
<Collection("Program")>
Public Class ScreenTests
    Inherits ProgramTest

    Public Sub New(ByVal rzRun As RunFolder)
        MyBase.New(rzRun)
    End Sub

    Private Function LastReport() As String
        ' Reads the file recorded most recently as opened, which after a compare or unique-values
        ' click is the report just written.
        Return File.ReadAllText(mzRun.Opened.Last)
    End Function

    <Fact>
    Public Sub MainMenuShowsTheMachineAndOpensEachScreen()
        Dim lzMenu As Form_MainMenu = Form_MainMenu.Display()
        Assert.Equal("Machine : " & Environment.MachineName, lzMenu.staStatusBar1.Panels(0).Text)
        ' Each button is clicked once. The count of 3 checked below matches the three install
        ' buttons, each opening its own Form_InstallWeltavel.
        For Each lzButton As Button In {lzMenu.cmdCreateWeltavelBaseline, lzMenu.cmdInstallQuantum, lzMenu.cmdInstallOakwood, lzMenu.cmdInstallThruster, lzMenu.cmdMSIContents, lzMenu.cmdCompareLists, lzMenu.cmdSynergyBackup}
            lzButton.PerformClick()
        Next
        Dim lzOpen = Application.OpenForms.Cast(Of Form).Select(Function(f) f.GetType.Name).ToList
        Assert.Equal(1, lzOpen.Where(Function(n) n = "Form_CreateWeltavelBaseline").Count())
        Assert.Equal(3, lzOpen.Where(Function(n) n = "Form_InstallWeltavel").Count())
        Assert.Contains("Form_MSIContents", lzOpen)
        Assert.Contains("Form_CompareLists", lzOpen)
        Assert.Contains("Form_SynergyDatabaseUtils", lzOpen)
        lzMenu.cmdCancel.PerformClick()
        ' After Cancel, the menu is no longer listed in OpenForms.
        Assert.DoesNotContain(lzMenu, Application.OpenForms.Cast(Of Form))
    End Sub

    <Fact>
    Public Sub ServicesStopAndStartShowTheStatusBeforeAndAfter()
        ' Builds the text of the status box with all three services in one state, each line ending
        ' in CRLF.
        Dim lzStatuses As Func(Of String, String) = Function(s) "Status of Services.." & vbCrLf & "Weltavel Server = " & s & vbCrLf & "Weltavel Query Server = " & s & vbCrLf & "Weltavel Index Server = " & s & vbCrLf
        ' The shared controller is replaced before the menu is shown, so the buttons act through a
        ' new instance.
        Global.AdminSystem.AdminSystem.gzSC_WeltavelServices = New ServiceController_Weltavel
        Dim lzMenu As Form_MainMenu = Form_MainMenu.Display()
        Using lzDialogs As New Dialogs
            lzMenu.cmdServices_Stop.PerformClick()
            lzMenu.cmdServices_Start.PerformClick()
            ' Each action shows the status before and after: Stop gives Running then Stopped, and
            ' Start gives Stopped then Running.
            Assert.Equal({lzStatuses("Running"), lzStatuses("Stopped"), lzStatuses("Stopped"), lzStatuses("Running")}, lzDialogs.Texts)
        End Using

        ' Stopped by another screen while the first box is open: Start reads the status anew.
        Dim lblnStopped As Boolean
        Using lzDialogs As New Dialogs(Function(s)
                                           ' lblnStopped limits the stop to the first box, which
                                           ' appears while Start shows the status before acting;
                                           ' the boxes after it are answered with no side effect.
                                           If Not lblnStopped Then Call New ServiceController_Weltavel().StopAllServices()
                                           lblnStopped = True
                                           Return DialogResult.OK
                                       End Function)
            lzMenu.cmdServices_Start.PerformClick()
            ' Start leaves the services Running even though they were stopped while the first box
            ' was open.
            Assert.Equal(lzStatuses("Running"), lzDialogs.Texts.Last)
        End Using

        ' A service that is not installed is named in each message, and the run goes on.
        Dim lstrServices As String = File.ReadAllText("services.txt")
        Try
            ' The Index Server entry is removed together with its LF ending, so the other two
            ' entries stay on their own lines.
            File.WriteAllText("services.txt", lstrServices.Replace("Weltavel Index Server|Running" & vbLf, ""))
            Using lzDialogs As New Dialogs
                lzMenu.cmdServices_StopIndex.PerformClick()
                lzMenu.cmdServices_StartIndex.PerformClick()
                ' Only the first line of each message is compared, because each text goes on past
                ' the first CR.
                Dim lzFirstLines As List(Of String) = lzDialogs.Texts.Select(Function(t) t.Split(CChar(vbCr))(0)).ToList
                Assert.Contains("Unable to Get Service Status: Weltavel Index Server", lzFirstLines)
                Assert.Contains("Unable to Stop Service: Weltavel Index Server", lzFirstLines)
                Assert.Contains("Unable to Start Service: Weltavel Index Server", lzFirstLines)
            End Using
        Finally
            ' Restored in Finally, so a failing assert does not leave the shortened file for later
            ' tests.
            File.WriteAllText("services.txt", lstrServices)
        End Try
    End Sub

    <Fact>
    Public Sub MailSendsTheTestMailAsHtml()
        Dim lzMenu As Form_MainMenu = Form_MainMenu.Display()
        Using lzDialogs As New Dialogs
            lzMenu.cmdMail.PerformClick()
            Assert.Equal({"Email Sent"}, lzDialogs.Texts)
        End Using
        Dim lstrMail As String = mzRun.Mail
        ' The subject starts with a date and time in parentheses, which changes on every run, so
        ' only its shape is matched before the fixed subject text.
        Assert.Matches("Subject: \(\d+/\d+/\d+ [\d:]+\)   my subject", lstrMail)
        Assert.Contains("Content-Type: text/html", lstrMail)
        Assert.Contains("<h1> me </h1>", lstrMail)
    End Sub

    <Fact>
    Public Sub CompareListsReportsAddedRemovedAndMatched()
        Dim lzForm As New Form_CompareLists
        lzForm.Show()
        lzForm.txtList1.Text = "b" & vbCrLf & "a" & vbCrLf & "c"
        lzForm.txtList2.Text = "d" & vbLf & "c" & vbLf & "a"
        lzForm.cmdCompare.PerformClick()
        ' List1 uses CRLF and List2 bare LF, so both line endings must split. Worked example:
        ' {b,a,c} against {d,c,a} gives d added, b removed and a then c matched, each section
        ' headed by its count.
        Assert.Matches("1 Items Added\s+_+\s+d\s+_+\s+1 Items Removed\s+_+\s+b\s+_+\s+2 Items Matched\s+_+\s+a\r\nc", LastReport)
        Assert.StartsWith("Comparison ", Path.GetFileName(mzRun.Opened.Last))
    End Sub

    <Fact>
    Public Sub FindUniqueValuesReportsSortedEntries()
        Dim lzForm As New Form_CompareLists
        lzForm.Show()
        lzForm.txtList1.Text = "b" & vbLf & "a" & vbLf & "b"
        lzForm.cmdRemoveDuplicates.PerformClick()
        ' The duplicate b collapses to one entry, and the output lists a then b under the heading.
        Assert.Matches("Unique Entries in the List\r\n_+\r\n\r\na\r\nb\r\n", LastReport)
    End Sub

    <Fact>
    Public Sub CompareListsReformatsTheLists()
        Dim lzForm As New Form_CompareLists
        lzForm.Show()
        lzForm.txtList1.Text = "x, y,,z"
        lzForm.cmdCSVToList.PerformClick()
        ' Splitting on commas drops the empty entry between ',,' but keeps the leading space of '
        ' y'.
        Assert.Equal("x" & vbCrLf & " y" & vbCrLf & "z", lzForm.txtList1.Text)
        ' The line breaks are changed to bare LF before the join, and the result 'x,y,z' shows
        ' that ListToCSV also trims ' y'.
        lzForm.txtList1.Text = lzForm.txtList1.Text.Replace(vbCrLf, vbLf)
        lzForm.cmdListToCSV.PerformClick()
        Assert.Equal("x,y,z", lzForm.txtList1.Text)
        lzForm.txtList1.Text = "b " & vbLf & "a" & vbLf & "b "
        lzForm.cmdSort.PerformClick()
        ' Sort drops the second 'b ' and keeps its trailing space, which Trim then removes.
        Assert.Equal("a" & vbCrLf & "b ", lzForm.txtList1.Text)
        lzForm.btnTrim1.PerformClick()
        Assert.Equal("a" & vbCrLf & "b", lzForm.txtList1.Text)
        lzForm.txtList2.Text = "other"
        lzForm.cmdSwap.PerformClick()
        Assert.Equal({"other", "a" & vbCrLf & "b"}, {lzForm.txtList1.Text, lzForm.txtList2.Text})
        lzForm.cmdClear1.PerformClick()
        lzForm.cmdClear2.PerformClick()
        Assert.Equal({"", ""}, {lzForm.txtList1.Text, lzForm.txtList2.Text})
    End Sub

End Class
