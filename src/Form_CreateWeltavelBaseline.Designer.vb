Partial Class Form_CreateWeltavelBaseline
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
    Friend WithEvents txtProject As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtVersionCompare1 As System.Windows.Forms.TextBox
    Friend WithEvents txtVersionCompare2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdCompareWeltavel As System.Windows.Forms.Button
    Friend WithEvents lblAssemblyProjectVersion As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtBuildVersion_z As System.Windows.Forms.TextBox
    Friend WithEvents txtRelease_xy As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSynergyRelease As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cmdUpdateAssemblyVersions As System.Windows.Forms.Button
    Friend WithEvents txtUpdateAssemblyVersions As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmdNant As System.Windows.Forms.Button
    Friend WithEvents txtNantDirectory As System.Windows.Forms.TextBox
    Friend WithEvents cmdCreateBaseline As System.Windows.Forms.Button
    Friend WithEvents txtProgress As System.Windows.Forms.TextBox
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkBackend As System.Windows.Forms.CheckBox
    Friend WithEvents chkServices As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstaller As System.Windows.Forms.CheckBox
    Friend WithEvents chkGUI As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdOpenLogDir As System.Windows.Forms.Button
    Friend WithEvents lvwProgress As System.Windows.Forms.ListView
    Friend WithEvents Activities As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdUnselectAll As System.Windows.Forms.Button
    Friend WithEvents TimerScreenRefresh As System.Windows.Forms.Timer
    Friend WithEvents txtWorkingProjectVersion As System.Windows.Forms.TextBox
    Friend WithEvents txtIntProjectVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtUATProjectVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form_CreateWeltavelBaseline))
        Me.cmdCreateBaseline = New System.Windows.Forms.Button()
        Me.txtProject = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtVersionCompare1 = New System.Windows.Forms.TextBox()
        Me.txtVersionCompare2 = New System.Windows.Forms.TextBox()
        Me.cmdCompareWeltavel = New System.Windows.Forms.Button()
        Me.txtWorkingProjectVersion = New System.Windows.Forms.TextBox()
        Me.txtBuildVersion_z = New System.Windows.Forms.TextBox()
        Me.lblAssemblyProjectVersion = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtRelease_xy = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSynergyRelease = New System.Windows.Forms.TextBox()
        Me.txtUpdateAssemblyVersions = New System.Windows.Forms.TextBox()
        Me.cmdUpdateAssemblyVersions = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdNant = New System.Windows.Forms.Button()
        Me.txtNantDirectory = New System.Windows.Forms.TextBox()
        Me.txtProgress = New System.Windows.Forms.TextBox()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.chkBackend = New System.Windows.Forms.CheckBox()
        Me.chkServices = New System.Windows.Forms.CheckBox()
        Me.chkGUI = New System.Windows.Forms.CheckBox()
        Me.chkInstaller = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdOpenLogDir = New System.Windows.Forms.Button()
        Me.lvwProgress = New System.Windows.Forms.ListView()
        Me.Activities = New System.Windows.Forms.ColumnHeader()
        Me.cmdUnselectAll = New System.Windows.Forms.Button()
        Me.TimerScreenRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.txtIntProjectVersion = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtUATProjectVersion = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCreateBaseline
        '
        Me.cmdCreateBaseline.Location = New System.Drawing.Point(600, 552)
        Me.cmdCreateBaseline.Name = "cmdCreateBaseline"
        Me.cmdCreateBaseline.Size = New System.Drawing.Size(96, 24)
        Me.cmdCreateBaseline.TabIndex = 0
        Me.cmdCreateBaseline.Text = "Create Baseline"
        '
        'txtProject
        '
        Me.txtProject.Location = New System.Drawing.Point(120, 56)
        Me.txtProject.Name = "txtProject"
        Me.txtProject.Size = New System.Drawing.Size(112, 20)
        Me.txtProject.TabIndex = 1
        Me.txtProject.Text = "Weltavel"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Project"
        '
        'txtVersionCompare1
        '
        Me.txtVersionCompare1.Location = New System.Drawing.Point(16, 24)
        Me.txtVersionCompare1.Name = "txtVersionCompare1"
        Me.txtVersionCompare1.Size = New System.Drawing.Size(96, 20)
        Me.txtVersionCompare1.TabIndex = 3
        Me.txtVersionCompare1.Text = "3kestrel"
        '
        'txtVersionCompare2
        '
        Me.txtVersionCompare2.Location = New System.Drawing.Point(128, 24)
        Me.txtVersionCompare2.Name = "txtVersionCompare2"
        Me.txtVersionCompare2.Size = New System.Drawing.Size(96, 20)
        Me.txtVersionCompare2.TabIndex = 4
        Me.txtVersionCompare2.Text = "3heron"
        '
        'cmdCompareWeltavel
        '
        Me.cmdCompareWeltavel.Location = New System.Drawing.Point(232, 24)
        Me.cmdCompareWeltavel.Name = "cmdCompareWeltavel"
        Me.cmdCompareWeltavel.Size = New System.Drawing.Size(112, 24)
        Me.cmdCompareWeltavel.TabIndex = 5
        Me.cmdCompareWeltavel.Text = "Compare Weltavel"
        '
        'txtWorkingProjectVersion
        '
        Me.txtWorkingProjectVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtWorkingProjectVersion.Location = New System.Drawing.Point(424, 56)
        Me.txtWorkingProjectVersion.Name = "txtWorkingProjectVersion"
        Me.txtWorkingProjectVersion.Size = New System.Drawing.Size(88, 20)
        Me.txtWorkingProjectVersion.TabIndex = 7
        Me.txtWorkingProjectVersion.Text = "3kestrel"
        '
        'txtBuildVersion_z
        '
        Me.txtBuildVersion_z.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtBuildVersion_z.Location = New System.Drawing.Point(424, 32)
        Me.txtBuildVersion_z.Name = "txtBuildVersion_z"
        Me.txtBuildVersion_z.Size = New System.Drawing.Size(64, 20)
        Me.txtBuildVersion_z.TabIndex = 8
        Me.txtBuildVersion_z.Text = ""
        '
        'lblAssemblyProjectVersion
        '
        Me.lblAssemblyProjectVersion.Location = New System.Drawing.Point(304, 56)
        Me.lblAssemblyProjectVersion.Name = "lblAssemblyProjectVersion"
        Me.lblAssemblyProjectVersion.Size = New System.Drawing.Size(112, 16)
        Me.lblAssemblyProjectVersion.TabIndex = 9
        Me.lblAssemblyProjectVersion.Text = "Working Project Ver"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(304, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 24)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Build z"
        '
        'txtRelease_xy
        '
        Me.txtRelease_xy.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtRelease_xy.Location = New System.Drawing.Point(424, 8)
        Me.txtRelease_xy.Name = "txtRelease_xy"
        Me.txtRelease_xy.Size = New System.Drawing.Size(64, 20)
        Me.txtRelease_xy.TabIndex = 11
        Me.txtRelease_xy.Text = "3.1"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(304, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(120, 16)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Release x.y"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Synergy Release"
        '
        'txtSynergyRelease
        '
        Me.txtSynergyRelease.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSynergyRelease.Location = New System.Drawing.Point(120, 32)
        Me.txtSynergyRelease.Name = "txtSynergyRelease"
        Me.txtSynergyRelease.Size = New System.Drawing.Size(72, 20)
        Me.txtSynergyRelease.TabIndex = 14
        Me.txtSynergyRelease.Text = "Weltavel/3"
        '
        'txtUpdateAssemblyVersions
        '
        Me.txtUpdateAssemblyVersions.Location = New System.Drawing.Point(8, 48)
        Me.txtUpdateAssemblyVersions.Name = "txtUpdateAssemblyVersions"
        Me.txtUpdateAssemblyVersions.Size = New System.Drawing.Size(288, 20)
        Me.txtUpdateAssemblyVersions.TabIndex = 15
        Me.txtUpdateAssemblyVersions.Text = ""
        '
        'cmdUpdateAssemblyVersions
        '
        Me.cmdUpdateAssemblyVersions.Location = New System.Drawing.Point(304, 48)
        Me.cmdUpdateAssemblyVersions.Name = "cmdUpdateAssemblyVersions"
        Me.cmdUpdateAssemblyVersions.Size = New System.Drawing.Size(152, 24)
        Me.cmdUpdateAssemblyVersions.TabIndex = 16
        Me.cmdUpdateAssemblyVersions.Text = "Update AssemblyVersions"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(304, 16)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "Update Assembly && vdproj Versions in a non-Synergy dir"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(32, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(304, 16)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Which directory to run Nant"
        '
        'cmdNant
        '
        Me.cmdNant.Location = New System.Drawing.Point(320, 32)
        Me.cmdNant.Name = "cmdNant"
        Me.cmdNant.Size = New System.Drawing.Size(96, 24)
        Me.cmdNant.TabIndex = 19
        Me.cmdNant.Text = "Run Nant"
        '
        'txtNantDirectory
        '
        Me.txtNantDirectory.Location = New System.Drawing.Point(24, 32)
        Me.txtNantDirectory.Name = "txtNantDirectory"
        Me.txtNantDirectory.Size = New System.Drawing.Size(288, 20)
        Me.txtNantDirectory.TabIndex = 18
        Me.txtNantDirectory.Text = ""
        '
        'txtProgress
        '
        Me.txtProgress.Location = New System.Drawing.Point(16, 392)
        Me.txtProgress.Multiline = True
        Me.txtProgress.Name = "txtProgress"
        Me.txtProgress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtProgress.Size = New System.Drawing.Size(480, 192)
        Me.txtProgress.TabIndex = 21
        Me.txtProgress.Text = ""
        '
        'chkAll
        '
        Me.chkAll.Checked = True
        Me.chkAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAll.Location = New System.Drawing.Point(24, 56)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(40, 16)
        Me.chkAll.TabIndex = 22
        Me.chkAll.Text = "All"
        '
        'chkBackend
        '
        Me.chkBackend.Location = New System.Drawing.Point(80, 56)
        Me.chkBackend.Name = "chkBackend"
        Me.chkBackend.Size = New System.Drawing.Size(72, 16)
        Me.chkBackend.TabIndex = 23
        Me.chkBackend.Text = "Backend"
        '
        'chkServices
        '
        Me.chkServices.Location = New System.Drawing.Point(168, 56)
        Me.chkServices.Name = "chkServices"
        Me.chkServices.Size = New System.Drawing.Size(72, 16)
        Me.chkServices.TabIndex = 24
        Me.chkServices.Text = "Services"
        '
        'chkGUI
        '
        Me.chkGUI.Location = New System.Drawing.Point(256, 56)
        Me.chkGUI.Name = "chkGUI"
        Me.chkGUI.Size = New System.Drawing.Size(56, 16)
        Me.chkGUI.TabIndex = 25
        Me.chkGUI.Text = "GUI"
        '
        'chkInstaller
        '
        Me.chkInstaller.Location = New System.Drawing.Point(320, 56)
        Me.chkInstaller.Name = "chkInstaller"
        Me.chkInstaller.Size = New System.Drawing.Size(96, 16)
        Me.chkInstaller.TabIndex = 26
        Me.chkInstaller.Text = "Installer"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkInstaller)
        Me.GroupBox1.Controls.Add(Me.chkGUI)
        Me.GroupBox1.Controls.Add(Me.chkServices)
        Me.GroupBox1.Controls.Add(Me.chkBackend)
        Me.GroupBox1.Controls.Add(Me.chkAll)
        Me.GroupBox1.Controls.Add(Me.txtNantDirectory)
        Me.GroupBox1.Controls.Add(Me.cmdNant)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 296)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 88)
        Me.GroupBox1.TabIndex = 27
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Run Nant"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.cmdUpdateAssemblyVersions)
        Me.GroupBox2.Controls.Add(Me.txtUpdateAssemblyVersions)
        Me.GroupBox2.Location = New System.Drawing.Point(24, 200)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(464, 80)
        Me.GroupBox2.TabIndex = 28
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Update Assembly && vdproj Version numbers"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdCompareWeltavel)
        Me.GroupBox3.Controls.Add(Me.txtVersionCompare2)
        Me.GroupBox3.Controls.Add(Me.txtVersionCompare1)
        Me.GroupBox3.Location = New System.Drawing.Point(24, 120)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(432, 72)
        Me.GroupBox3.TabIndex = 29
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Compare Weltavel Projects"
        '
        'cmdOpenLogDir
        '
        Me.cmdOpenLogDir.Location = New System.Drawing.Point(192, 96)
        Me.cmdOpenLogDir.Name = "cmdOpenLogDir"
        Me.cmdOpenLogDir.Size = New System.Drawing.Size(112, 24)
        Me.cmdOpenLogDir.TabIndex = 30
        Me.cmdOpenLogDir.Text = "Open Log Dir"
        '
        'lvwProgress
        '
        Me.lvwProgress.CheckBoxes = True
        Me.lvwProgress.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Activities})
        Me.lvwProgress.Location = New System.Drawing.Point(528, 8)
        Me.lvwProgress.Name = "lvwProgress"
        Me.lvwProgress.Size = New System.Drawing.Size(352, 536)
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
        Me.cmdUnselectAll.Location = New System.Drawing.Point(704, 552)
        Me.cmdUnselectAll.Name = "cmdUnselectAll"
        Me.cmdUnselectAll.Size = New System.Drawing.Size(80, 24)
        Me.cmdUnselectAll.TabIndex = 33
        Me.cmdUnselectAll.Text = "Unselect All"
        '
        'TimerScreenRefresh
        '
        Me.TimerScreenRefresh.Interval = 1000
        '
        'txtIntProjectVersion
        '
        Me.txtIntProjectVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIntProjectVersion.Location = New System.Drawing.Point(424, 80)
        Me.txtIntProjectVersion.Name = "txtIntProjectVersion"
        Me.txtIntProjectVersion.Size = New System.Drawing.Size(88, 20)
        Me.txtIntProjectVersion.TabIndex = 34
        Me.txtIntProjectVersion.Text = "3int"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(304, 80)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "Int Project Ver"
        '
        'txtUATProjectVersion
        '
        Me.txtUATProjectVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtUATProjectVersion.Location = New System.Drawing.Point(424, 104)
        Me.txtUATProjectVersion.Name = "txtUATProjectVersion"
        Me.txtUATProjectVersion.Size = New System.Drawing.Size(88, 20)
        Me.txtUATProjectVersion.TabIndex = 36
        Me.txtUATProjectVersion.Text = "3uat"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(304, 104)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "UAT Project Ver"
        '
        'Form_CreateWeltavelBaseline
        '
        Me.AcceptButton = Me.cmdCreateBaseline
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(896, 606)
        Me.Controls.Add(Me.txtUATProjectVersion)
        Me.Controls.Add(Me.txtIntProjectVersion)
        Me.Controls.Add(Me.txtProgress)
        Me.Controls.Add(Me.txtSynergyRelease)
        Me.Controls.Add(Me.txtRelease_xy)
        Me.Controls.Add(Me.txtBuildVersion_z)
        Me.Controls.Add(Me.txtWorkingProjectVersion)
        Me.Controls.Add(Me.txtProject)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdUnselectAll)
        Me.Controls.Add(Me.lvwProgress)
        Me.Controls.Add(Me.cmdOpenLogDir)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblAssemblyProjectVersion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCreateBaseline)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_CreateWeltavelBaseline"
        Me.Text = "Create Weltavel Baseline"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
