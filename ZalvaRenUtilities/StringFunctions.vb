''' <summary>
''' String helpers of the program's own utility library.
''' </summary>
Public Class StringFunctions

    ''' <summary>
    ''' Reads rstrSource as the template var0 delim1 var1 delim2 var2 ... From the start, each
    ''' delimiter is looked for after the previous one and the text before it goes to the variable
    ''' before it; the last variable gets the rest. A delimiter that is not found leaves the rest in
    ''' the variable before it and "" in every later one. An empty delimiter ends the template.
    ''' Example: "Task 42 created." with "Task " and " created" gives "", "42" and ".".
    ''' </summary>
    Public Shared Sub ParseVar(ByVal rstrSource As String, ByRef rstrVar0 As String, _
                               Optional ByVal rstrDelim1 As String = "", Optional ByRef rstrVar1 As String = "", _
                               Optional ByVal rstrDelim2 As String = "", Optional ByRef rstrVar2 As String = "", _
                               Optional ByVal rstrDelim3 As String = "", Optional ByRef rstrVar3 As String = "", _
                               Optional ByVal rstrDelim4 As String = "", Optional ByRef rstrVar4 As String = "", _
                               Optional ByVal rstrDelim5 As String = "", Optional ByRef rstrVar5 As String = "", _
                               Optional ByVal rstrDelim6 As String = "", Optional ByRef rstrVar6 As String = "", _
                               Optional ByVal rstrDelim7 As String = "", Optional ByRef rstrVar7 As String = "", _
                               Optional ByVal rstrDelim8 As String = "", Optional ByRef rstrVar8 As String = "", _
                               Optional ByVal rstrDelim9 As String = "", Optional ByRef rstrVar9 As String = "")

        Dim lastrDelims() As String = {rstrDelim1, rstrDelim2, rstrDelim3, rstrDelim4, rstrDelim5, _
                                       rstrDelim6, rstrDelim7, rstrDelim8, rstrDelim9}
        Dim lastrVars(9) As String
        Dim lstrSource As String = If(rstrSource, "")
        Dim lintPos As Integer = 0
        Dim lintVar As Integer
        Dim lintFound As Integer

        For lintVar = 0 To 9
            lastrVars(lintVar) = ""
        Next
        For lintVar = 0 To 8
            If String.IsNullOrEmpty(lastrDelims(lintVar)) Then Exit For
            lintFound = lstrSource.IndexOf(lastrDelims(lintVar), lintPos, StringComparison.Ordinal)
            If lintFound < 0 Then Exit For
            lastrVars(lintVar) = lstrSource.Substring(lintPos, lintFound - lintPos)
            lintPos = lintFound + lastrDelims(lintVar).Length
        Next
        lastrVars(lintVar) = lstrSource.Substring(lintPos)

        rstrVar0 = lastrVars(0)
        rstrVar1 = lastrVars(1)
        rstrVar2 = lastrVars(2)
        rstrVar3 = lastrVars(3)
        rstrVar4 = lastrVars(4)
        rstrVar5 = lastrVars(5)
        rstrVar6 = lastrVars(6)
        rstrVar7 = lastrVars(7)
        rstrVar8 = lastrVars(8)
        rstrVar9 = lastrVars(9)

    End Sub

End Class
