Partial Class Form_SynergyDatabaseUtils
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdBackup = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboDatabase = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(296, 344)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(96, 24)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdBackup
        '
        Me.cmdBackup.Location = New System.Drawing.Point(24, 136)
        Me.cmdBackup.Name = "cmdBackup"
        Me.cmdBackup.Size = New System.Drawing.Size(80, 24)
        Me.cmdBackup.TabIndex = 1
        Me.cmdBackup.Text = "Backup"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(360, 56)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Perfrom Maintenence on a Synergy Database"
        '
        'cboDatabase
        '
        Me.cboDatabase.Location = New System.Drawing.Point(16, 88)
        Me.cboDatabase.Name = "cboDatabase"
        Me.cboDatabase.Size = New System.Drawing.Size(184, 21)
        Me.cboDatabase.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(120, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(264, 32)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Must be logged in as ccm_root"
        '
        'Form_SynergyDatabaseUtils
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 382)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboDatabase)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdBackup)
        Me.Controls.Add(Me.cmdCancel)
        Me.Name = "Form_SynergyDatabaseUtils"
        Me.Text = "Form_SynergyDatabaseBackup"
        Me.ResumeLayout(False)

    End Sub

#End Region

    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdBackup As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDatabase As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
