' A Windows form that operates on two lists typed one item per line into txtList1 and txtList2.
' Each handler turns box text into an array by first changing CRLF to LF and then splitting on LF.
' The array is loaded into a Strings collection from the imported utilities. From there the
' handler either writes a sorted report to a temporary text file (compare, unique entries) or
' writes the result back into txtList1. Only cmdCompare and cmdSwap use txtList2. The other
' actions read and rewrite txtList1 alone.
Imports ZalvaRen.Utilities

Public Class Form_CompareLists

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmdCompare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCompare.Click
        Dim List1() As String
        ' CRLF is changed to LF before splitting so that no item keeps a trailing carriage return.
        ' A stray CR would make otherwise equal lines compare as different.
        FileOperations.String_To_Array(Replace(txtList1.Text, vbCrLf, vbLf), vbLf, List1)
        Dim List2() As String
        FileOperations.String_To_Array(Replace(txtList2.Text, vbCrLf, vbLf), vbLf, List2)
        Dim sList1 As New Strings(List1)
        Dim sList2 As New Strings(List2)
        Dim added As New Strings
        Dim removed As New Strings
        Dim matched As New Strings

        ' Compare fills the three empty collections that are passed in. Each collection is then
        ' sorted, so the report order does not depend on the order the lines were typed.
        sList1.Compare(sList2, added, removed, matched)
        added.Sort()
        removed.Sort()
        matched.Sort()
        Dim sbOUT As System.Text.StringBuilder

        Dim sSeparator As String = "_____________________________________________________________" & vbCrLf

        ' Each of the three blocks follows the same pattern: a separator line, a count heading, a
        ' separator followed by a blank line, the items one per line, and then two blank lines.
        ' For example, two added items produce the heading "2 Items Added".
        sbOUT = New System.Text.StringBuilder
        sbOUT.Append(sSeparator)
        sbOUT.Append(added.Count & " Items Added" & vbCrLf)
        sbOUT.Append(sSeparator & vbCrLf)
        sbOUT.Append(added.ToStringCRLF & vbCrLf & vbCrLf)

        sbOUT.Append(sSeparator)
        sbOUT.Append(removed.Count & " Items Removed" & vbCrLf)
        sbOUT.Append(sSeparator & vbCrLf)
        sbOUT.Append(removed.ToStringCRLF & vbCrLf & vbCrLf)

        sbOUT.Append(sSeparator)
        sbOUT.Append(matched.Count & " Items Matched" & vbCrLf)
        sbOUT.Append(sSeparator & vbCrLf)
        sbOUT.Append(matched.ToStringCRLF & vbCrLf & vbCrLf)

        FileOperations.String_To_Tempfile(sbOUT.ToString, "", "Comparison", "txt", True)

    End Sub
    Private Sub cmdRemoveDuplicates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveDuplicates.Click
        Dim List1() As String
        FileOperations.String_To_Array(Replace(txtList1.Text, vbCrLf, vbLf), vbLf, List1)
        Dim sList1 As New Strings
        ' The items go in through AddIfNotPresent, unlike the array constructor used in
        ' cmdCompare_Click. cmdSort and btnTrim1 use the same call.
        sList1.AddIfNotPresent(List1)
        sList1.Sort()

        Dim sbOUT As System.Text.StringBuilder
        ' This builds a separator of 70 underscores by padding an empty string.
        Dim sSeparator As String = "".PadLeft(70, "_"c) & vbCrLf

        sbOUT = New System.Text.StringBuilder
        sbOUT.Append(sSeparator)
        sbOUT.Append("Unique Entries in the List" & vbCrLf)
        sbOUT.Append(sSeparator & vbCrLf)
        sbOUT.Append(sList1.ToStringCRLF & vbCrLf & vbCrLf)
        FileOperations.String_To_Tempfile(sbOUT.ToString, "", "Unique Entries", "txt", True)

    End Sub
    Private Sub cmdClear1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear1.Click
        txtList1.Text = ""
    End Sub

    Private Sub cmdClear2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear2.Click
        txtList2.Text = ""
    End Sub

    Private Sub cmdCSVToList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCSVToList.Click
        Dim sList1 As Strings
        ' The constructor receives the whole box text as a single string without any splitting
        ' here. The box is then rewritten as the resulting items joined by CRLF.
        sList1 = New Strings(txtList1.Text)
        txtList1.Text = sList1.ToStringCRLF

    End Sub

    Private Sub cmdListToCSV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdListToCSV.Click
        ' Lines end in CRLF, or in a bare LF where the text was typed under Mono or came from a
        ' Linux file, so CRLF is made LF before the split. Empty text gives one empty item.
        Dim ar1 As String() = Split(Replace(txtList1.Text, vbCrLf, vbLf), vbLf)
        Dim sList1 As Strings
        Dim sCSV1 As Strings
        sList1 = New Strings(ar1)
        ' The items are joined on gcchrSeparator and then re-parsed with that same character. This
        ' means only the original line breaks become item boundaries, because ChrW(3) is not
        ' normally typed into the box.
        sCSV1 = New Strings(sList1.ToStringDelim(gcchrSeparator), gcchrSeparator, True)
        txtList1.Text = sCSV1.ToString
    End Sub

    Private Sub txtList1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtList1.TextChanged

    End Sub

    Private Sub cmdSwap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSwap.Click
        ' A temporary string is needed because the first assignment overwrites txtList1.
        Dim sTemp As String = txtList1.Text
        txtList1.Text = txtList2.Text
        txtList2.Text = sTemp
    End Sub
    Private Sub cmdSort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSort.Click
        Dim ar1 As String() = Split(Replace(txtList1.Text, vbCrLf, vbLf), vbLf)
        Dim sList1 As New Strings
        ' The box is loaded the same way as in cmdRemoveDuplicates_Click, but the sorted result
        ' replaces the box text instead of going to a file.
        sList1.AddIfNotPresent(ar1)
        sList1.Sort()
        txtList1.Text = sList1.ToStringCRLF
    End Sub
    Private Sub btnTrim1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTrim1.Click
        Dim ar1 As String() = Split(Replace(txtList1.Text, vbCrLf, vbLf), vbLf)
        Dim sList1 As New Strings
        sList1.AddIfNotPresent(ar1)
        ' This call resolves to the private Trim(Strings) below. Loading happens before trimming,
        ' so "a" and " a" are both kept and both end up as "a".
        Trim(sList1)
        txtList1.Text = sList1.ToStringCRLF
    End Sub
    ''' <summary>
    ''' Each item is replaced in place by its String.Trim result, stepping through indices 0 to
    ''' Count - 1. An empty collection makes no passes.
    ''' </summary>
    Private Sub Trim(ByRef rzStrings As Strings)
        Dim ii As Integer
        For ii = 0 To rzStrings.Count - 1
            rzStrings(ii) = rzStrings(ii).Trim
        Next ii
    End Sub

End Class
