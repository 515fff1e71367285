<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTestBildFormat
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTestBildFormat))
        Me.trackBarWidth = New System.Windows.Forms.TrackBar()
        Me.trackBarHeight = New System.Windows.Forms.TrackBar()
        Me.lblX = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.gpFormat = New System.Windows.Forms.GroupBox()
        Me.txtHeight = New System.Windows.Forms.TextBox()
        Me.txtWidth = New System.Windows.Forms.TextBox()
        Me.gbFramerate = New System.Windows.Forms.GroupBox()
        Me.txtFps = New System.Windows.Forms.TextBox()
        Me.txtFpsTime = New System.Windows.Forms.TextBox()
        Me.trackBarFps = New System.Windows.Forms.TrackBar()
        Me.trackBarFpsTime = New System.Windows.Forms.TrackBar()
        Me.lblFps = New System.Windows.Forms.Label()
        Me.lblFpsTime = New System.Windows.Forms.Label()
        Me.gbOptions = New System.Windows.Forms.GroupBox()
        Me.chkMemoryOption = New System.Windows.Forms.CheckBox()
        Me.gbBpp = New System.Windows.Forms.GroupBox()
        Me.rb32Bpp = New System.Windows.Forms.RadioButton()
        Me.rb24Bpp = New System.Windows.Forms.RadioButton()
        CType(Me.trackBarWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackBarHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gpFormat.SuspendLayout()
        Me.gbFramerate.SuspendLayout()
        CType(Me.trackBarFps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trackBarFpsTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOptions.SuspendLayout()
        Me.gbBpp.SuspendLayout()
        Me.SuspendLayout()
        '
        'trackBarWidth
        '
        Me.trackBarWidth.AutoSize = False
        Me.trackBarWidth.Location = New System.Drawing.Point(61, 27)
        Me.trackBarWidth.Maximum = 10000
        Me.trackBarWidth.Minimum = 100
        Me.trackBarWidth.Name = "trackBarWidth"
        Me.trackBarWidth.Size = New System.Drawing.Size(154, 15)
        Me.trackBarWidth.TabIndex = 0
        Me.trackBarWidth.TickFrequency = 1000
        Me.trackBarWidth.Value = 100
        '
        'trackBarHeight
        '
        Me.trackBarHeight.AutoSize = False
        Me.trackBarHeight.Location = New System.Drawing.Point(61, 48)
        Me.trackBarHeight.Maximum = 10000
        Me.trackBarHeight.Minimum = 100
        Me.trackBarHeight.Name = "trackBarHeight"
        Me.trackBarHeight.Size = New System.Drawing.Size(154, 15)
        Me.trackBarHeight.TabIndex = 1
        Me.trackBarHeight.TickFrequency = 1000
        Me.trackBarHeight.Value = 100
        '
        'lblX
        '
        Me.lblX.AutoSize = True
        Me.lblX.Location = New System.Drawing.Point(11, 27)
        Me.lblX.Name = "lblX"
        Me.lblX.Size = New System.Drawing.Size(35, 13)
        Me.lblX.TabIndex = 2
        Me.lblX.Text = "Width"
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(11, 48)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblHeight.TabIndex = 3
        Me.lblHeight.Text = "Height"
        '
        'gpFormat
        '
        Me.gpFormat.Controls.Add(Me.txtHeight)
        Me.gpFormat.Controls.Add(Me.txtWidth)
        Me.gpFormat.Controls.Add(Me.trackBarHeight)
        Me.gpFormat.Controls.Add(Me.lblHeight)
        Me.gpFormat.Controls.Add(Me.trackBarWidth)
        Me.gpFormat.Controls.Add(Me.lblX)
        Me.gpFormat.Location = New System.Drawing.Point(12, 12)
        Me.gpFormat.Name = "gpFormat"
        Me.gpFormat.Size = New System.Drawing.Size(286, 79)
        Me.gpFormat.TabIndex = 4
        Me.gpFormat.TabStop = False
        Me.gpFormat.Text = "Format"
        '
        'txtHeight
        '
        Me.txtHeight.BackColor = System.Drawing.SystemColors.Control
        Me.txtHeight.Location = New System.Drawing.Point(221, 45)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(50, 20)
        Me.txtHeight.TabIndex = 5
        Me.txtHeight.Text = "0"
        Me.txtHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtWidth
        '
        Me.txtWidth.BackColor = System.Drawing.SystemColors.Control
        Me.txtWidth.Location = New System.Drawing.Point(221, 24)
        Me.txtWidth.Name = "txtWidth"
        Me.txtWidth.Size = New System.Drawing.Size(50, 20)
        Me.txtWidth.TabIndex = 4
        Me.txtWidth.Text = "0"
        Me.txtWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'gbFramerate
        '
        Me.gbFramerate.Controls.Add(Me.txtFps)
        Me.gbFramerate.Controls.Add(Me.txtFpsTime)
        Me.gbFramerate.Controls.Add(Me.trackBarFps)
        Me.gbFramerate.Controls.Add(Me.trackBarFpsTime)
        Me.gbFramerate.Controls.Add(Me.lblFps)
        Me.gbFramerate.Controls.Add(Me.lblFpsTime)
        Me.gbFramerate.Location = New System.Drawing.Point(12, 143)
        Me.gbFramerate.Name = "gbFramerate"
        Me.gbFramerate.Size = New System.Drawing.Size(286, 78)
        Me.gbFramerate.TabIndex = 6
        Me.gbFramerate.TabStop = False
        Me.gbFramerate.Text = "Framerate"
        '
        'txtFps
        '
        Me.txtFps.BackColor = System.Drawing.SystemColors.Control
        Me.txtFps.Location = New System.Drawing.Point(221, 37)
        Me.txtFps.Name = "txtFps"
        Me.txtFps.Size = New System.Drawing.Size(50, 20)
        Me.txtFps.TabIndex = 7
        Me.txtFps.Text = "0"
        Me.txtFps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtFpsTime
        '
        Me.txtFpsTime.BackColor = System.Drawing.SystemColors.Control
        Me.txtFpsTime.Location = New System.Drawing.Point(221, 16)
        Me.txtFpsTime.Name = "txtFpsTime"
        Me.txtFpsTime.Size = New System.Drawing.Size(50, 20)
        Me.txtFpsTime.TabIndex = 7
        Me.txtFpsTime.Text = "0"
        Me.txtFpsTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'trackBarFps
        '
        Me.trackBarFps.AutoSize = False
        Me.trackBarFps.Location = New System.Drawing.Point(61, 40)
        Me.trackBarFps.Maximum = 100
        Me.trackBarFps.Name = "trackBarFps"
        Me.trackBarFps.Size = New System.Drawing.Size(154, 15)
        Me.trackBarFps.TabIndex = 5
        Me.trackBarFps.TickFrequency = 10
        Me.trackBarFps.Value = 1
        '
        'trackBarFpsTime
        '
        Me.trackBarFpsTime.AutoSize = False
        Me.trackBarFpsTime.LargeChange = 100
        Me.trackBarFpsTime.Location = New System.Drawing.Point(61, 19)
        Me.trackBarFpsTime.Maximum = 5000
        Me.trackBarFpsTime.Minimum = 1
        Me.trackBarFpsTime.Name = "trackBarFpsTime"
        Me.trackBarFpsTime.Size = New System.Drawing.Size(154, 15)
        Me.trackBarFpsTime.TabIndex = 5
        Me.trackBarFpsTime.TickFrequency = 200
        Me.trackBarFpsTime.Value = 100
        '
        'lblFps
        '
        Me.lblFps.AutoSize = True
        Me.lblFps.Location = New System.Drawing.Point(11, 40)
        Me.lblFps.Name = "lblFps"
        Me.lblFps.Size = New System.Drawing.Size(27, 13)
        Me.lblFps.TabIndex = 6
        Me.lblFps.Text = "FPS"
        '
        'lblFpsTime
        '
        Me.lblFpsTime.AutoSize = True
        Me.lblFpsTime.Location = New System.Drawing.Point(11, 19)
        Me.lblFpsTime.Name = "lblFpsTime"
        Me.lblFpsTime.Size = New System.Drawing.Size(30, 13)
        Me.lblFpsTime.TabIndex = 6
        Me.lblFpsTime.Text = "Time"
        '
        'gbOptions
        '
        Me.gbOptions.Controls.Add(Me.chkMemoryOption)
        Me.gbOptions.Location = New System.Drawing.Point(12, 227)
        Me.gbOptions.Name = "gbOptions"
        Me.gbOptions.Size = New System.Drawing.Size(286, 59)
        Me.gbOptions.TabIndex = 7
        Me.gbOptions.TabStop = False
        Me.gbOptions.Text = "Options"
        '
        'chkMemoryOption
        '
        Me.chkMemoryOption.AutoSize = True
        Me.chkMemoryOption.Location = New System.Drawing.Point(14, 19)
        Me.chkMemoryOption.Name = "chkMemoryOption"
        Me.chkMemoryOption.Size = New System.Drawing.Size(246, 17)
        Me.chkMemoryOption.TabIndex = 0
        Me.chkMemoryOption.Text = "Create new memory for every calculated image"
        Me.chkMemoryOption.UseVisualStyleBackColor = True
        '
        'gbBpp
        '
        Me.gbBpp.Controls.Add(Me.rb32Bpp)
        Me.gbBpp.Controls.Add(Me.rb24Bpp)
        Me.gbBpp.Location = New System.Drawing.Point(12, 99)
        Me.gbBpp.Name = "gbBpp"
        Me.gbBpp.Size = New System.Drawing.Size(285, 38)
        Me.gbBpp.TabIndex = 8
        Me.gbBpp.TabStop = False
        Me.gbBpp.Text = "BitsPerPixel"
        '
        'rb32Bpp
        '
        Me.rb32Bpp.AutoSize = True
        Me.rb32Bpp.Location = New System.Drawing.Point(117, 13)
        Me.rb32Bpp.Name = "rb32Bpp"
        Me.rb32Bpp.Size = New System.Drawing.Size(37, 17)
        Me.rb32Bpp.TabIndex = 1
        Me.rb32Bpp.Text = "32"
        Me.rb32Bpp.UseVisualStyleBackColor = True
        '
        'rb24Bpp
        '
        Me.rb24Bpp.AutoSize = True
        Me.rb24Bpp.Checked = True
        Me.rb24Bpp.Location = New System.Drawing.Point(61, 13)
        Me.rb24Bpp.Name = "rb24Bpp"
        Me.rb24Bpp.Size = New System.Drawing.Size(37, 17)
        Me.rb24Bpp.TabIndex = 0
        Me.rb24Bpp.TabStop = True
        Me.rb24Bpp.Text = "24"
        Me.rb24Bpp.UseVisualStyleBackColor = True
        '
        'frmTestBildFormat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(311, 297)
        Me.Controls.Add(Me.gbBpp)
        Me.Controls.Add(Me.gbOptions)
        Me.Controls.Add(Me.gbFramerate)
        Me.Controls.Add(Me.gpFormat)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTestBildFormat"
        Me.Text = "Test image - properties"
        CType(Me.trackBarWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackBarHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gpFormat.ResumeLayout(False)
        Me.gpFormat.PerformLayout()
        Me.gbFramerate.ResumeLayout(False)
        Me.gbFramerate.PerformLayout()
        CType(Me.trackBarFps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trackBarFpsTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOptions.ResumeLayout(False)
        Me.gbOptions.PerformLayout()
        Me.gbBpp.ResumeLayout(False)
        Me.gbBpp.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trackBarWidth As System.Windows.Forms.TrackBar
    Friend WithEvents trackBarHeight As System.Windows.Forms.TrackBar
    Friend WithEvents lblX As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents gpFormat As System.Windows.Forms.GroupBox
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtWidth As System.Windows.Forms.TextBox
    Friend WithEvents gbFramerate As System.Windows.Forms.GroupBox
    Friend WithEvents txtFpsTime As System.Windows.Forms.TextBox
    Friend WithEvents trackBarFpsTime As System.Windows.Forms.TrackBar
    Friend WithEvents lblFpsTime As System.Windows.Forms.Label
    Friend WithEvents txtFps As System.Windows.Forms.TextBox
    Friend WithEvents trackBarFps As System.Windows.Forms.TrackBar
    Friend WithEvents lblFps As System.Windows.Forms.Label
    Friend WithEvents gbOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkMemoryOption As System.Windows.Forms.CheckBox
    Friend WithEvents gbBpp As System.Windows.Forms.GroupBox
    Friend WithEvents rb32Bpp As System.Windows.Forms.RadioButton
    Friend WithEvents rb24Bpp As System.Windows.Forms.RadioButton
End Class
