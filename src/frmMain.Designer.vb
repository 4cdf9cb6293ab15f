<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.serialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.liveDataGrid = New System.Windows.Forms.DataGridView()
        Me.formLogo = New System.Windows.Forms.PictureBox()
        Me.btnLivePrint = New System.Windows.Forms.Button()
        Me.statusBar = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreview = New System.Windows.Forms.PrintPreviewDialog()
        Me.PrintDialog = New System.Windows.Forms.PrintDialog()
        Me.printLogo = New System.Windows.Forms.PictureBox()
        Me.btnOpenFile = New System.Windows.Forms.Button()
        Me.lblFileName = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabLiveData = New System.Windows.Forms.TabPage()
        Me.tabArchivedData = New System.Windows.Forms.TabPage()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.toDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.fromDatePicker = New System.Windows.Forms.DateTimePicker()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.btnArchivePrint = New System.Windows.Forms.Button()
        Me.archiveDataGrid = New System.Windows.Forms.DataGridView()
        Me.tabFirmware = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblDongle = New System.Windows.Forms.Label()
        CType(Me.liveDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.formLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.statusBar.SuspendLayout()
        CType(Me.printLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControl.SuspendLayout()
        Me.tabLiveData.SuspendLayout()
        Me.tabArchivedData.SuspendLayout()
        CType(Me.archiveDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabFirmware.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'serialPort
        '
        Me.serialPort.BaudRate = 115200
        '
        'liveDataGrid
        '
        Me.liveDataGrid.AllowUserToAddRows = False
        Me.liveDataGrid.AllowUserToDeleteRows = False
        Me.liveDataGrid.AllowUserToResizeColumns = False
        Me.liveDataGrid.AllowUserToResizeRows = False
        Me.liveDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.liveDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.liveDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.liveDataGrid.Cursor = System.Windows.Forms.Cursors.Hand
        Me.liveDataGrid.GridColor = System.Drawing.SystemColors.Control
        Me.liveDataGrid.Location = New System.Drawing.Point(4, 5)
        Me.liveDataGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.liveDataGrid.MultiSelect = False
        Me.liveDataGrid.Name = "liveDataGrid"
        Me.liveDataGrid.ReadOnly = True
        Me.liveDataGrid.RowHeadersVisible = False
        Me.liveDataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.liveDataGrid.RowTemplate.Height = 24
        Me.liveDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.liveDataGrid.Size = New System.Drawing.Size(525, 271)
        Me.liveDataGrid.TabIndex = 5
        Me.liveDataGrid.TabStop = False
        '
        'formLogo
        '
        Me.formLogo.Image = CType(resources.GetObject("formLogo.Image"), System.Drawing.Image)
        Me.formLogo.Location = New System.Drawing.Point(362, 16)
        Me.formLogo.Margin = New System.Windows.Forms.Padding(2)
        Me.formLogo.Name = "formLogo"
        Me.formLogo.Size = New System.Drawing.Size(188, 73)
        Me.formLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.formLogo.TabIndex = 6
        Me.formLogo.TabStop = False
        '
        'btnLivePrint
        '
        Me.btnLivePrint.Enabled = False
        Me.btnLivePrint.Location = New System.Drawing.Point(424, 286)
        Me.btnLivePrint.Margin = New System.Windows.Forms.Padding(2)
        Me.btnLivePrint.Name = "btnLivePrint"
        Me.btnLivePrint.Size = New System.Drawing.Size(105, 24)
        Me.btnLivePrint.TabIndex = 7
        Me.btnLivePrint.Text = "Print Record"
        Me.btnLivePrint.UseVisualStyleBackColor = True
        '
        'statusBar
        '
        Me.statusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.statusBar.Location = New System.Drawing.Point(0, 455)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Padding = New System.Windows.Forms.Padding(1, 0, 10, 0)
        Me.statusBar.Size = New System.Drawing.Size(558, 22)
        Me.statusBar.TabIndex = 8
        Me.statusBar.Text = "statusBar"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'PrintPreview
        '
        Me.PrintPreview.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreview.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreview.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreview.Enabled = True
        Me.PrintPreview.Icon = CType(resources.GetObject("PrintPreview.Icon"), System.Drawing.Icon)
        Me.PrintPreview.Name = "PrintPreviewDialog1"
        Me.PrintPreview.Visible = False
        '
        'PrintDialog
        '
        Me.PrintDialog.UseEXDialog = True
        '
        'printLogo
        '
        Me.printLogo.Image = CType(resources.GetObject("printLogo.Image"), System.Drawing.Image)
        Me.printLogo.Location = New System.Drawing.Point(277, 16)
        Me.printLogo.Margin = New System.Windows.Forms.Padding(2)
        Me.printLogo.Name = "printLogo"
        Me.printLogo.Size = New System.Drawing.Size(80, 73)
        Me.printLogo.TabIndex = 9
        Me.printLogo.TabStop = False
        Me.printLogo.Visible = False
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Location = New System.Drawing.Point(386, 75)
        Me.btnOpenFile.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(105, 24)
        Me.btnOpenFile.TabIndex = 11
        Me.btnOpenFile.Text = "Load File"
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'lblFileName
        '
        Me.lblFileName.AutoSize = True
        Me.lblFileName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(154, Byte), Integer))
        Me.lblFileName.Location = New System.Drawing.Point(90, 28)
        Me.lblFileName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(16, 13)
        Me.lblFileName.TabIndex = 15
        Me.lblFileName.Text = "..."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Filename:"
        '
        'tabControl
        '
        Me.tabControl.Controls.Add(Me.tabLiveData)
        Me.tabControl.Controls.Add(Me.tabArchivedData)
        Me.tabControl.Controls.Add(Me.tabFirmware)
        Me.tabControl.Location = New System.Drawing.Point(9, 88)
        Me.tabControl.Margin = New System.Windows.Forms.Padding(2)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(540, 344)
        Me.tabControl.TabIndex = 18
        '
        'tabLiveData
        '
        Me.tabLiveData.Controls.Add(Me.liveDataGrid)
        Me.tabLiveData.Controls.Add(Me.btnLivePrint)
        Me.tabLiveData.Location = New System.Drawing.Point(4, 22)
        Me.tabLiveData.Margin = New System.Windows.Forms.Padding(2)
        Me.tabLiveData.Name = "tabLiveData"
        Me.tabLiveData.Padding = New System.Windows.Forms.Padding(2)
        Me.tabLiveData.Size = New System.Drawing.Size(532, 318)
        Me.tabLiveData.TabIndex = 0
        Me.tabLiveData.Text = "Live Cycle Data"
        Me.tabLiveData.UseVisualStyleBackColor = True
        '
        'tabArchivedData
        '
        Me.tabArchivedData.Controls.Add(Me.Label6)
        Me.tabArchivedData.Controls.Add(Me.toDatePicker)
        Me.tabArchivedData.Controls.Add(Me.Label4)
        Me.tabArchivedData.Controls.Add(Me.fromDatePicker)
        Me.tabArchivedData.Controls.Add(Me.btnGo)
        Me.tabArchivedData.Controls.Add(Me.btnArchivePrint)
        Me.tabArchivedData.Controls.Add(Me.archiveDataGrid)
        Me.tabArchivedData.Location = New System.Drawing.Point(4, 22)
        Me.tabArchivedData.Margin = New System.Windows.Forms.Padding(2)
        Me.tabArchivedData.Name = "tabArchivedData"
        Me.tabArchivedData.Size = New System.Drawing.Size(532, 318)
        Me.tabArchivedData.TabIndex = 2
        Me.tabArchivedData.Text = "Archived Cycle Data"
        Me.tabArchivedData.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(254, 18)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "TO"
        '
        'toDatePicker
        '
        Me.toDatePicker.Location = New System.Drawing.Point(280, 16)
        Me.toDatePicker.Margin = New System.Windows.Forms.Padding(2)
        Me.toDatePicker.MaxDate = New Date(2100, 1, 1, 0, 0, 0, 0)
        Me.toDatePicker.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.toDatePicker.Name = "toDatePicker"
        Me.toDatePicker.Size = New System.Drawing.Size(136, 20)
        Me.toDatePicker.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 18)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Show records FROM"
        '
        'fromDatePicker
        '
        Me.fromDatePicker.Location = New System.Drawing.Point(115, 16)
        Me.fromDatePicker.Margin = New System.Windows.Forms.Padding(2)
        Me.fromDatePicker.MaxDate = New Date(2100, 1, 1, 0, 0, 0, 0)
        Me.fromDatePicker.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.fromDatePicker.Name = "fromDatePicker"
        Me.fromDatePicker.Size = New System.Drawing.Size(136, 20)
        Me.fromDatePicker.TabIndex = 3
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(424, 12)
        Me.btnGo.Margin = New System.Windows.Forms.Padding(2)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(105, 24)
        Me.btnGo.TabIndex = 2
        Me.btnGo.Text = "GO"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'btnArchivePrint
        '
        Me.btnArchivePrint.Enabled = False
        Me.btnArchivePrint.Location = New System.Drawing.Point(424, 286)
        Me.btnArchivePrint.Margin = New System.Windows.Forms.Padding(2)
        Me.btnArchivePrint.Name = "btnArchivePrint"
        Me.btnArchivePrint.Size = New System.Drawing.Size(105, 24)
        Me.btnArchivePrint.TabIndex = 1
        Me.btnArchivePrint.Text = "Print Record"
        Me.btnArchivePrint.UseVisualStyleBackColor = True
        '
        'archiveDataGrid
        '
        Me.archiveDataGrid.AllowUserToAddRows = False
        Me.archiveDataGrid.AllowUserToDeleteRows = False
        Me.archiveDataGrid.AllowUserToResizeColumns = False
        Me.archiveDataGrid.AllowUserToResizeRows = False
        Me.archiveDataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.archiveDataGrid.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.archiveDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.archiveDataGrid.Cursor = System.Windows.Forms.Cursors.Hand
        Me.archiveDataGrid.Location = New System.Drawing.Point(4, 49)
        Me.archiveDataGrid.Margin = New System.Windows.Forms.Padding(2)
        Me.archiveDataGrid.MultiSelect = False
        Me.archiveDataGrid.Name = "archiveDataGrid"
        Me.archiveDataGrid.ReadOnly = True
        Me.archiveDataGrid.RowHeadersVisible = False
        Me.archiveDataGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.archiveDataGrid.RowTemplate.Height = 24
        Me.archiveDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.archiveDataGrid.Size = New System.Drawing.Size(525, 228)
        Me.archiveDataGrid.TabIndex = 0
        '
        'tabFirmware
        '
        Me.tabFirmware.Controls.Add(Me.GroupBox1)
        Me.tabFirmware.Location = New System.Drawing.Point(4, 22)
        Me.tabFirmware.Margin = New System.Windows.Forms.Padding(2)
        Me.tabFirmware.Name = "tabFirmware"
        Me.tabFirmware.Padding = New System.Windows.Forms.Padding(2)
        Me.tabFirmware.Size = New System.Drawing.Size(532, 318)
        Me.tabFirmware.TabIndex = 1
        Me.tabFirmware.Text = "Firmware Update"
        Me.tabFirmware.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblDate)
        Me.GroupBox1.Controls.Add(Me.lblVersion)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btnOpenFile)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lblFileName)
        Me.GroupBox1.Location = New System.Drawing.Point(13, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(506, 115)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Update File"
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(154, Byte), Integer))
        Me.lblDate.Location = New System.Drawing.Point(90, 85)
        Me.lblDate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(16, 13)
        Me.lblDate.TabIndex = 21
        Me.lblDate.Text = "..."
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(161, Byte), Integer), CType(CType(154, Byte), Integer))
        Me.lblVersion.Location = New System.Drawing.Point(90, 56)
        Me.lblVersion.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(16, 13)
        Me.lblVersion.TabIndex = 20
        Me.lblVersion.Text = "..."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 85)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Build Date:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(26, 56)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Version:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 438)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 13)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Dongle:"
        '
        'lblDongle
        '
        Me.lblDongle.AutoSize = True
        Me.lblDongle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.lblDongle.Location = New System.Drawing.Point(55, 438)
        Me.lblDongle.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDongle.Name = "lblDongle"
        Me.lblDongle.Size = New System.Drawing.Size(92, 13)
        Me.lblDongle.TabIndex = 20
        Me.lblDongle.Text = "DISCONNECTED"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(558, 477)
        Me.Controls.Add(Me.lblDongle)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.printLogo)
        Me.Controls.Add(Me.statusBar)
        Me.Controls.Add(Me.formLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TalroRio"
        CType(Me.liveDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.formLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.statusBar.ResumeLayout(False)
        Me.statusBar.PerformLayout()
        CType(Me.printLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControl.ResumeLayout(False)
        Me.tabLiveData.ResumeLayout(False)
        Me.tabArchivedData.ResumeLayout(False)
        Me.tabArchivedData.PerformLayout()
        CType(Me.archiveDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabFirmware.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents serialPort As System.IO.Ports.SerialPort
    Friend WithEvents liveDataGrid As System.Windows.Forms.DataGridView
    Friend WithEvents formLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnLivePrint As System.Windows.Forms.Button
    Friend WithEvents statusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents printLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabLiveData As System.Windows.Forms.TabPage
    Friend WithEvents tabFirmware As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblDongle As System.Windows.Forms.Label
    Friend WithEvents tabArchivedData As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents toDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents fromDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents btnArchivePrint As System.Windows.Forms.Button
    Friend WithEvents archiveDataGrid As System.Windows.Forms.DataGridView

End Class
