' Description: Run a process and capture the returned output/error messages in an asynchronous manner.
'   OutputLine and ExecutionComplete events available.  This methodology guarantees no orphaned
'   processes.  Don't forget to call Dispose when you're done with the object or you'll get warnings
'   (and a very small but unrecoverable memory leak).
Public Class RunProcess
    Implements IDisposable

    ' Event triggered when process terminates and returns an optional error message and "timed out" flag

    Public Event ExecutionComplete(ByVal TimedOut As Boolean)

    ' Event triggered when cmd.exe program calls Echo and flushes output (every line)

    Public Event OutputLine(ByVal LineText As String)

    ' Will be either cmd.exe if calling Execute_cmd function, or set by client if running other
    '   Exe files.

    Private _p As Process

    ' Max time to wait before giving up on a running process (Milliseconds).

    Private _intMaxWaitMs As Integer = 2 * 60 * 1000

    ' True if this object is being disposed

    Private _blnDisposed As Boolean = False

    ' Set by client to indicate if we should capture output from the running process
    ' or it will never be read.

    Private _blnGetOutput As Boolean = True
    ''' <summary>
    ''' Standard error is captured separately from standard output. Each stream has its own reader
    ''' thread, so a full pipe on one cannot stall reading of the other.
    ''' </summary>
    Private _blnGetError As Boolean = True

    ' Stuff everything on this string builder. Safer than stuffing a String in a 
    ' cross thread environment.

    Private _OutputBuilder As System.Text.StringBuilder
    Private _ErrorBuilder As System.Text.StringBuilder

    ' Set by client asking us to set CreateNoWindow member on the Info object for process

    Private _blnCreateNoWindow As Boolean = True
    ''' <summary>
    ''' False makes StartProcess block until exit, timeout or cancel. True moves the launch and the
    ''' wait to another thread, and StartProcess returns once the readers are started.
    ''' </summary>
    Private _blnLaunchInThread As Boolean = False

    ' The Directory to start the executable from.
    Private _strWorkingDirectory As String

    ' Used to compute execution time.

    Private _StartTime As Date

    ' Indicates whether client has asked that we cancel the process execution

    Private _blnCancelRequested As Boolean = False

    ' How long to spend waiting on a monitored thread before we abandon the wait to
    '   check for a MaxWait-requested time out.

    Private Const _intSleepMs As Integer = 200

    ' The following 2 threads are used to monitor the Stdout/Stderr of the process when
    '   the user wants to redirect the process output

    Private _OutputThread As Threading.Thread
    Private _ErrorThread As Threading.Thread

    ' Keeps threads from running until we're ready for them to run.

    Private _blnProcessLaunched As Boolean = False

    ' Tell the OS to use the working directory when launchign the process

    Public Property WorkingDirectory() As String
        Get
            Return _strWorkingDirectory
        End Get
        Set(ByVal Value As String)
            _strWorkingDirectory = Value
        End Set
    End Property

    ' True if the process output will be redirected to this class and stored
    '     in property Output

    Public Property CaptureOutput() As Boolean
        Get
            Return _blnGetOutput
        End Get
        Set(ByVal Value As Boolean)
            _blnGetOutput = Value
        End Set
    End Property

    Public Property CaptureError() As Boolean
        Get
            Return _blnGetError
        End Get
        Set(ByVal Value As Boolean)
            _blnGetError = Value
        End Set
    End Property

    ' Set to True if the process output is redirected.
    Public Property CreateNoWindow() As Boolean
        Get
            Return _blnCreateNoWindow
        End Get
        Set(ByVal Value As Boolean)
            _blnCreateNoWindow = Value
        End Set
    End Property

    ' Set and get the seconds based copy of _MaxWaitMs

    Public Property MaximumWaitSeconds() As Integer
        Get
            ' The "/" division gives a Double that is rounded back to Integer. Example: 120000 ms
            ' gives 120. The setter multiplies by 1000, so values above 2147483 seconds overflow
            ' Integer.
            Return _intMaxWaitMs / 1000
        End Get
        Set(ByVal Value As Integer)
            _intMaxWaitMs = Value * 1000
        End Set
    End Property

    ' If true, the shell is launched in a new thread and the "ExecutionComplete" event will be 
    '   raised at app termination.

    Public Property UseNewThread() As Boolean
        Get
            Return _blnLaunchInThread
        End Get
        Set(ByVal Value As Boolean)
            _blnLaunchInThread = Value
        End Set
    End Property

    ' Get the Standard Output collected during the process operation if output
    '   is redirected and user is willing to wait for process to exit.

    Public ReadOnly Property Output() As String
        Get
            If _OutputBuilder Is Nothing Then
                Return ""
            Else
                Return _OutputBuilder.ToString
            End If
        End Get
    End Property

    ' Get the standard error output information generated during calling method

    Public ReadOnly Property [Error]() As String
        Get
            If _ErrorBuilder Is Nothing Then
                Return ""
            Else
                Return _ErrorBuilder.ToString
            End If
        End Get
    End Property

    Public ReadOnly Property FormattedOutput() As String
        Get
            ' Valid only after StartProcess, because _p is read here without a check.
            Return "Executing command : " & _p.StartInfo.FileName & vbCrLf & "Arguments : " & _p.StartInfo.Arguments & vbCrLf & "Output" & vbCrLf & "======" & vbCrLf & Output & "Error" & vbCrLf & "=====" & vbCrLf & [Error]
        End Get
    End Property


    ' Returns the execution time in milliseconds

    Public ReadOnly Property ExecutionTime() As Integer
        Get
            If _p Is Nothing Then
                Return 0
            Else
                If Not ProcessHasExited() Then
                    Return 0
                Else
                    ' Measured from _StartTime, taken just before Start, to the exit time the
                    ' process reports. It is 0 while the process is still running.
                    Dim lSpan As TimeSpan = New TimeSpan(_p.ExitTime.Ticks - _StartTime.Ticks)
                    With lSpan
                        Return .TotalMilliseconds
                    End With
                End If
            End If
        End Get
    End Property

    ' Retrieve the exit code after the process has run 

    Public ReadOnly Property ExitCode() As Integer
        Get
            If _p Is Nothing Then
                Return -1
            Else
                ' -1 stands for both "not started" and "still running", so it cannot be told apart
                ' from a real exit code of -1.
                If Not ProcessHasExited() Then
                    Return -1
                Else
                    Return _p.ExitCode
                End If
            End If
        End Get
    End Property

    ' Return 1 of 3 values, "", "- File Not Found", "- File ? = Read Only?" or "- Access Denied" depending on 
    '   exit code retrieved from _p

    Public ReadOnly Property ExitCodeText() As String
        Get
            If ExitCode <= 0 Then
                Return ""
            ElseIf ExitCode = 2 Then
                Return "File Not Found"
            ElseIf ExitCode = 4 Then
                Return "File ?  Read Only?"
            ElseIf ExitCode = 5 Then
                Return "Access Denied"
            End If
        End Get
    End Property

    ' Return 1 of 3 values, "", "- File Not Found: <name of file which was opened>" 
    '   or "- File ? = Read Only?" or "- Access Denied" depending on 
    '   exit code retrieved from _p

    Public ReadOnly Property ExitMessage() As String
        Get
            If ExitCode <= 0 Then
                Return ""
            Else
                ExitMessage = "Exit Code = " & ExitCode & vbCrLf & "Exit Text = " & ExitCodeText
                ExitMessage &= vbCrLf & "Filename & Arguments = "
                ExitMessage &= _p.StartInfo.FileName & " " & _p.StartInfo.Arguments
                ExitMessage &= vbCrLf
            End If
        End Get
    End Property

    ' Run the passed command in an cmd.exe process

    Public Sub Execute_cmd(ByVal Command As String)

        ' The command is passed to cmd /c inside double quotes. Example: Execute_cmd("dir") gives
        ' the arguments /c "dir".
        StartProcess("cmd.exe", "/c """ & Command & """")

    End Sub

    ' If exeuction is in progress, it will be cancelled at first opportunity.

    Public Sub CancelExecution()
        ' This only sets a flag. WaitForExit sees it within one 200 ms poll and kills the process,
        ' and the reader threads leave at their next pass.
        _blnCancelRequested = True
    End Sub

    ''' <summary>
    ''' No process counts as exited, so the wait loop ends at once.
    ''' </summary>
    Private Function ProcessHasExited() As Boolean
        If _p Is Nothing Then
            Return True
        Else
            Return _p.HasExited
        End If
    End Function

    ' Sub to start the process executing in its own thread

    Private Sub LaunchThreadHandler()
        Try
            _p.Start()
        Catch
            ' A file that cannot be started leaves no process: ExitCode gives -1, the readers stop
            ' and the run is reported complete.
            _p = Nothing
            _blnProcessLaunched = True
            RaiseEvent ExecutionComplete(False)
            Exit Sub
        End Try
        ' Set only after Start returns. Until then the reader threads only sleep, because the
        ' redirected streams do not exist before Start.
        _blnProcessLaunched = True
        ' Synchronpusly execute 'wait for exit'
        WaitForExit()

    End Sub

    ' Thread proc to handle output from the process
    '   If data is available, then EndOfStream will be false and no Wait will occur
    '   Otherwise ReadLine waits for the process to give up some more, and we grab it.
    '   At the end of the stream the loop ends.

    Private Sub OutputThreadHandler()

        ' Everybody comes together, in a loop in which we figure out
        '   we've ran out of time, out of data or whatever

        Do
            ' Polls every 20 ms until launch. ReadLine returns Nothing at end of stream, which ends
            ' the loop; cancel or CloseThreads end it sooner.
            If _blnProcessLaunched Then
                ' Quick exit if process disappeared on us.
                If _p Is Nothing Then Exit Do
                ' Or if we're supposed to stop.
                If _blnCancelRequested Then Exit Do

                ' Read on the Output stream of the process and then store it in our output 
                '   stringBuilder
                Dim strLine As String
                strLine = _p.StandardOutput.ReadLine()
                If Not strLine Is Nothing Then
                    _OutputBuilder.Append(strLine)
                    _OutputBuilder.Append(vbCrLf)
                    ' Raised on the reader thread, not the UI thread. Handlers that touch Windows
                    ' Forms controls must marshal to the UI thread.
                    RaiseEvent OutputLine(strLine)
                Else
                    Exit Do
                End If
            Else
                Threading.Thread.Sleep(20)
            End If
        Loop

    End Sub

    ' Thread proc to handle error output from the process
    '   If data is available, then EndOfStream will be false and no Wait will occur
    '   Otherwise ReadLine waits for the process to give up some more, and we grab it.
    '   At the end of the stream the loop ends.

    Private Sub ErrorThreadHandler()

        ' Everybody comes together, in a loop in which we figure out
        '   we've ran out of time, out of data or whatever

        Do
            If _blnProcessLaunched Then
                ' Bag out if the process has disapeared (shouldn't happen)
                If _p Is Nothing Then Exit Do
                ' Or if we've been asked to stop.
                If _blnCancelRequested Then Exit Do

                ' Read on the Error stream of the process and then store it in our output 
                '   stringBuilder
                Dim strLine As String
                strLine = _p.StandardError.ReadLine
                If Not strLine Is Nothing Then
                    _ErrorBuilder.Append(strLine)
                    _ErrorBuilder.Append(vbCrLf)
                Else
                    Exit Do
                End If
            Else
                Threading.Thread.Sleep(20)
            End If
        Loop

    End Sub

    ' Start/Run the passed process with the passed argument

    Public Sub StartProcess(ByVal strFileName As String, Optional ByVal strArguments As String = "")

        ' Each call replaces _p and, below, the output and error builders, so results of an
        ' earlier run are lost.
        _p = New Process
        ' The readers wait for this run's launch, not an earlier one's.
        _blnProcessLaunched = False

        ' Sets this property so that we'll generate 1 console window and redirect
        '   both its standard input and standard output to this process

        With _p.StartInfo
            ' Set the working DIrectory for the process (if specified).
            If Not _strWorkingDirectory Is Nothing Then
                .WorkingDirectory = _strWorkingDirectory
            End If

            ' type the name of the exe to start up
            .FileName = strFileName
            ' and the arguments for the exe
            .Arguments = strArguments

            ' If User wants to capture the output, then we have to not use shell execute 
            '   and redirect the Std Out stream to console output eventually.
            .UseShellExecute = False

            ' C exists if we want to set the window to be hidden adn rederict the output
            .CreateNoWindow = _blnCreateNoWindow

            ' if this switch is set to True, then we're going to send the output to a 
            '   string returned in property "Output"
            .RedirectStandardOutput = _blnGetOutput
            ' Redirecting either stream needs UseShellExecute set to False, as above.
            .RedirectStandardError = _blnGetError
        End With

        ' Run the process and record the StartTime
        _StartTime = DateTime.Now

        Dim lthrdShellLaunchThread As Threading.Thread

        ' In threaded mode, Start runs on the launch thread, and the reader threads created below
        ' may start first. They idle until _blnProcessLaunched is set.
        If _blnLaunchInThread Then
            ' Create new thread object to launch the process run.
            lthrdShellLaunchThread = New Threading.Thread(AddressOf LaunchThreadHandler)
            lthrdShellLaunchThread.Name = "ShellLaunchThread"
            ' Start the thread and tell the client that we've started the process.
            lthrdShellLaunchThread.Start()
        Else
            _p.Start()
            _blnProcessLaunched = True
        End If

        ' Track the process until it ends.
        If _blnGetOutput Then
            ' Setup output data holder and start output processing thread.
            _OutputBuilder = New System.Text.StringBuilder
            _OutputThread = New Threading.Thread(AddressOf OutputThreadHandler)
            _OutputThread.Name = "ShellOutputThread"
            _OutputThread.Start()
        End If

        If _blnGetError Then
            _ErrorBuilder = New System.Text.StringBuilder
            _ErrorThread = New Threading.Thread(AddressOf ErrorThreadHandler)
            _ErrorThread.Name = "ShellErrorThread"
            _ErrorThread.Start()
        End If

        ' The launch thread is Nothing only in non-threaded mode, so only then does the caller
        ' block here.
        If lthrdShellLaunchThread Is Nothing Then
            ' Synchronpusly execute 'wait for exit'
            WaitForExit()
        End If

    End Sub

    ' Wait for the process to exit until quite a protracted period is past, then kill it.
    '   Called synchronously, or from a threaded environment directly.
    Private Sub WaitForExit()

        ' Allow exit on cancel on entry.
        _blnCancelRequested = False

        ' Loop until our max time is up.
        Dim lintWaitMs As Integer = 0

        ' Polls every 200 ms while pumping Windows Forms messages, so a UI caller stays responsive
        ' and can call CancelExecution. Elapsed time is counted from the sleeps, not the clock;
        ' the default 120000 ms allows 600 polls. The cancel flag is cleared on entry, so only
        ' requests made during the wait count.
        While Not ProcessHasExited() And (lintWaitMs < _intMaxWaitMs) And Not _blnCancelRequested
            Threading.Thread.Sleep(_intSleepMs)
            lintWaitMs += _intSleepMs
            ' DoEvents can run the caller's event handlers again, inside this wait.
            Windows.Forms.Application.DoEvents()
        End While

        ' Once the process has exited, the readers first take the rest of its output, up to the end
        ' of each stream. They are stopped before ExecutionComplete is raised, so Output and Error
        ' stop growing before handlers read them.
        If ProcessHasExited() Then
            If Not _OutputThread Is Nothing Then _OutputThread.Join()
            If Not _ErrorThread Is Nothing Then _ErrorThread.Join()
        End If
        CloseThreads()

        ' We're exiting because we've runout of time, kill the process and 
        '   throw an exception
        If lintWaitMs >= _intMaxWaitMs Or _blnCancelRequested Then
            ' Timeout and cancel are handled the same way: the process is killed and TimedOut is
            ' reported as True.
            If Not ProcessHasExited() Then _p.Kill()
            ' Raised on whichever thread waited: the caller's thread in synchronous mode, the
            ' launch thread otherwise.
            RaiseEvent ExecutionComplete(True)
        Else
            RaiseEvent ExecutionComplete(False)
        End If

    End Sub

    ' Close all the worker threads and null out our references to same.

    Private Sub CloseThreads()

        If Not _OutputThread Is Nothing Then
            ' On .NET Framework, Abort raises ThreadAbortException inside the reader loop, which
            ' is what ends it.
            If _OutputThread.IsAlive Then _OutputThread.Abort()
            _OutputThread = Nothing
        End If
        If Not _ErrorThread Is Nothing Then
            If _ErrorThread.IsAlive Then _ErrorThread.Abort()
            _ErrorThread = Nothing
        End If

    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal IsFinalizer As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(False)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(ByVal IsFinalizer As Boolean)
        ' Don't do anything if someone calls Dispose() twice.
        If Not _blnDisposed Then
            ' Allow object to dispose managed and non managed resources
            If IsFinalizer Then
                ' The final GC is being done.
            Else
                ' The client wants to dispose of the managed and non-managed
                '   resources.

            End If
            ' Dispose of non-managed resources in all cases.
            ' Get rid of process resources too.
            If Not _p Is Nothing Then
                ' Close releases the process handle but does not end the process. Setting _p to
                ' Nothing makes ExitCode return -1 and ExecutionTime return 0 afterwards.
                _p.Close()
                _p = Nothing
            End If

            ' Close down the monitoring threads (if client asked for them to be used).
            CloseThreads()

        End If
        ' Note that we've dispoed of our resources.
        _blnDisposed = True
    End Sub
#End Region

End Class
