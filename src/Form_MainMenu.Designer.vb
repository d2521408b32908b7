Partial Class Form_MainMenu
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
    Friend WithEvents cmdCreateWeltavelBaseline As System.Windows.Forms.Button
    Friend WithEvents cmdMSIContents As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdTaskDelete As System.Windows.Forms.Button
    Friend WithEvents cmdSynergyBackup As System.Windows.Forms.Button
    Friend WithEvents cmdInstallQuantum As System.Windows.Forms.Button
    Friend WithEvents cmdInstallOakwood As System.Windows.Forms.Button
    Friend WithEvents cmdInstallThruster As System.Windows.Forms.Button
    Friend WithEvents cmdMail As System.Windows.Forms.Button
    Friend WithEvents staStatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents grpWeltavelServices As System.Windows.Forms.GroupBox
    Friend WithEvents cmdServices_Display As System.Windows.Forms.Button
    Friend WithEvents cmdServices_Start As System.Windows.Forms.Button
    Friend WithEvents cmdServices_Stop As System.Windows.Forms.Button
    Friend WithEvents cmdServices_StopIndex As System.Windows.Forms.Button
    Friend WithEvents cmdServices_StartIndex As System.Windows.Forms.Button
    Friend WithEvents cmdCompareLists As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdCreateWeltavelBaseline = New System.Windows.Forms.Button
        Me.cmdMSIContents = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdTaskDelete = New System.Windows.Forms.Button
        Me.cmdSynergyBackup = New System.Windows.Forms.Button
        Me.cmdInstallQuantum = New System.Windows.Forms.Button
        Me.cmdInstallOakwood = New System.Windows.Forms.Button
        Me.cmdInstallThruster = New System.Windows.Forms.Button
        Me.cmdMail = New System.Windows.Forms.Button
        Me.staStatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.grpWeltavelServices = New System.Windows.Forms.GroupBox
        Me.cmdServices_StartIndex = New System.Windows.Forms.Button
        Me.cmdServices_StopIndex = New System.Windows.Forms.Button
        Me.cmdServices_Stop = New System.Windows.Forms.Button
        Me.cmdServices_Start = New System.Windows.Forms.Button
        Me.cmdServices_Display = New System.Windows.Forms.Button
        Me.cmdCompareLists = New System.Windows.Forms.Button
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpWeltavelServices.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCreateWeltavelBaseline
        '
        Me.cmdCreateWeltavelBaseline.Location = New System.Drawing.Point(25, 72)
        Me.cmdCreateWeltavelBaseline.Name = "cmdCreateWeltavelBaseline"
        Me.cmdCreateWeltavelBaseline.Size = New System.Drawing.Size(240, 24)
        Me.cmdCreateWeltavelBaseline.TabIndex = 0
        Me.cmdCreateWeltavelBaseline.Text = "Create Weltavel Baseline"
        '
        'cmdMSIContents
        '
        Me.cmdMSIContents.Location = New System.Drawing.Point(24, 248)
        Me.cmdMSIContents.Name = "cmdMSIContents"
        Me.cmdMSIContents.Size = New System.Drawing.Size(240, 24)
        Me.cmdMSIContents.TabIndex = 1
        Me.cmdMSIContents.Text = "Display contents of an MSI file"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(192, 448)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdTaskDelete
        '
        Me.cmdTaskDelete.Location = New System.Drawing.Point(24, 216)
        Me.cmdTaskDelete.Name = "cmdTaskDelete"
        Me.cmdTaskDelete.Size = New System.Drawing.Size(240, 24)
        Me.cmdTaskDelete.TabIndex = 3
        Me.cmdTaskDelete.Text = "Delete Task"
        '
        'cmdSynergyBackup
        '
        Me.cmdSynergyBackup.Location = New System.Drawing.Point(24, 32)
        Me.cmdSynergyBackup.Name = "cmdSynergyBackup"
        Me.cmdSynergyBackup.Size = New System.Drawing.Size(240, 24)
        Me.cmdSynergyBackup.TabIndex = 4
        Me.cmdSynergyBackup.Text = "Backup Synergy DB"
        '
        'cmdInstallQuantum
        '
        Me.cmdInstallQuantum.Location = New System.Drawing.Point(26, 104)
        Me.cmdInstallQuantum.Name = "cmdInstallQuantum"
        Me.cmdInstallQuantum.Size = New System.Drawing.Size(240, 24)
        Me.cmdInstallQuantum.TabIndex = 5
        Me.cmdInstallQuantum.Text = "Install on Quantum"
        '
        'cmdInstallOakwood
        '
        Me.cmdInstallOakwood.Location = New System.Drawing.Point(26, 136)
        Me.cmdInstallOakwood.Name = "cmdInstallOakwood"
        Me.cmdInstallOakwood.Size = New System.Drawing.Size(240, 24)
        Me.cmdInstallOakwood.TabIndex = 6
        Me.cmdInstallOakwood.Text = "Install on Oakwood"
        '
        'cmdInstallThruster
        '
        Me.cmdInstallThruster.Location = New System.Drawing.Point(26, 168)
        Me.cmdInstallThruster.Name = "cmdInstallThruster"
        Me.cmdInstallThruster.Size = New System.Drawing.Size(240, 24)
        Me.cmdInstallThruster.TabIndex = 7
        Me.cmdInstallThruster.Text = "Install on Thruster"
        '
        'cmdMail
        '
        Me.cmdMail.Location = New System.Drawing.Point(8, 456)
        Me.cmdMail.Name = "cmdMail"
        Me.cmdMail.Size = New System.Drawing.Size(64, 16)
        Me.cmdMail.TabIndex = 8
        Me.cmdMail.Text = "Mail"
        '
        'staStatusBar1
        '
        Me.staStatusBar1.Location = New System.Drawing.Point(0, 478)
        Me.staStatusBar1.Name = "staStatusBar1"
        Me.staStatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.staStatusBar1.ShowPanels = True
        Me.staStatusBar1.Size = New System.Drawing.Size(292, 16)
        Me.staStatusBar1.TabIndex = 10
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Text = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 276
        '
        'grpWeltavelServices
        '
        Me.grpWeltavelServices.Controls.Add(Me.cmdServices_StartIndex)
        Me.grpWeltavelServices.Controls.Add(Me.cmdServices_StopIndex)
        Me.grpWeltavelServices.Controls.Add(Me.cmdServices_Stop)
        Me.grpWeltavelServices.Controls.Add(Me.cmdServices_Start)
        Me.grpWeltavelServices.Controls.Add(Me.cmdServices_Display)
        Me.grpWeltavelServices.Location = New System.Drawing.Point(16, 336)
        Me.grpWeltavelServices.Name = "grpWeltavelServices"
        Me.grpWeltavelServices.Size = New System.Drawing.Size(224, 96)
        Me.grpWeltavelServices.TabIndex = 11
        Me.grpWeltavelServices.TabStop = False
        Me.grpWeltavelServices.Text = "Weltavel Services"
        '
        'cmdServices_StartIndex
        '
        Me.cmdServices_StartIndex.Location = New System.Drawing.Point(80, 56)
        Me.cmdServices_StartIndex.Name = "cmdServices_StartIndex"
        Me.cmdServices_StartIndex.Size = New System.Drawing.Size(56, 32)
        Me.cmdServices_StartIndex.TabIndex = 4
        Me.cmdServices_StartIndex.Text = "Start Index"
        '
        'cmdServices_StopIndex
        '
        Me.cmdServices_StopIndex.Location = New System.Drawing.Point(144, 56)
        Me.cmdServices_StopIndex.Name = "cmdServices_StopIndex"
        Me.cmdServices_StopIndex.Size = New System.Drawing.Size(56, 32)
        Me.cmdServices_StopIndex.TabIndex = 3
        Me.cmdServices_StopIndex.Text = "Stop Index"
        '
        'cmdServices_Stop
        '
        Me.cmdServices_Stop.Location = New System.Drawing.Point(144, 24)
        Me.cmdServices_Stop.Name = "cmdServices_Stop"
        Me.cmdServices_Stop.Size = New System.Drawing.Size(56, 24)
        Me.cmdServices_Stop.TabIndex = 2
        Me.cmdServices_Stop.Text = "Stop"
        '
        'cmdServices_Start
        '
        Me.cmdServices_Start.Location = New System.Drawing.Point(80, 24)
        Me.cmdServices_Start.Name = "cmdServices_Start"
        Me.cmdServices_Start.Size = New System.Drawing.Size(56, 24)
        Me.cmdServices_Start.TabIndex = 1
        Me.cmdServices_Start.Text = "Start"
        '
        'cmdServices_Display
        '
        Me.cmdServices_Display.Location = New System.Drawing.Point(16, 24)
        Me.cmdServices_Display.Name = "cmdServices_Display"
        Me.cmdServices_Display.Size = New System.Drawing.Size(56, 24)
        Me.cmdServices_Display.TabIndex = 0
        Me.cmdServices_Display.Text = "Display"
        '
        'cmdCompareLists
        '
        Me.cmdCompareLists.Location = New System.Drawing.Point(24, 280)
        Me.cmdCompareLists.Name = "cmdCompareLists"
        Me.cmdCompareLists.Size = New System.Drawing.Size(240, 24)
        Me.cmdCompareLists.TabIndex = 12
        Me.cmdCompareLists.Text = "Compare Lists"
        '
        'Form_MainMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 494)
        Me.Controls.Add(Me.cmdCompareLists)
        Me.Controls.Add(Me.grpWeltavelServices)
        Me.Controls.Add(Me.staStatusBar1)
        Me.Controls.Add(Me.cmdMail)
        Me.Controls.Add(Me.cmdInstallThruster)
        Me.Controls.Add(Me.cmdInstallOakwood)
        Me.Controls.Add(Me.cmdInstallQuantum)
        Me.Controls.Add(Me.cmdSynergyBackup)
        Me.Controls.Add(Me.cmdTaskDelete)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdMSIContents)
        Me.Controls.Add(Me.cmdCreateWeltavelBaseline)
        Me.Name = "Form_MainMenu"
        Me.Text = "MainMenu"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpWeltavelServices.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
