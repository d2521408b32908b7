Partial Public Class Form_InstallWeltavel
    Inherits System.Windows.Forms.Form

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBuildVersion_z As System.Windows.Forms.TextBox
    Friend WithEvents txtRelease_xy As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtProgress As System.Windows.Forms.TextBox
    Friend WithEvents cmdOpenLogDir As System.Windows.Forms.Button
    Friend WithEvents lvwProgress As System.Windows.Forms.ListView
    Friend WithEvents Activities As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdUnselectAll As System.Windows.Forms.Button
    Friend WithEvents cmdServiceStatus As System.Windows.Forms.Button
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_InstallWeltavel))
        Me.cmdGo = New System.Windows.Forms.Button
        Me.txtBuildVersion_z = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtRelease_xy = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtProgress = New System.Windows.Forms.TextBox
        Me.cmdOpenLogDir = New System.Windows.Forms.Button
        Me.lvwProgress = New System.Windows.Forms.ListView
        Me.Activities = New System.Windows.Forms.ColumnHeader
        Me.cmdUnselectAll = New System.Windows.Forms.Button
        Me.cmdServiceStatus = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'cmdGo
        '
        Me.cmdGo.Location = New System.Drawing.Point(600, 392)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(96, 24)
        Me.cmdGo.TabIndex = 0
        Me.cmdGo.Text = "Go"
        '
        'txtBuildVersion_z
        '
        Me.txtBuildVersion_z.Location = New System.Drawing.Point(88, 40)
        Me.txtBuildVersion_z.Name = "txtBuildVersion_z"
        Me.txtBuildVersion_z.Size = New System.Drawing.Size(64, 20)
        Me.txtBuildVersion_z.TabIndex = 8
        Me.txtBuildVersion_z.Text = "36"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Build z"
        '
        'txtRelease_xy
        '
        Me.txtRelease_xy.Location = New System.Drawing.Point(88, 16)
        Me.txtRelease_xy.Name = "txtRelease_xy"
        Me.txtRelease_xy.Size = New System.Drawing.Size(64, 20)
        Me.txtRelease_xy.TabIndex = 11
        Me.txtRelease_xy.Text = "3.0"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Release x.y"
        '
        'txtProgress
        '
        Me.txtProgress.Location = New System.Drawing.Point(16, 144)
        Me.txtProgress.Multiline = True
        Me.txtProgress.Name = "txtProgress"
        Me.txtProgress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtProgress.Size = New System.Drawing.Size(528, 240)
        Me.txtProgress.TabIndex = 21
        Me.txtProgress.Text = ""
        '
        'cmdOpenLogDir
        '
        Me.cmdOpenLogDir.Location = New System.Drawing.Point(16, 104)
        Me.cmdOpenLogDir.Name = "cmdOpenLogDir"
        Me.cmdOpenLogDir.Size = New System.Drawing.Size(112, 24)
        Me.cmdOpenLogDir.TabIndex = 30
        Me.cmdOpenLogDir.Text = "Open Log Dir"
        '
        'lvwProgress
        '
        Me.lvwProgress.CheckBoxes = True
        Me.lvwProgress.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Activities})
        Me.lvwProgress.Location = New System.Drawing.Point(552, 8)
        Me.lvwProgress.Name = "lvwProgress"
        Me.lvwProgress.Size = New System.Drawing.Size(392, 376)
        Me.lvwProgress.TabIndex = 31
        Me.lvwProgress.View = System.Windows.Forms.View.Details
        '
        'Activities
        '
        Me.Activities.Text = "Activities"
        Me.Activities.Width = 300
        '
        'cmdUnselectAll
        '
        Me.cmdUnselectAll.Location = New System.Drawing.Point(704, 392)
        Me.cmdUnselectAll.Name = "cmdUnselectAll"
        Me.cmdUnselectAll.Size = New System.Drawing.Size(80, 24)
        Me.cmdUnselectAll.TabIndex = 33
        Me.cmdUnselectAll.Text = "Unselect All"
        '
        'cmdServiceStatus
        '
        Me.cmdServiceStatus.Location = New System.Drawing.Point(16, 72)
        Me.cmdServiceStatus.Name = "cmdServiceStatus"
        Me.cmdServiceStatus.Size = New System.Drawing.Size(176, 24)
        Me.cmdServiceStatus.TabIndex = 34
        Me.cmdServiceStatus.Text = "Display Status of Services"
        '
        'Form_InstallWeltavel
        '
        Me.AcceptButton = Me.cmdGo
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(952, 430)
        Me.Controls.Add(Me.cmdServiceStatus)
        Me.Controls.Add(Me.cmdUnselectAll)
        Me.Controls.Add(Me.lvwProgress)
        Me.Controls.Add(Me.cmdOpenLogDir)
        Me.Controls.Add(Me.txtProgress)
        Me.Controls.Add(Me.txtRelease_xy)
        Me.Controls.Add(Me.txtBuildVersion_z)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmdGo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_InstallWeltavel"
        Me.Text = "Install Weltavel"
        Me.ResumeLayout(False)

    End Sub

End Class
