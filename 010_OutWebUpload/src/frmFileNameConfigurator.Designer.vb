<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFileNameConfigurator
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFileNameConfigurator))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnTimeHelp = New System.Windows.Forms.Button
        Me.btnDateHelp = New System.Windows.Forms.Button
        Me.cmbConfigurations = New System.Windows.Forms.ComboBox
        Me.lblIpAddressValue = New System.Windows.Forms.Label
        Me.lblComputerNameValue = New System.Windows.Forms.Label
        Me.lblImageIndexValue = New System.Windows.Forms.Label
        Me.lblTimeValue = New System.Windows.Forms.Label
        Me.lblDateValue = New System.Windows.Forms.Label
        Me.lblIpAddress = New System.Windows.Forms.Label
        Me.lblComputerName = New System.Windows.Forms.Label
        Me.txtMax = New System.Windows.Forms.TextBox
        Me.lblTo = New System.Windows.Forms.Label
        Me.txtMin = New System.Windows.Forms.TextBox
        Me.lblImageIndex = New System.Windows.Forms.Label
        Me.lblTime = New System.Windows.Forms.Label
        Me.lblDate = New System.Windows.Forms.Label
        Me.txtMultiFiles = New System.Windows.Forms.TextBox
        Me.txtSingleFile = New System.Windows.Forms.TextBox
        Me.rbMultiFiles = New System.Windows.Forms.RadioButton
        Me.rbSingleFile = New System.Windows.Forms.RadioButton
        Me.gbFileName = New System.Windows.Forms.GroupBox
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.TimerRefreshTime = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.gbFileName.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnTimeHelp)
        Me.GroupBox1.Controls.Add(Me.btnDateHelp)
        Me.GroupBox1.Controls.Add(Me.cmbConfigurations)
        Me.GroupBox1.Controls.Add(Me.lblIpAddressValue)
        Me.GroupBox1.Controls.Add(Me.lblComputerNameValue)
        Me.GroupBox1.Controls.Add(Me.lblImageIndexValue)
        Me.GroupBox1.Controls.Add(Me.lblTimeValue)
        Me.GroupBox1.Controls.Add(Me.lblDateValue)
        Me.GroupBox1.Controls.Add(Me.lblIpAddress)
        Me.GroupBox1.Controls.Add(Me.lblComputerName)
        Me.GroupBox1.Controls.Add(Me.txtMax)
        Me.GroupBox1.Controls.Add(Me.lblTo)
        Me.GroupBox1.Controls.Add(Me.txtMin)
        Me.GroupBox1.Controls.Add(Me.lblImageIndex)
        Me.GroupBox1.Controls.Add(Me.lblTime)
        Me.GroupBox1.Controls.Add(Me.lblDate)
        Me.GroupBox1.Controls.Add(Me.txtMultiFiles)
        Me.GroupBox1.Controls.Add(Me.txtSingleFile)
        Me.GroupBox1.Controls.Add(Me.rbMultiFiles)
        Me.GroupBox1.Controls.Add(Me.rbSingleFile)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(458, 186)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Filename"
        '
        'btnTimeHelp
        '
        Me.btnTimeHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnTimeHelp.Location = New System.Drawing.Point(46, 77)
        Me.btnTimeHelp.Name = "btnTimeHelp"
        Me.btnTimeHelp.Size = New System.Drawing.Size(81, 19)
        Me.btnTimeHelp.TabIndex = 17
        Me.btnTimeHelp.Text = "Time help"
        Me.btnTimeHelp.UseVisualStyleBackColor = True
        '
        'btnDateHelp
        '
        Me.btnDateHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDateHelp.Location = New System.Drawing.Point(46, 59)
        Me.btnDateHelp.Name = "btnDateHelp"
        Me.btnDateHelp.Size = New System.Drawing.Size(81, 19)
        Me.btnDateHelp.TabIndex = 16
        Me.btnDateHelp.Text = "Date help"
        Me.btnDateHelp.UseVisualStyleBackColor = True
        '
        'cmbConfigurations
        '
        Me.cmbConfigurations.FormattingEnabled = True
        Me.cmbConfigurations.Items.AddRange(New Object() {"default (Cameraindex + date + computername)", "website collection (Cameraindex + computername)", "History (date + time + computername)", "multicollagewebsite (computername + ip + date + time)"})
        Me.cmbConfigurations.Location = New System.Drawing.Point(371, 40)
        Me.cmbConfigurations.Name = "cmbConfigurations"
        Me.cmbConfigurations.Size = New System.Drawing.Size(76, 21)
        Me.cmbConfigurations.TabIndex = 15
        '
        'lblIpAddressValue
        '
        Me.lblIpAddressValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIpAddressValue.Location = New System.Drawing.Point(317, 136)
        Me.lblIpAddressValue.Name = "lblIpAddressValue"
        Me.lblIpAddressValue.Size = New System.Drawing.Size(130, 18)
        Me.lblIpAddressValue.TabIndex = 14
        Me.lblIpAddressValue.Text = "-"
        Me.lblIpAddressValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblComputerNameValue
        '
        Me.lblComputerNameValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComputerNameValue.Location = New System.Drawing.Point(317, 118)
        Me.lblComputerNameValue.Name = "lblComputerNameValue"
        Me.lblComputerNameValue.Size = New System.Drawing.Size(130, 18)
        Me.lblComputerNameValue.TabIndex = 14
        Me.lblComputerNameValue.Text = "-"
        Me.lblComputerNameValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblImageIndexValue
        '
        Me.lblImageIndexValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImageIndexValue.Location = New System.Drawing.Point(317, 101)
        Me.lblImageIndexValue.Name = "lblImageIndexValue"
        Me.lblImageIndexValue.Size = New System.Drawing.Size(130, 18)
        Me.lblImageIndexValue.TabIndex = 14
        Me.lblImageIndexValue.Text = "-"
        Me.lblImageIndexValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblTimeValue
        '
        Me.lblTimeValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTimeValue.Location = New System.Drawing.Point(317, 82)
        Me.lblTimeValue.Name = "lblTimeValue"
        Me.lblTimeValue.Size = New System.Drawing.Size(130, 18)
        Me.lblTimeValue.TabIndex = 14
        Me.lblTimeValue.Text = "-"
        Me.lblTimeValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDateValue
        '
        Me.lblDateValue.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateValue.Location = New System.Drawing.Point(317, 64)
        Me.lblDateValue.Name = "lblDateValue"
        Me.lblDateValue.Size = New System.Drawing.Size(130, 18)
        Me.lblDateValue.TabIndex = 13
        Me.lblDateValue.Text = "-"
        Me.lblDateValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblIpAddress
        '
        Me.lblIpAddress.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIpAddress.Location = New System.Drawing.Point(135, 136)
        Me.lblIpAddress.Name = "lblIpAddress"
        Me.lblIpAddress.Size = New System.Drawing.Size(158, 18)
        Me.lblIpAddress.TabIndex = 12
        Me.lblIpAddress.Text = "5) Ip adress"
        '
        'lblComputerName
        '
        Me.lblComputerName.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComputerName.Location = New System.Drawing.Point(135, 118)
        Me.lblComputerName.Name = "lblComputerName"
        Me.lblComputerName.Size = New System.Drawing.Size(158, 18)
        Me.lblComputerName.TabIndex = 11
        Me.lblComputerName.Text = "4) Computer name"
        '
        'txtMax
        '
        Me.txtMax.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMax.Location = New System.Drawing.Point(91, 99)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(36, 20)
        Me.txtMax.TabIndex = 9
        Me.txtMax.Text = "999"
        Me.txtMax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTo
        '
        Me.lblTo.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTo.Location = New System.Drawing.Point(80, 100)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(15, 18)
        Me.lblTo.TabIndex = 10
        Me.lblTo.Text = "-"
        '
        'txtMin
        '
        Me.txtMin.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMin.Location = New System.Drawing.Point(46, 98)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(36, 20)
        Me.txtMin.TabIndex = 8
        Me.txtMin.Text = "1"
        Me.txtMin.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblImageIndex
        '
        Me.lblImageIndex.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImageIndex.Location = New System.Drawing.Point(135, 100)
        Me.lblImageIndex.Name = "lblImageIndex"
        Me.lblImageIndex.Size = New System.Drawing.Size(158, 18)
        Me.lblImageIndex.TabIndex = 7
        Me.lblImageIndex.Text = "3) Image index"
        '
        'lblTime
        '
        Me.lblTime.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTime.Location = New System.Drawing.Point(135, 82)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(158, 18)
        Me.lblTime.TabIndex = 6
        Me.lblTime.Text = "2) Time"
        '
        'lblDate
        '
        Me.lblDate.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.Location = New System.Drawing.Point(135, 64)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(158, 18)
        Me.lblDate.TabIndex = 5
        Me.lblDate.Text = "1) Date"
        '
        'txtMultiFiles
        '
        Me.txtMultiFiles.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMultiFiles.Location = New System.Drawing.Point(138, 41)
        Me.txtMultiFiles.Name = "txtMultiFiles"
        Me.txtMultiFiles.Size = New System.Drawing.Size(227, 20)
        Me.txtMultiFiles.TabIndex = 4
        Me.txtMultiFiles.Text = "cam_{3:000}_{1:dd-MM-yyyy}_{2:HH-mm-ss}({4:}).jpg"
        '
        'txtSingleFile
        '
        Me.txtSingleFile.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSingleFile.Location = New System.Drawing.Point(138, 18)
        Me.txtSingleFile.Name = "txtSingleFile"
        Me.txtSingleFile.Size = New System.Drawing.Size(309, 20)
        Me.txtSingleFile.TabIndex = 3
        Me.txtSingleFile.Text = "TB-WebCam_Net_live-{4:}"
        '
        'rbMultiFiles
        '
        Me.rbMultiFiles.AutoSize = True
        Me.rbMultiFiles.Location = New System.Drawing.Point(12, 42)
        Me.rbMultiFiles.Name = "rbMultiFiles"
        Me.rbMultiFiles.Size = New System.Drawing.Size(94, 17)
        Me.rbMultiFiles.TabIndex = 2
        Me.rbMultiFiles.Text = "Multi filenames"
        Me.rbMultiFiles.UseVisualStyleBackColor = True
        '
        'rbSingleFile
        '
        Me.rbSingleFile.AutoSize = True
        Me.rbSingleFile.Location = New System.Drawing.Point(12, 19)
        Me.rbSingleFile.Name = "rbSingleFile"
        Me.rbSingleFile.Size = New System.Drawing.Size(70, 17)
        Me.rbSingleFile.TabIndex = 1
        Me.rbSingleFile.Text = "Single file"
        Me.rbSingleFile.UseVisualStyleBackColor = True
        '
        'gbFileName
        '
        Me.gbFileName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbFileName.Controls.Add(Me.txtFileName)
        Me.gbFileName.Location = New System.Drawing.Point(0, 192)
        Me.gbFileName.Name = "gbFileName"
        Me.gbFileName.Size = New System.Drawing.Size(458, 42)
        Me.gbFileName.TabIndex = 11
        Me.gbFileName.TabStop = False
        Me.gbFileName.Text = "Filename"
        '
        'txtFileName
        '
        Me.txtFileName.BackColor = System.Drawing.SystemColors.Control
        Me.txtFileName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtFileName.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFileName.Location = New System.Drawing.Point(12, 19)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(440, 13)
        Me.txtFileName.TabIndex = 4
        Me.txtFileName.Text = "TB-WebCam_Net_webUpload.jpg"
        '
        'TimerRefreshTime
        '
        Me.TimerRefreshTime.Interval = 1000
        '
        'frmFileNameConfigurator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(459, 236)
        Me.Controls.Add(Me.gbFileName)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFileNameConfigurator"
        Me.Text = "frmFileNameConfigurator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gbFileName.ResumeLayout(False)
        Me.gbFileName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbSingleFile As System.Windows.Forms.RadioButton
    Friend WithEvents txtMultiFiles As System.Windows.Forms.TextBox
    Friend WithEvents txtSingleFile As System.Windows.Forms.TextBox
    Friend WithEvents rbMultiFiles As System.Windows.Forms.RadioButton
    Friend WithEvents lblImageIndex As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents gbFileName As System.Windows.Forms.GroupBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblIpAddress As System.Windows.Forms.Label
    Friend WithEvents lblComputerName As System.Windows.Forms.Label
    Friend WithEvents lblIpAddressValue As System.Windows.Forms.Label
    Friend WithEvents lblComputerNameValue As System.Windows.Forms.Label
    Friend WithEvents lblImageIndexValue As System.Windows.Forms.Label
    Friend WithEvents lblTimeValue As System.Windows.Forms.Label
    Friend WithEvents lblDateValue As System.Windows.Forms.Label
    Friend WithEvents TimerRefreshTime As System.Windows.Forms.Timer
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents cmbConfigurations As System.Windows.Forms.ComboBox
    Friend WithEvents btnTimeHelp As System.Windows.Forms.Button
    Friend WithEvents btnDateHelp As System.Windows.Forms.Button
End Class
