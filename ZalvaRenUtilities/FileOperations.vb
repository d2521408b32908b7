''' <summary>
''' File, temp-file and desktop helpers of the program's own utility library. Paths are taken as
''' the callers give them.
''' </summary>
Public Class FileOperations

    ''' <summary>
    ''' Writes the text to the file, replacing it, and opens it afterwards when rblnOpen is True.
    ''' </summary>
    Public Shared Sub String_To_File(ByVal rstrText As String, ByVal rstrFile As String, ByVal rblnOpen As Boolean)
        File.WriteAllText(rstrFile, rstrText)
        If rblnOpen Then OpenFile(rstrFile)
    End Sub

    ''' <summary>
    ''' A new, unused file name in the temp folder's sub folder (created), made from the prefix and
    ''' the time. A name already taken gets a counter.
    ''' </summary>
    Public Shared Function GetTempFileName(ByVal rstrSubDir As String, ByVal rstrPrefix As String, ByVal rstrExt As String) As String
        Dim lstrStem As String = Path.Combine(CreateTempSubDirectory(rstrSubDir), (rstrPrefix & " " & Now.ToString("yyyy-MM-dd HH-mm-ss")).Trim)
        Dim lintCount As Integer = 0

        GetTempFileName = lstrStem & "." & rstrExt
        Do While File.Exists(GetTempFileName)
            lintCount += 1
            GetTempFileName = lstrStem & " (" & lintCount & ")." & rstrExt
        Loop
    End Function

    Public Shared Sub String_To_Tempfile(ByVal rstrText As String, ByVal rstrSubDir As String, ByVal rstrPrefix As String, _
                                         ByVal rstrExt As String, ByVal rblnOpen As Boolean)
        String_To_File(rstrText, GetTempFileName(rstrSubDir, rstrPrefix, rstrExt), rblnOpen)
    End Sub

    ''' <summary>
    ''' Splits on the whole delimiter, so vbCrLf is one separator.
    ''' </summary>
    Public Shared Sub String_To_Array(ByVal rstrText As String, ByVal rstrDelimiter As String, ByRef rastrArray() As String)
        rastrArray = Split(rstrText, rstrDelimiter)
    End Sub

    Public Shared Sub Array_To_String(ByVal rastrArray() As String, ByRef rstrText As String)
        rstrText = Join(rastrArray, vbCrLf)
    End Sub

    ''' <summary>
    ''' Returns 0 with the contents, or 1 with the reason when the file cannot be read.
    ''' </summary>
    Public Shared Function File_To_String(ByVal rstrFile As String, ByRef rstrContents As String, ByRef rstrError As String) As Integer
        Try
            rstrContents = File.ReadAllText(rstrFile)
            rstrError = ""
            Return 0
        Catch lzEx As Exception
            rstrContents = ""
            rstrError = "Unable to read " & rstrFile & " : " & lzEx.Message
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Creates the folder under the temp folder and returns its full path.
    ''' </summary>
    Public Shared Function CreateTempSubDirectory(ByVal rstrRelativePath As String) As String
        CreateTempSubDirectory = Path.Combine(Path.GetTempPath, rstrRelativePath)
        Directory.CreateDirectory(CreateTempSubDirectory)
    End Function

    Public Shared Sub OpenFile(ByVal rstrFile As String)
        OpenFile(rstrFile, "")
    End Sub

    ''' <summary>
    ''' Opens a file, folder or program with the desktop's handler. rstrError gets "" or why it
    ''' could not. Where the platform is Unix the path is handed to xdg-open, because shell execute
    ''' is not available there.
    ''' </summary>
    Public Shared Sub OpenFile(ByVal rstrFile As String, ByRef rstrError As String)
        rstrError = ""
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Dim lzStartInfo As New ProcessStartInfo("xdg-open", """" & rstrFile & """")
                lzStartInfo.UseShellExecute = False
                lzStartInfo.RedirectStandardError = True
                Dim lzProcess As Process = Process.Start(lzStartInfo)
                Dim lstrStdErr As String = lzProcess.StandardError.ReadToEnd
                lzProcess.WaitForExit()
                If lzProcess.ExitCode <> 0 Then
                    rstrError = "xdg-open exit code " & lzProcess.ExitCode & " " & lstrStdErr
                End If
            Else
                Process.Start(rstrFile)
            End If
        Catch lzEx As Exception
            rstrError = lzEx.Message
        End Try
    End Sub

    ''' <summary>
    ''' Appends to the file, creating it; with rblnNewLine the text ends with a line break.
    ''' </summary>
    Public Shared Sub File_AppendText(ByVal rstrFile As String, ByVal rstrText As String, ByVal rblnNewLine As Boolean)
        If rblnNewLine Then rstrText &= vbCrLf
        File.AppendAllText(rstrFile, rstrText)
    End Sub

    Public Shared Sub File_ReadOnlyOff(ByVal rstrFile As String)
        If File.Exists(rstrFile) Then
            File.SetAttributes(rstrFile, File.GetAttributes(rstrFile) And Not FileAttributes.ReadOnly)
        End If
    End Sub

    ''' <summary>
    ''' Sets the version in the file's &lt;Assembly: AssemblyVersion("...")&gt; line; the rest of the
    ''' file stays as it was, in its own encoding.
    ''' </summary>
    Public Shared Sub AssemblyInfo_SetVersion(ByVal rstrFile As String, ByVal rstrVersion As String)
        Dim lstrText As String
        Dim lzEncoding As System.Text.Encoding

        Using lzReader As New StreamReader(rstrFile, New System.Text.UTF8Encoding(False), True)
            lstrText = lzReader.ReadToEnd
            lzEncoding = lzReader.CurrentEncoding
        End Using
        lstrText = System.Text.RegularExpressions.Regex.Replace(lstrText, "(<Assembly:\s*AssemblyVersion\("")[^""]*(""\)>)", _
                                                               "${1}" & rstrVersion & "${2}")
        File.WriteAllText(rstrFile, lstrText, lzEncoding)
    End Sub

End Class
