<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_CompareLists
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
    Friend WithEvents txtList1 As System.Windows.Forms.TextBox
    Friend WithEvents txtList2 As System.Windows.Forms.TextBox
    Friend WithEvents cmdCompare As System.Windows.Forms.Button
    Friend WithEvents cmdClear1 As System.Windows.Forms.Button
    Friend WithEvents cmdClear2 As System.Windows.Forms.Button
    Friend WithEvents cmdRemoveDuplicates As System.Windows.Forms.Button
    Friend WithEvents cmdCSVToList As System.Windows.Forms.Button
    Friend WithEvents cmdListToCSV As System.Windows.Forms.Button
    Friend WithEvents cmdSort As System.Windows.Forms.Button
    Friend WithEvents cmdSwap As System.Windows.Forms.Button
    Friend WithEvents btnTrim1 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtList1 = New System.Windows.Forms.TextBox()
        Me.txtList2 = New System.Windows.Forms.TextBox()
        Me.cmdCompare = New System.Windows.Forms.Button()
        Me.cmdClear1 = New System.Windows.Forms.Button()
        Me.cmdClear2 = New System.Windows.Forms.Button()
        Me.cmdRemoveDuplicates = New System.Windows.Forms.Button()
        Me.cmdCSVToList = New System.Windows.Forms.Button()
        Me.cmdListToCSV = New System.Windows.Forms.Button()
        Me.cmdSort = New System.Windows.Forms.Button()
        Me.cmdSwap = New System.Windows.Forms.Button()
        Me.btnTrim1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtList1
        '
        Me.txtList1.Location = New System.Drawing.Point(16, 32)
        Me.txtList1.Multiline = True
        Me.txtList1.Name = "txtList1"
        Me.txtList1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtList1.Size = New System.Drawing.Size(512, 120)
        Me.txtList1.TabIndex = 0
        Me.txtList1.Text = ""
        '
        'txtList2
        '
        Me.txtList2.Location = New System.Drawing.Point(16, 264)
        Me.txtList2.Multiline = True
        Me.txtList2.Name = "txtList2"
        Me.txtList2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtList2.Size = New System.Drawing.Size(512, 152)
        Me.txtList2.TabIndex = 1
        Me.txtList2.Text = ""
        '
        'cmdCompare
        '
        Me.cmdCompare.Location = New System.Drawing.Point(312, 424)
        Me.cmdCompare.Name = "cmdCompare"
        Me.cmdCompare.Size = New System.Drawing.Size(128, 24)
        Me.cmdCompare.TabIndex = 2
        Me.cmdCompare.Text = "Compare"
        '
        'cmdClear1
        '
        Me.cmdClear1.Location = New System.Drawing.Point(16, 160)
        Me.cmdClear1.Name = "cmdClear1"
        Me.cmdClear1.Size = New System.Drawing.Size(72, 24)
        Me.cmdClear1.TabIndex = 3
        Me.cmdClear1.Text = "Clear"
        '
        'cmdClear2
        '
        Me.cmdClear2.Location = New System.Drawing.Point(8, 424)
        Me.cmdClear2.Name = "cmdClear2"
        Me.cmdClear2.Size = New System.Drawing.Size(88, 24)
        Me.cmdClear2.TabIndex = 4
        Me.cmdClear2.Text = "Clear"
        '
        'cmdRemoveDuplicates
        '
        Me.cmdRemoveDuplicates.Location = New System.Drawing.Point(96, 160)
        Me.cmdRemoveDuplicates.Name = "cmdRemoveDuplicates"
        Me.cmdRemoveDuplicates.Size = New System.Drawing.Size(112, 24)
        Me.cmdRemoveDuplicates.TabIndex = 5
        Me.cmdRemoveDuplicates.Text = "Find Unique Values"
        '
        'cmdCSVToList
        '
        Me.cmdCSVToList.Location = New System.Drawing.Point(216, 160)
        Me.cmdCSVToList.Name = "cmdCSVToList"
        Me.cmdCSVToList.Size = New System.Drawing.Size(72, 24)
        Me.cmdCSVToList.TabIndex = 6
        Me.cmdCSVToList.Text = "CSV to List"
        '
        'cmdListToCSV
        '
        Me.cmdListToCSV.Location = New System.Drawing.Point(296, 160)
        Me.cmdListToCSV.Name = "cmdListToCSV"
        Me.cmdListToCSV.Size = New System.Drawing.Size(72, 24)
        Me.cmdListToCSV.TabIndex = 7
        Me.cmdListToCSV.Text = "List to CSV"
        '
        'cmdSort
        '
        Me.cmdSort.Location = New System.Drawing.Point(376, 160)
        Me.cmdSort.Name = "cmdSort"
        Me.cmdSort.Size = New System.Drawing.Size(72, 24)
        Me.cmdSort.TabIndex = 8
        Me.cmdSort.Text = "Sort"
        '
        'cmdSwap
        '
        Me.cmdSwap.Location = New System.Drawing.Point(192, 216)
        Me.cmdSwap.Name = "cmdSwap"
        Me.cmdSwap.Size = New System.Drawing.Size(72, 24)
        Me.cmdSwap.TabIndex = 9
        Me.cmdSwap.Text = "Swap"
        '
        'btnTrim1
        '
        Me.btnTrim1.Location = New System.Drawing.Point(456, 160)
        Me.btnTrim1.Name = "btnTrim1"
        Me.btnTrim1.Size = New System.Drawing.Size(72, 24)
        Me.btnTrim1.TabIndex = 10
        Me.btnTrim1.Text = "Trim"
        '
        'Form_CompareLists
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(568, 462)
        Me.Controls.Add(Me.btnTrim1)
        Me.Controls.Add(Me.cmdSwap)
        Me.Controls.Add(Me.cmdSort)
        Me.Controls.Add(Me.cmdListToCSV)
        Me.Controls.Add(Me.cmdCSVToList)
        Me.Controls.Add(Me.cmdRemoveDuplicates)
        Me.Controls.Add(Me.cmdClear2)
        Me.Controls.Add(Me.cmdClear1)
        Me.Controls.Add(Me.cmdCompare)
        Me.Controls.Add(Me.txtList2)
        Me.Controls.Add(Me.txtList1)
        Me.Name = "Form_CompareLists"
        Me.Text = "Form_Utilities"
        Me.ResumeLayout(False)

    End Sub

End Class
