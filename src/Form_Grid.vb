''' <summary>
''' Shows one DataTable in a grid that fills the form.
''' </summary>
Public Class Form_Grid
    Inherits System.Windows.Forms.Form

    Friend WithEvents grdData As System.Windows.Forms.DataGridView

    Public Sub New()
        MyBase.New()

        Me.grdData = New System.Windows.Forms.DataGridView
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.Name = "grdData"
        Me.grdData.ReadOnly = True
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.grdData)
        Me.Name = "Form_Grid"

    End Sub

    ''' <summary>
    ''' Shows the table modelessly under the given title and returns the form.
    ''' </summary>
    Public Shared Function Display(ByVal rzTable As DataTable, ByVal rstrTitle As String) As Form_Grid

        Dim lobjForm As New Form_Grid
        lobjForm.Text = rstrTitle
        lobjForm.Show()
        lobjForm.grdData.DataSource = rzTable
        Return lobjForm

    End Function

End Class
