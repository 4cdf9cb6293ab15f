<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCycleRecord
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblFirmware = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblModel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblTimestamp = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblCycleNum = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblFrequency = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblLeap = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblSetTemp = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lblUserTempMin = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.lblUserTempMax = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.lblCycleStartTemp = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lblCycleEndTemp = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.lblCycleMinTemp = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lblCycleMaxTemp = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lblSetTime = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblRunTime = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblPower = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Firmware:"
        '
        'lblFirmware
        '
        Me.lblFirmware.AutoSize = True
        Me.lblFirmware.Location = New System.Drawing.Point(130, 12)
        Me.lblFirmware.Name = "lblFirmware"
        Me.lblFirmware.TabIndex = 1
        Me.lblFirmware.Text = "..."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Model:"
        '
        'lblModel
        '
        Me.lblModel.AutoSize = True
        Me.lblModel.Location = New System.Drawing.Point(130, 32)
        Me.lblModel.Name = "lblModel"
        Me.lblModel.TabIndex = 3
        Me.lblModel.Text = "..."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Serial No.:"
        '
        'lblSerial
        '
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Location = New System.Drawing.Point(130, 52)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.TabIndex = 5
        Me.lblSerial.Text = "..."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 72)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Date/Time:"
        '
        'lblTimestamp
        '
        Me.lblTimestamp.AutoSize = True
        Me.lblTimestamp.Location = New System.Drawing.Point(130, 72)
        Me.lblTimestamp.Name = "lblTimestamp"
        Me.lblTimestamp.TabIndex = 7
        Me.lblTimestamp.Text = "..."
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 92)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Cycle No.:"
        '
        'lblCycleNum
        '
        Me.lblCycleNum.AutoSize = True
        Me.lblCycleNum.Location = New System.Drawing.Point(130, 92)
        Me.lblCycleNum.Name = "lblCycleNum"
        Me.lblCycleNum.TabIndex = 9
        Me.lblCycleNum.Text = "..."
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Frequency:"
        '
        'lblFrequency
        '
        Me.lblFrequency.AutoSize = True
        Me.lblFrequency.Location = New System.Drawing.Point(130, 112)
        Me.lblFrequency.Name = "lblFrequency"
        Me.lblFrequency.TabIndex = 11
        Me.lblFrequency.Text = "..."
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 132)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Leap:"
        '
        'lblLeap
        '
        Me.lblLeap.AutoSize = True
        Me.lblLeap.Location = New System.Drawing.Point(130, 132)
        Me.lblLeap.Name = "lblLeap"
        Me.lblLeap.TabIndex = 13
        Me.lblLeap.Text = "..."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 152)
        Me.Label8.Name = "Label8"
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Set Temp.:"
        '
        'lblSetTemp
        '
        Me.lblSetTemp.AutoSize = True
        Me.lblSetTemp.Location = New System.Drawing.Point(130, 152)
        Me.lblSetTemp.Name = "lblSetTemp"
        Me.lblSetTemp.TabIndex = 15
        Me.lblSetTemp.Text = "..."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 172)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "User Min. Temp.:"
        '
        'lblUserTempMin
        '
        Me.lblUserTempMin.AutoSize = True
        Me.lblUserTempMin.Location = New System.Drawing.Point(130, 172)
        Me.lblUserTempMin.Name = "lblUserTempMin"
        Me.lblUserTempMin.TabIndex = 17
        Me.lblUserTempMin.Text = "..."
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 192)
        Me.Label10.Name = "Label10"
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "User Max. Temp.:"
        '
        'lblUserTempMax
        '
        Me.lblUserTempMax.AutoSize = True
        Me.lblUserTempMax.Location = New System.Drawing.Point(130, 192)
        Me.lblUserTempMax.Name = "lblUserTempMax"
        Me.lblUserTempMax.TabIndex = 19
        Me.lblUserTempMax.Text = "..."
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 212)
        Me.Label11.Name = "Label11"
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "Start Temp.:"
        '
        'lblCycleStartTemp
        '
        Me.lblCycleStartTemp.AutoSize = True
        Me.lblCycleStartTemp.Location = New System.Drawing.Point(130, 212)
        Me.lblCycleStartTemp.Name = "lblCycleStartTemp"
        Me.lblCycleStartTemp.TabIndex = 21
        Me.lblCycleStartTemp.Text = "..."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 232)
        Me.Label12.Name = "Label12"
        Me.Label12.TabIndex = 22
        Me.Label12.Text = "End Temp.:"
        '
        'lblCycleEndTemp
        '
        Me.lblCycleEndTemp.AutoSize = True
        Me.lblCycleEndTemp.Location = New System.Drawing.Point(130, 232)
        Me.lblCycleEndTemp.Name = "lblCycleEndTemp"
        Me.lblCycleEndTemp.TabIndex = 23
        Me.lblCycleEndTemp.Text = "..."
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 252)
        Me.Label13.Name = "Label13"
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Min. Temp.:"
        '
        'lblCycleMinTemp
        '
        Me.lblCycleMinTemp.AutoSize = True
        Me.lblCycleMinTemp.Location = New System.Drawing.Point(130, 252)
        Me.lblCycleMinTemp.Name = "lblCycleMinTemp"
        Me.lblCycleMinTemp.TabIndex = 25
        Me.lblCycleMinTemp.Text = "..."
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 272)
        Me.Label14.Name = "Label14"
        Me.Label14.TabIndex = 26
        Me.Label14.Text = "Max. Temp.:"
        '
        'lblCycleMaxTemp
        '
        Me.lblCycleMaxTemp.AutoSize = True
        Me.lblCycleMaxTemp.Location = New System.Drawing.Point(130, 272)
        Me.lblCycleMaxTemp.Name = "lblCycleMaxTemp"
        Me.lblCycleMaxTemp.TabIndex = 27
        Me.lblCycleMaxTemp.Text = "..."
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 292)
        Me.Label15.Name = "Label15"
        Me.Label15.TabIndex = 28
        Me.Label15.Text = "Set Time:"
        '
        'lblSetTime
        '
        Me.lblSetTime.AutoSize = True
        Me.lblSetTime.Location = New System.Drawing.Point(130, 292)
        Me.lblSetTime.Name = "lblSetTime"
        Me.lblSetTime.TabIndex = 29
        Me.lblSetTime.Text = "..."
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(12, 312)
        Me.Label16.Name = "Label16"
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "Run Time:"
        '
        'lblRunTime
        '
        Me.lblRunTime.AutoSize = True
        Me.lblRunTime.Location = New System.Drawing.Point(130, 312)
        Me.lblRunTime.Name = "lblRunTime"
        Me.lblRunTime.TabIndex = 31
        Me.lblRunTime.Text = "..."
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(12, 332)
        Me.Label17.Name = "Label17"
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "Power:"
        '
        'lblPower
        '
        Me.lblPower.AutoSize = True
        Me.lblPower.Location = New System.Drawing.Point(130, 332)
        Me.lblPower.Name = "lblPower"
        Me.lblPower.TabIndex = 33
        Me.lblPower.Text = "..."
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(12, 352)
        Me.Label18.Name = "Label18"
        Me.Label18.TabIndex = 34
        Me.Label18.Text = "Status:"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(130, 352)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.TabIndex = 35
        Me.lblStatus.Text = "..."
        '
        'frmCycleRecord
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(300, 382)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblFirmware)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblModel)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblTimestamp)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblCycleNum)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblFrequency)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblLeap)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblSetTemp)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lblUserTempMin)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lblUserTempMax)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblCycleStartTemp)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lblCycleEndTemp)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.lblCycleMinTemp)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.lblCycleMaxTemp)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.lblSetTime)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.lblRunTime)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.lblPower)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.lblStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmCycleRecord"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cycle Record"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblFirmware As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblModel As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblTimestamp As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblCycleNum As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblFrequency As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblLeap As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblSetTemp As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblUserTempMin As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblUserTempMax As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblCycleStartTemp As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblCycleEndTemp As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents lblCycleMinTemp As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents lblCycleMaxTemp As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents lblSetTime As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblRunTime As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblPower As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
