''' <summary>
''' Tests the screen that lists the File table of an MSI in a grid. The constructor builds one MSI
''' in the run folder and copies it to a fixed folder, so a test can open it either by full path or
''' by a folder plus a chosen file name. Grid returns the newest Form_Grid, and Rows flattens that
''' grid's DataTable into pipe-joined strings, so a test can compare whole rows as plain text. Error
''' cases are checked through the message texts that Dialogs records within its Using block.
''' </summary>
<Collection("Program")>
Public Class MSIContentsTests
    Inherits ProgramTest
    ''' <summary>
    ''' Fixed drive folder that the later tests type into the path box, with mcstrName as the file
    ''' chosen in the combo box.
    ''' </summary>
    Private Const mcstrFolder As String = "W:\setups\release"
    Private Const mcstrName As String = "weltavel Eval Setup.msi"

    ''' <summary>
    ''' Builds the MSI from data/weltavel.wxs with wixl, then gives two files the short names and
    ''' versions that a Windows build writes and wixl leaves out; readme.txt keeps its one name.
    ''' The same MSI is laid out as the chosen file of the folder W:\setups\release.
    ''' </summary>
    Public Sub New(ByVal rzRun As RunFolder)
        MyBase.New(rzRun)
        Dim lstrBuild As String = Path.Combine(rzRun.Folder, "msibuild")
        Directory.CreateDirectory(lstrBuild)
        File.WriteAllText(Path.Combine(lstrBuild, "weltavel gui.exe"), "gui program")
        File.WriteAllText(Path.Combine(lstrBuild, "weltavel common.dll"), "common")
        File.WriteAllText(Path.Combine(lstrBuild, "readme.txt"), "read me")
        Dim lstrMsi As String = Path.Combine(lstrBuild, mcstrName)
        ' The command changes into msibuild first, so the relative -o name is written where
        ' lstrMsi points; the single quotes keep the spaces in the MSI name and in the .wxs path
        ' as one argument each.
        RunFolder.Run("bash", "-c ""cd msibuild && wixl -o '" & mcstrName & "' '" & Path.Combine(RunFolder.Repo, "tests", "AdminSystem.Tests", "data", "weltavel.wxs") & "'""")
        ' FileName holds the short and long names joined by '|', as Windows Installer stores them.
        ' The grid test expects only the long part to be shown.
        RunFolder.Run("msibuild", """" & lstrMsi & """ -q ""UPDATE `File` SET `FileName`='WELTAV~1.EXE|weltavel gui.exe', `Version`='3.1.7.0' WHERE `File`='Gui'""")
        RunFolder.Run("msibuild", """" & lstrMsi & """ -q ""UPDATE `File` SET `FileName`='WELTAV~2.DLL|weltavel common.dll', `Version`='3.1.7.2' WHERE `File`='Common'""")
        Directory.CreateDirectory(mcstrFolder)
        ' Overwrite is True so each new test instance can replace the copy left in the fixed
        ' folder by an earlier one.
        File.Copy(lstrMsi, mcstrFolder & "\" & mcstrName, True)
    End Sub

    Private Shared Function Grid() As Form_Grid
        ' Last is used because several Form_Grid windows can be open at once, and the one the
        ' preceding step opened is expected to be the newest.
        Return Application.OpenForms.OfType(Of Form_Grid).Last
    End Function

    Private Shared Function Rows(ByVal rzGrid As Form_Grid) As String()
        ' Each row becomes its cells joined by '|', and an empty or null cell gives an empty
        ' field. So readme.txt, which has no version, reads 'readme.txt||7'.
        Return CType(rzGrid.grdData.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray
    End Function

    <Fact>
    Public Sub MsiSwitchShowsTheFilesInAGrid()
        Dim lstrMsi As String = Path.Combine(mzRun.Folder, "msibuild", mcstrName)
        Assert.NotNull(Form_MSIContents.Display(lstrMsi))
        Assert.Equal("MSI Contents of " & lstrMsi, Grid.Text)
        Assert.Equal({"File", "Version", "Size"}, CType(Grid.grdData.DataSource, DataTable).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' The sizes are the byte counts of the texts written in the constructor: 'gui program' is
        ' 11, 'common' is 6 and 'read me' is 7.
        Assert.Equal({"weltavel gui.exe|3.1.7.0|11", "weltavel common.dll|3.1.7.2|6", "readme.txt||7"}, Rows(Grid))
        Using lzDialogs As New Dialogs
            ' A text file is not an MSI, so Display returns Nothing after showing one message, and
            ' the check after the block shows the earlier grid is still the newest.
            Assert.Null(Form_MSIContents.Display(Path.Combine(mzRun.Folder, "msibuild", "readme.txt")))
            Assert.StartsWith("Unable to read the contents of ", lzDialogs.Texts.Single)
        End Using
        Assert.Equal("MSI Contents of " & lstrMsi, Grid.Text)
    End Sub

    <Fact>
    Public Sub GoTakesAFileOrAFolderWithTheChosenName()
        Dim lzForm As New Form_MSIContents
        lzForm.Show()
        lzForm.txtMSIPath.Text = Path.Combine(mzRun.Folder, "msibuild", mcstrName)
        lzForm.cmdGo.PerformClick()
        Assert.Equal(3, Rows(Grid).Length)

        ' With a folder in the path box, the combo box supplies the file name, and the title shows
        ' the two joined by a backslash.
        lzForm.txtMSIPath.Text = mcstrFolder
        lzForm.cboMSIFile.Text = mcstrName
        lzForm.cmdGo.PerformClick()
        Assert.Equal("MSI Contents of " & mcstrFolder & "\" & mcstrName, Grid.Text)
        Assert.Equal(3, Rows(Grid).Length)
        ' The grid is closed before Go is clicked again, to show that Go opens a new grid rather
        ' than relying on the old window.
        Grid.Close()
        lzForm.cmdGo.PerformClick()
        Assert.Equal("MSI Contents of " & mcstrFolder & "\" & mcstrName, Grid.Text)

        Using lzDialogs As New Dialogs
            lzForm.txtMSIPath.Text = "W:\no such folder"
            lzForm.cmdGo.PerformClick()
            lzForm.txtMSIPath.Text = mcstrFolder
            lzForm.cboMSIFile.Text = "weltavel server utils setup.msi"
            lzForm.cmdGo.PerformClick()
            ' A path that does not exist and a file missing from an existing folder give different
            ' messages, recorded in the order of the clicks.
            Assert.Equal({"W:\no such folder is neither a directory or a file.", "MSI File does not exist : " & mcstrFolder & "\weltavel server utils setup.msi"}, lzDialogs.Texts)
        End Using
    End Sub

    <Fact>
    Public Sub MsiToXmlWritesAndOpensTheXml()
        Dim lzForm As New Form_MSIContents
        lzForm.Show()
        lzForm.txtMSIPath.Text = mcstrFolder
        lzForm.cboMSIFile.Text = mcstrName
        Using lzDialogs As New Dialogs
            lzForm.cmdGoMSIXML.PerformClick()
            ' No message box means the conversion ran without an error.
            Assert.Empty(lzDialogs.Texts)
        End Using
        ' The XML is written to the run folder under the MSI's base name with .xml, and the newest
        ' opened path shows the program opened it.
        Dim lstrXml As String = Path.Combine(mzRun.Folder, "weltavel Eval Setup.xml")
        Assert.Equal(lstrXml, mzRun.Opened.Last)
        ' The XML keeps the raw short|long FileName, whereas the grid shows only the long name.
        Assert.Contains("<td name=""FileName"">WELTAV~1.EXE|weltavel gui.exe</td>", File.ReadAllText(lstrXml))
    End Sub

End Class
