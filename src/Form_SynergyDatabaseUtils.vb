''' <summary>
''' Windows form that offers a fixed list of database names, passes the chosen name to ccmdb_backup
''' when Backup is clicked, and closes on Cancel.
''' </summary>
Public Class Form_SynergyDatabaseUtils
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    Private Sub Form_SynergyDatabaseUtils_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        cboDatabase.Items.Add("Propel")
        cboDatabase.Items.Add("Tutorial4")
        ' Preselecting the first entry means Backup sends "Propel" even if the user never opens
        ' the list.
        cboDatabase.SelectedIndex = 0

    End Sub

    Private Sub cmdBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackup.Click
        ' The cast holds because Load adds only strings.
        ccmdb_backup(CType(cboDatabase.SelectedItem, String))

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

End Class
