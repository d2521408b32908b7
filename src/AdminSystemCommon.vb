' Shared helpers for the Synergy project set: a fixed list of six project names, a comparison of
' two versions across all of them, and a version setter that runs VersionVDProj.exe.
' CompareWeltavelProjects takes names from GetWeltavelSynergyProjects, joins each project's
' compare output, indents lines by kind and writes the result to a temp file. SetVDProjVersion
' passes back the tool's output and exit code.
Imports ZalvaRen.Utilities
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Module AdminSystemCommon

    Public Sub CompareWeltavelProjects(ByVal rstrVer1 As String, ByVal rstrVer2 As String)
        Dim lstrOut As String

        Dim lzSynergy As New SynergyFunctions

        ' Create a compare of each project.

        Dim lstrProjectName As String
        ' The collection enumerates its items, not its upper-cased keys, so project names arrive
        ' in their original casing and in the order they were added.
        For Each lstrProjectName In GetWeltavelSynergyProjects()
            ' lstrOut starts as Nothing, which &= treats as an empty string; each project's block
            ' is preceded by a line of underscores.
            lstrOut &= vbCrLf & "___________________________________________________________________________________________" & vbCrLf & vbCrLf
            Call lzSynergy.CcmProject_Compare(lstrProjectName, rstrVer1, rstrVer2)
            lstrOut &= lzSynergy.Output
        Next

        Dim lastrOut As String()
        FileOperations.String_To_Array(lstrOut, vbCrLf, lastrOut)
        Dim lintPointer As Integer
        For lintPointer = lastrOut.GetLowerBound(0) To lastrOut.GetUpperBound(0)
            ' Header lines containing "Compare Projects" keep their place at the left margin.
            If lastrOut(lintPointer).IndexOf("Compare Projects") = -1 Then
                ' The version checks come first, so a line such as "app.dll-1.0" with rstrVer1 =
                ' "1.0" gets 50 spaces, not the 70 used for other .dll lines.
                If lastrOut(lintPointer).IndexOf("-" & rstrVer1) >= 0 Then
                    lastrOut(lintPointer) = "".PadLeft(50, " ") & lastrOut(lintPointer)
                Else
                    If lastrOut(lintPointer).IndexOf("-" & rstrVer2) >= 0 Then
                        lastrOut(lintPointer) = "".PadLeft(50, " ") & lastrOut(lintPointer)
                    Else
                        ' Later kinds sit further right: .pdb lines at 60, .dll at 70, .exe at 80;
                        ' lines matching nothing stay unindented.
                        If lastrOut(lintPointer).IndexOf(".pdb-") >= 0 Then
                            lastrOut(lintPointer) = "".PadLeft(60, " ") & lastrOut(lintPointer)
                        Else
                            If lastrOut(lintPointer).IndexOf(".dll-") >= 0 Then
                                lastrOut(lintPointer) = "".PadLeft(70, " ") & lastrOut(lintPointer)
                            Else
                                If lastrOut(lintPointer).IndexOf(".exe-") >= 0 Then
                                    lastrOut(lintPointer) = "".PadLeft(80, " ") & lastrOut(lintPointer)
                                End If
                            End If
                        End If
                    End If
                End If

            End If
        Next
        Dim lstrOut_Reformat As String
        FileOperations.Array_To_String(lastrOut, lstrOut_Reformat)


        FileOperations.String_To_Tempfile(lstrOut_Reformat, "Admin System", "", "txt", True)


    End Sub

    ''' <summary>
    ''' Builds a new collection on every call, with each name used as both item and key.
    ''' </summary>
    Public Function GetWeltavelSynergyProjects() As KeyedCollection

        GetWeltavelSynergyProjects = New KeyedCollection
        GetWeltavelSynergyProjects.Add("Weltavel", "Weltavel")
        GetWeltavelSynergyProjects.Add("Weltavel_Backend", "Weltavel_Backend")
        GetWeltavelSynergyProjects.Add("Weltavel_GUI_Client", "Weltavel_GUI_Client")
        GetWeltavelSynergyProjects.Add("Weltavel_Installer", "Weltavel_Installer")
        GetWeltavelSynergyProjects.Add("Weltavel_Server_Utils", "Weltavel_Server_Utils")
        GetWeltavelSynergyProjects.Add("Weltavel_Services", "Weltavel_Services")

    End Function

    ''' <summary>
    ''' Example: "Setup.vdproj" and "2.1.0" give the arguments -msi "Setup.vdproj" Version=2.1.0;
    ''' the tool's exit code is returned and its output goes to rstrMessage.
    ''' </summary>
    Public Function SetVDProjVersion(ByVal rstrVDProgFile As String, ByVal rstrNewVersion As String, ByRef rstrMessage As String) As Integer


        ' Set the version Number VDProg file
        Dim lstrVDVerParams As String = "-msi """ & rstrVDProgFile & """ Version=" & rstrNewVersion
        Dim lzRunProcess As New RunProcess
        lzRunProcess.StartProcess("VersionVDProj.exe", lstrVDVerParams)

        rstrMessage = lzRunProcess.FormattedOutput

        Return lzRunProcess.ExitCode

    End Function

End Module
