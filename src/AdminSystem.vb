' Starts the admin tool and picks one mode from the command line: show an MSI's contents in a
' form, back up a Synergy database, check one, or open the main menu when none of these switches
' is given. The raw command text is kept in mstrCommands so the backup report can quote it, and
' the service controller is created before any mode is chosen. The backup and check routines run
' SynergyFunctions, judge success by searching the captured output for fixed phrases, and report
' start and end by e-mail through eMail. The backup also writes its report to the log file and to
' a temp file.
Imports ZalvaRen.Utilities
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.ServiceProcess


Module AdminSystem

    ''' <summary>
    ''' Installer file names as fixed strings; the DownloadName constants below are short labels
    ''' kept apart from them.
    ''' </summary>
    Public Const gcstrWeltavelServiceSetup_msi As String = "Weltavel Service Setup.msi"
    Public Const gcstrWeltavelGUIClientSetup_msi As String = "Weltavel GUI Client Setup.msi"
    Public Const gcstrWeltavelEvalSetup_msi As String = "Weltavel Eval Setup.msi"
    Public Const gcstrWeltavelServerUtilsSetup_msi As String = "Weltavel Server Utils Setup.msi"

    Public Const gcstrWeltavelGUIClientSetup_msiDownloadName As String = "Client"
    Public Const gcstrWeltavelEvalSetup_msiDownloadName As String = "Eval"
    Public Const gcstrWeltavelServerUtilsSetup_msiDownloadName As String = "Utils"

    Public Const gcstrWeltavel_Plugins_IT_Dev As String = "weltavel plugins IT Dev.dll"
    Public Const gcstrWeltavel_Plugins_IT_Dev_InstallSubDir As String = "Plugins ITDEV"
    ''' <summary>
    ''' Built from the two constants above, giving the relative path "weltavel plugins IT
    ''' Dev\bin\weltavel plugins IT Dev.dll".
    ''' </summary>
    Public Const gcstrWeltavel_Plugins_IT_DevFull As String = "weltavel plugins IT Dev\bin\" & gcstrWeltavel_Plugins_IT_Dev

    Public mFileOps As New FileOperations
    ''' <summary>
    ''' Set once at the start of Main and read again by ccmdb_backup, which copies it into the
    ''' report body.
    ''' </summary>
    Private mstrCommands As String

    ''' <summary>
    ''' Created at the start of Main, before any mode is chosen, so it exists whichever branch runs.
    ''' </summary>
    Public gzSC_WeltavelServices As ServiceController_Weltavel

    Public Sub Main()


        ' Command() returns the arguments as one string, so every switch below is searched for in
        ' the same text.
        mstrCommands = Command()

        gzSC_WeltavelServices = New ServiceController_Weltavel


        Dim lstrMSI As String
        Dim lstrBackupDB As String
        Dim lstrCheckDB As String


        ' Do we want to show the contents of an MSI?
        StringFunctions.ParseVar(mstrCommands, Nothing, "-msi " & ControlChars.Quote, lstrMSI, ControlChars.Quote, Nothing, "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        ' In VB, Nothing compares equal to "", so if ParseVar leaves lstrMSI unset this branch is
        ' skipped just as for an empty value.
        If lstrMSI <> "" Then
            ' We want to DO MSIContents

            ' Display gives Nothing, after its message, when the MSI cannot be read.
            Dim lzMSIContents As Form_MSIContents = Form_MSIContents.Display(lstrMSI)
            ' No form means nothing to show, so the program ends without a message loop.
            If Not lzMSIContents Is Nothing Then System.Windows.Forms.Application.Run(lzMSIContents)

            ' Each mode exits at once, so when several switches are given only the first in the
            ' order -msi, -ccmdbbackup, -ccmdbcheck runs.
            Exit Sub
        End If

        ' Do we want to backup up the CCMDB?
        StringFunctions.ParseVar(mstrCommands, Nothing, "-ccmdbbackup " & ControlChars.Quote, lstrBackupDB, ControlChars.Quote, Nothing, "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        ' Example: a command line of -ccmdbbackup "db1" yields lstrBackupDB = db1 and runs the
        ' backup only.
        If lstrBackupDB <> "" Then
            ' We want to DO a ccmdbbackup
            Call ccmdb_backup(lstrBackupDB)
            Exit Sub
        End If
        ' Do we want to check a CCMDB synergy database?
        StringFunctions.ParseVar(mstrCommands, Nothing, "-ccmdbcheck " & ControlChars.Quote, lstrCheckDB, ControlChars.Quote, Nothing, "", "", "", "", "", "", "", "", "", "", "", "", "", "")

        If lstrCheckDB <> "" Then
            ' We want to DO a ccmdbcheck
            Console.WriteLine("Do a Check of :" & lstrCheckDB)
            ' ccmdb_check has no Try block, so any exception it raises reaches Main unhandled.
            Call ccmdb_check(lstrCheckDB)
            Exit Sub
        End If

        ' Reached only when no mode switch was found; the menu form becomes the main window.
        System.Windows.Forms.Application.Run(Form_MainMenu.Display())

    End Sub
    ''' <summary>
    ''' Mails a start notice, runs the backup, builds a report of user, machine, executable,
    ''' arguments, log file and tool output, saves it, then mails it with a status in the subject.
    ''' Every exception is caught and reported, so the function never throws to its caller.
    ''' </summary>
    Function ccmdb_backup(ByVal rstrSynergyDB As String) As Integer
        Dim lstrEMailSubject As String
        Dim lstrEMailStatus As String
        Dim lstrMessage As String
        Dim lstrOutput As String
        Dim lstrEMailBody As String
        Dim lstrLogFile As String
        Dim lstrOutputFile As String

        lstrEMailSubject = "Backing up Synergy Database """ & rstrSynergyDB & """. "

        Try
            Dim lzSynergy As New SynergyFunctions
            Dim lzEmail As New eMail

            lzEmail.Subject = lstrEMailSubject & " Starting..."
            lzEmail.Body = "Starting the backup..."
            lzEmail.SendMail()

            ' lstrOutput and lstrLogFile are filled by this call and used by everything below.
            Call lzSynergy.Ccmdb_backup(rstrSynergyDB, lstrOutput, lstrLogFile)

            lstrEMailBody = "User : " & Environment.UserName & ControlChars.CrLf
            lstrEMailBody = lstrEMailBody & "Machine : " & Environment.MachineName & ControlChars.CrLf
            lstrEMailBody = lstrEMailBody & "Application : " & System.Windows.Forms.Application.ExecutablePath & ControlChars.CrLf
            lstrEMailBody = lstrEMailBody & "Parameters : " & mstrCommands & ControlChars.CrLf
            lstrEMailBody = lstrEMailBody & "Log File : " & lstrLogFile & ControlChars.CrLf & ControlChars.CrLf

            ' Add the output
            lstrEMailBody = lstrEMailBody & lstrOutput

            ' The same report goes to the tool's log file and to a fresh temp file, so a copy
            ' remains even if the closing mail fails.
            Call FileOperations.String_To_File(lstrEMailBody, lstrLogFile, False)
            lstrOutputFile = FileOperations.GetTempFileName("AdminSystem", "AdminSystem-Backup-Diag", "txt")
            Call FileOperations.String_To_File(lstrEMailBody, lstrOutputFile, False)

            ' Remove the entries
            lstrMessage = lstrOutput
            ' Only the copy in lstrMessage is cleaned, so these two known messages still appear in
            ' the mailed body but do not count as an ERROR or WARNING below.
            lstrMessage = lstrMessage.Replace("ERROR:  Cannot find any domain controller of domain BRASALIX", "")
            lstrMessage = lstrMessage.Replace("WARNING:  No Primary Domain Controller was found", "")

            lstrEMailStatus = ""
            ' All three phrases must be present; otherwise the status is SERIOUS ERROR whatever
            ' else the output says. Example: output with all three phrases plus one line
            ' containing WARNING gives " * WARNINGS * "; adding an ERROR line gives both tags.
            If ((lstrMessage.IndexOf("CM Synergy database checked out OK") >= 0) And (lstrMessage.IndexOf("is packed") >= 0) And (lstrMessage.IndexOf("unlocked database") >= 0)) Then
                If lstrMessage.IndexOf("WARNING") >= 0 Then
                    lstrEMailStatus = lstrEMailStatus & " * WARNINGS * "
                End If
                If lstrMessage.IndexOf("ERROR") >= 0 Then
                    lstrEMailStatus = lstrEMailStatus & " * * ERRORS * * "
                End If
                If lstrEMailStatus.Length = 0 Then
                    lstrEMailStatus = " Ended Successfully"
                End If
            Else
                lstrEMailStatus = " * * * SERIOUS ERROR * * *"
            End If

            ' Reuses the same eMail object as the start notice, changing only subject and body.
            lzEmail.Subject = lstrEMailSubject & " " & lstrEMailStatus
            lzEmail.Body = lstrEMailBody
            lzEmail.SendMail()

        Catch ex As Exception
            Dim lstrFileExceptionName As String
            ' The exception text is written to two temp files before any mail is tried, so it is
            ' kept even if mailing is what failed.
            lstrFileExceptionName = FileOperations.GetTempFileName("Admin System", "ccmdb_backup", "txt")
            Call FileOperations.String_To_File(ex.ToString, lstrFileExceptionName, True)

            Call FileOperations.String_To_Tempfile(ex.ToString, "Admin System", "AdminSystem-ccmdb_backup exception1", "txt", True)

            ' Lets Try to mail this
            Try
                Dim lzErrorEMail As New eMail
                lzErrorEMail.Subject = lstrEMailSubject & " * * * Serious Error * * *"
                lzErrorEMail.Body = ex.ToString
                lzErrorEMail.SendMail()
            Catch ex2 As Exception
                ' Last resort when the error mail itself fails; this inner exception is written to
                ' its own temp file and not rethrown.
                lstrFileExceptionName = FileOperations.GetTempFileName("Admin System", "ccmdb_backup error creating error", "txt")
                Call FileOperations.String_To_File(ex2.ToString, lstrFileExceptionName, True)
            End Try

        End Try

    End Function

    ''' <summary>
    ''' Mails a start notice, runs the check, then mails the output with a subject chosen by one
    ''' phrase.
    ''' </summary>
    Private Function ccmdb_check(ByVal rstrSynergyDB As String) As Integer
        Dim lzSynergy As New SynergyFunctions
        Dim lzMail As New eMail
        Dim lstrOutput As String

        lzMail.Subject = "Checking Synergy Database """ & rstrSynergyDB & """ Starting..."
        lzMail.Body = "Starting the check..."
        lzMail.SendMail()

        Call lzSynergy.Ccmdb_check(rstrSynergyDB, lstrOutput)

        ' Success needs only the "checked out OK" phrase; unlike the backup, WARNING and ERROR
        ' text are not searched for.
        If (lstrOutput.IndexOf("CM Synergy database checked out OK") >= 0) Then
            lzMail.Subject = "Checking Synergy Database """ & rstrSynergyDB & """ Ended Successfully"

        Else
            lzMail.Subject = "Checking Synergy Database """ & rstrSynergyDB & """ ** ERROR **"
        End If
        lzMail.Body = lstrOutput
        lzMail.SendMail()

    End Function


End Module
