<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One run folder for the whole test run, laid out by stubs/layout as stubs/start lays out its own:
''' the stand-ins under the Windows paths the program names, stubs/ on PATH, Python's SMTP debugging
''' server on 127.0.0.1:25 writing to mail.log, and the program's SMTP setting pointing at it.
''' </summary>
Public Class RunFolder
    Implements IDisposable

    Public Shared ReadOnly Repo As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", ".."))
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "AdminSystemTests-" & Process.GetCurrentProcess.Id)
    Private ReadOnly mzSmtp As Process

    Public Sub New()
        Run("bash", """" & Path.Combine(Repo, "stubs", "layout") & """ """ & Folder & """")
        Environment.CurrentDirectory = Folder
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Repo, "stubs") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("AdminSystem_SmtpServer", "127.0.0.1")
        mzSmtp = Process.Start(New ProcessStartInfo("bash", "-c ""exec python3 -u -m smtpd -n -c DebuggingServer 127.0.0.1:25 > mail.log 2>&1""") With {.UseShellExecute = False})
        For lintTry = 1 To 50
            Try
                Using lzClient As New Net.Sockets.TcpClient("127.0.0.1", 25)
                End Using
                Exit For
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    ''' <summary>Runs a command in the run folder and returns its standard output.</summary>
    Public Shared Function Run(ByVal rstrFile As String, ByVal rstrArguments As String) As String
        Dim lzInfo As New ProcessStartInfo(rstrFile, rstrArguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using lzProcess As Process = Process.Start(lzInfo)
            Run = lzProcess.StandardOutput.ReadToEnd
            lzProcess.WaitForExit()
        End Using
    End Function

    ''' <summary>The mail received so far.</summary>
    Public Function Mail() As String
        Threading.Thread.Sleep(300)
        Using lzReader As New StreamReader(New FileStream(Path.Combine(Folder, "mail.log"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return lzReader.ReadToEnd
        End Using
    End Function

    ''' <summary>The paths the program asked the desktop to open, oldest first.</summary>
    Public Function Opened() As String()
        Dim lstrLog As String = Path.Combine(Folder, "xdg-open.log")
        Return If(File.Exists(lstrLog), File.ReadAllLines(lstrLog), New String() {})
    End Function

    ''' <summary>Writes a file under a name relative to the run folder, making its folders.</summary>
    Public Shared Sub Lay(ByVal rstrName As String, Optional ByVal rstrText As String = "x")
        If Path.GetDirectoryName(rstrName) <> "" Then Directory.CreateDirectory(Path.GetDirectoryName(rstrName))
        File.WriteAllText(rstrName, rstrText)
    End Sub

    Public Shared Sub CloseForms()
        For Each lzForm As Form In Application.OpenForms.Cast(Of Form).ToList
            lzForm.Close()
        Next
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseForms()
        If Not mzSmtp.HasExited Then mzSmtp.Kill()
    End Sub
End Class

<CollectionDefinition("Program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of RunFolder)
End Class

''' <summary>
''' Answers the modal boxes that the program opens while it is in use, from a timer that ticks in
''' their modal loops. Each box's text is recorded, and the chooser gives the answer: a
''' DialogResult, or for an input box the text to type before OK.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly mzChoose As Func(Of String, Object)
    Private ReadOnly mzAnswered As New HashSet(Of Form)
    Private WithEvents mzTimer As New Timer With {.Interval = 50}

    Public Sub New(Optional ByVal rzChoose As Func(Of String, Object) = Nothing)
        mzChoose = If(rzChoose, Function(s) DialogResult.OK)
        mzTimer.Start()
    End Sub

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs) Handles mzTimer.Tick
        For Each lzForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso Not mzAnswered.Contains(f)).ToList
            Dim lzField = lzForm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim lstrText As String = If(lzField Is Nothing, String.Join(" ", lzForm.Controls.OfType(Of Label).Select(Function(l) l.Text)), CStr(lzField.GetValue(lzForm)))
            Dim lzAnswer As Object = mzChoose(lstrText)
            Texts.Add(lstrText)
            mzAnswered.Add(lzForm)
            If TypeOf lzAnswer Is String Then
                lzForm.Controls.OfType(Of TextBox).First.Text = CStr(lzAnswer)
                lzAnswer = DialogResult.OK
            End If
            lzForm.DialogResult = CType(lzAnswer, DialogResult)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mzTimer.Stop()
        mzTimer.Dispose()
    End Sub
End Class

''' <summary>
''' Base of the tests that use the program's screens in the shared run folder; every form still
''' open is closed after each test.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected ReadOnly mzRun As RunFolder

    Protected Sub New(ByVal rzRun As RunFolder)
        mzRun = rzRun
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RunFolder.CloseForms()
    End Sub
End Class
