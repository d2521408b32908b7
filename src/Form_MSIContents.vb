Imports ZalvaRen.Utilities
Public Class Form_MSIContents
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' RunMSIConsole starts the extract program from this field, not from txtMSICommand, so editing
    ''' the text box has no effect on which program runs.
    ''' </summary>
    Dim mcstrMSIConsole As String = "P:\Software\MSIs\MSI Console\MsiConsole\Debug\MsiConsole.exe"


#Region " Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub MSIContents_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtMSICommand.Text = mcstrMSIConsole
        ' These are file names only; cmdGo appends the chosen one to txtMSIPath when that path is
        ' a directory.
        cboMSIFile.Items.Add("Weltavel Service Setup.msi")
        cboMSIFile.Items.Add("weltavel Eval Setup.msi")
        cboMSIFile.Items.Add("Weltavel GUI Client Setup.msi")
        cboMSIFile.Items.Add("weltavel server utils setup.msi")
    End Sub

	''' <summary>
	''' Runs the extract before the form is shown and returns Nothing when RunMSIConsole gives a
	''' non-zero result.
	''' </summary>
	Public Shared Function Display( _
	 ByVal rstrMSIFile As String _
	) As Form_MSIContents
		Dim lobjForm As Form_MSIContents = New Form_MSIContents
		Dim lintRetVal As Integer

		lintRetVal = lobjForm.RunMSIConsole(rstrMSIFile)
		If lintRetVal = 0 Then
			lobjForm.Show()
			Return lobjForm
		Else
			Return Nothing
		End If

	End Function


	Public Shared Function Display( _
	) As Form_MSIContents
		Dim lobjForm As Form_MSIContents = New Form_MSIContents
		Dim lintRetVal As Integer

		If lintRetVal = 0 Then
			lobjForm.Show()
			Return lobjForm
		Else
			Return Nothing
		End If

	End Function

	Private Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        'ccmmsiconsole "c:\temp\weltavel_client_setup_006.msi" a
        Dim lstrMSIFile As String

        ' txtMSIPath may name either the MSI file itself or the folder that holds it.
        If Not System.IO.File.Exists(txtMSIPath.Text) AndAlso _
         Not System.IO.Directory.Exists(txtMSIPath.Text) Then
            MsgBox(txtMSIPath.Text & " is neither a directory or a file.")
            Return
        End If
        'If the Path is a directory, append the file
        If System.IO.File.Exists(txtMSIPath.Text) Then
            lstrMSIFile = txtMSIPath.Text
        Else
            ' For example "W:\setups\release" with "Weltavel GUI Client Setup.msi" gives
            ' "W:\setups\release\Weltavel GUI Client Setup.msi".
            lstrMSIFile = txtMSIPath.Text & "\" & cboMSIFile.Text
        End If


        ' The joined name is checked again because the folder can exist while the chosen file does
        ' not, or the combo can be empty.
        If Not System.IO.File.Exists(lstrMSIFile) Then
            MsgBox("MSI File does not exist : " & lstrMSIFile)
            Return
        End If

        RunMSIConsole(lstrMSIFile)

    End Sub

    Function RunMSIConsole(ByVal rstrMSIFile As String) As Integer
        Dim lstrError As String
        Dim lstrFileName As String
        Dim lstrFileType As String
        Dim lstrOuterString As String
        Dim lstrSize As String
        Dim lstrVersion As String
        Dim larrstrOutput() As String
        Dim lstrOutput As String
        Dim lobjRunProcess As RunProcess

        Cursor.Current = Cursors.WaitCursor
        lobjRunProcess = New RunProcess()

        ' Shows the file actually read, whether it came from the combo or from a full path. "\"
        ' becomes "/", which separates on both platforms, so the name is found under Mono too.
        cboMSIFile.Text = System.IO.Path.GetFileName(rstrMSIFile.Replace("\", "/"))

        'the output of this process goes to a grid
        lobjRunProcess.StartProcess(mcstrMSIConsole, """" & rstrMSIFile & """ " & "File")
        lstrOutput = lobjRunProcess.Output
        lstrError = lobjRunProcess.Error

        If lobjRunProcess.ExitCode <> 0 Then
            Cursor.Current = Cursors.Default
            MsgBox("Unable to read the contents of " & rstrMSIFile & vbCrLf & lstrError)
            Return lobjRunProcess.ExitCode
        End If

        'Now parse the output string
        FileOperations.String_To_Array(lstrOutput, vbCrLf, larrstrOutput)

        Dim dt As System.Data.DataTable
        dt = New System.Data.DataTable("CIs")
        dt.Columns.Add("File")
        dt.Columns.Add("Version")
        dt.Columns.Add("Size")
        For Each lstrOuterString In larrstrOutput
            'Parse the orginal string into seperate variables. 
            'starts from the back, makes sure we get the filename.
            ZalvaRen.Utilities.StringFunctions.ParseVar(lstrOuterString, _
             "", "|", lstrFileName, _
             ".", lstrFileType, _
             " ", lstrSize, " ", lstrVersion, " ", _
             "", "", "", "", "", "", "", "", "")

            If lstrFileName = "" Then
                'skip this
            Else
                Dim dr As DataRow = dt.NewRow
                ' Rejoins name and extension; the Replace turns "setup..exe" into "setup.exe" when
                ' the name part already ends in a dot.
                dr("File") = (lstrFileName & "." & lstrFileType).Replace("..", ".")
                dr("Version") = lstrVersion
                dr("Size") = lstrSize
                dt.Rows.Add(dr)
            End If
        Next
        ' The rows go to a separate grid form, not to this one.
        Form_Grid.Display(dt, "MSI Contents of " & rstrMSIFile)

        Cursor.Current = Cursors.Default
    End Function

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdGoMSIXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGoMSIXML.Click
        'This process follows the pattern of a Console program.  You run it, then open the xml file it generates
        '(After message boxes telling you whats going on.
        'The MSI - to - XML file is twice as big as the input MSI.
        Cursor.Current = Cursors.WaitCursor
        'msi2xml "c:\temp\weltavel_client_setup_006.msi"

        Dim lobjRunProcess As RunProcess
        Dim lstrError As String
        Dim lstrOutput As String
        Dim lstrReportFile As String
        Dim lstrReportData As String

        lobjRunProcess = New RunProcess()
        lobjRunProcess.WorkingDirectory = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(txtMSItoXML.Text))
        ' Unlike cmdGo, this always treats txtMSIPath as a folder and adds the combo file name.
        lobjRunProcess.StartProcess(txtMSItoXML.Text, """" & txtMSIPath.Text & "\" & cboMSIFile.Text & """")
        lstrOutput = lobjRunProcess.Output
        lstrError = lobjRunProcess.Error

        ' The report takes the MSI's name with ".xml", so "Weltavel Eval Setup.msi" gives
        ' "Weltavel Eval Setup.xml".
        lstrReportFile = System.IO.Path.Combine(lobjRunProcess.WorkingDirectory, System.IO.Path.GetFileNameWithoutExtension(cboMSIFile.Text) & ".xml")
        ZalvaRen.Utilities.FileOperations.OpenFile(lstrReportFile, lstrReportData)
        ' Did we open the file?
        If lstrReportData <> "" Then
            MsgBox("Error opening :" & lstrReportFile & vbCrLf & lstrReportData)
        End If
        Cursor.Current = Cursors.Default
    End Sub
End Class
