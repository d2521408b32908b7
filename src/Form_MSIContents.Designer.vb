Partial Class Form_MSIContents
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
        Me.txtMSICommand = New System.Windows.Forms.TextBox
        Me.txtMSIPath = New System.Windows.Forms.TextBox
        Me.cmdGo = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cboMSIFile = New System.Windows.Forms.ComboBox
        Me.txtMSItoXML = New System.Windows.Forms.TextBox
        Me.cmdGoMSIXML = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtMSICommand
        '
        Me.txtMSICommand.Enabled = False
        Me.txtMSICommand.Location = New System.Drawing.Point(32, 128)
        Me.txtMSICommand.Name = "txtMSICommand"
        Me.txtMSICommand.Size = New System.Drawing.Size(416, 20)
        Me.txtMSICommand.TabIndex = 0
        Me.txtMSICommand.Text = "P:\Software\MSIs\MSI Console\MsiConsole\Debug\MsiConsole.exe"
        '
        'txtMSIPath
        '
        Me.txtMSIPath.Location = New System.Drawing.Point(40, 64)
        Me.txtMSIPath.Name = "txtMSIPath"
        Me.txtMSIPath.Size = New System.Drawing.Size(544, 20)
        Me.txtMSIPath.TabIndex = 1
        Me.txtMSIPath.Text = "W:\weltavel-3pat\weltavel\weltavel_services\weltavel service setup\release"
        '
        'cmdGo
        '
        Me.cmdGo.Location = New System.Drawing.Point(512, 128)
        Me.cmdGo.Name = "cmdGo"
        Me.cmdGo.Size = New System.Drawing.Size(104, 24)
        Me.cmdGo.TabIndex = 2
        Me.cmdGo.Text = "Go"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(880, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Display the contents of an MSI (install) file so you can see what you're deployi" & _
        "ng. MSI Console - the output goes to a grid. MSI2XML - the output goes into an X" & _
        "ML report."
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(32, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(520, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Location of the MSI extract program """"MSIConsole.exe"""".  This can be downloaded" & _
        " from the net"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(520, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Location of the MSI file to interrogatee downloaded from the net"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(824, 232)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        '
        'cboMSIFile
        '
        Me.cboMSIFile.Location = New System.Drawing.Point(640, 64)
        Me.cboMSIFile.Name = "cboMSIFile"
        Me.cboMSIFile.Size = New System.Drawing.Size(176, 21)
        Me.cboMSIFile.TabIndex = 7
        '
        'txtMSItoXML
        '
        Me.txtMSItoXML.Location = New System.Drawing.Point(32, 184)
        Me.txtMSItoXML.Name = "txtMSItoXML"
        Me.txtMSItoXML.Size = New System.Drawing.Size(416, 20)
        Me.txtMSItoXML.TabIndex = 8
        Me.txtMSItoXML.Text = "P:\Software\MSIs\MSI2XML\msi2xml.exe"
        '
        'cmdGoMSIXML
        '
        Me.cmdGoMSIXML.Location = New System.Drawing.Point(512, 176)
        Me.cmdGoMSIXML.Name = "cmdGoMSIXML"
        Me.cmdGoMSIXML.Size = New System.Drawing.Size(104, 24)
        Me.cmdGoMSIXML.TabIndex = 9
        Me.cmdGoMSIXML.Text = "Go (MSI to XML)"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(32, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(392, 16)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Location of the MSI to XML program.  This can be downloaded from the net"
        '
        'Form_MSIContents
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(920, 266)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdGoMSIXML)
        Me.Controls.Add(Me.txtMSItoXML)
        Me.Controls.Add(Me.txtMSIPath)
        Me.Controls.Add(Me.txtMSICommand)
        Me.Controls.Add(Me.cboMSIFile)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdGo)
        Me.Name = "Form_MSIContents"
        Me.Text = "MSIContents"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtMSICommand As System.Windows.Forms.TextBox
    Friend WithEvents cmdGo As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtMSIPath As System.Windows.Forms.TextBox
    Friend WithEvents cboMSIFile As System.Windows.Forms.ComboBox
    Friend WithEvents cmdGoMSIXML As System.Windows.Forms.Button
    Friend WithEvents txtMSItoXML As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

#End Region

End Class
