Public Class Probe
    <Fact>
    Public Sub ProbeMsgBox()
        Dim lst As New List(Of String)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   lst.Add(f.GetType.FullName & "|" & f.Modal & "|" & f.Text)
                                   For Each fi In f.GetType.GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                       lst.Add("  " & fi.Name & "=" & Convert.ToString(fi.GetValue(f)))
                                   Next
                                   For Each c As Control In f.Controls
                                       lst.Add("  ctl " & c.GetType.Name & " " & c.Text)
                                   Next
                                   If f.Modal Then
                                       If f.Controls.OfType(Of TextBox).Any Then f.Controls.OfType(Of TextBox).First.Text = "42"
                                       f.DialogResult = DialogResult.OK
                                   End If
                               Next
                           End Sub
        t.Start()
        Dim r = MsgBox("hello there", MsgBoxStyle.OkCancel, "cap")
        lst.Add("result " & r.ToString)
        Dim s = InputBox("Which?")
        lst.Add("input " & s)
        t.Stop()
        File.WriteAllLines("/tmp/probe.txt", lst)
    End Sub
End Class
