<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImageSettings
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblCompressor = New System.Windows.Forms.Label
        Me.cmbCompressor = New System.Windows.Forms.ComboBox
        Me.lblQuality = New System.Windows.Forms.Label
        Me.tbQuality = New System.Windows.Forms.TrackBar
        Me.lblQualityValue = New System.Windows.Forms.Label
        Me.lblImageSize = New System.Windows.Forms.Label
        Me.cmbImageSize = New System.Windows.Forms.ComboBox
        Me.lblInterval = New System.Windows.Forms.Label
        Me.nudInterval = New System.Windows.Forms.NumericUpDown
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.lblImageSizeValue = New System.Windows.Forms.Label
        CType(Me.tbQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCompressor
        '
        Me.lblCompressor.AutoSize = True
        Me.lblCompressor.Location = New System.Drawing.Point(12, 15)
        Me.lblCompressor.Name = "lblCompressor"
        Me.lblCompressor.Text = "Format"
        '
        'cmbCompressor
        '
        Me.cmbCompressor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCompressor.Items.AddRange(New Object() {"JPG", "GIF", "PNG", "BMP"})
        Me.cmbCompressor.Location = New System.Drawing.Point(120, 12)
        Me.cmbCompressor.Name = "cmbCompressor"
        Me.cmbCompressor.Size = New System.Drawing.Size(120, 21)
        Me.cmbCompressor.TabIndex = 0
        '
        'lblQuality
        '
        Me.lblQuality.AutoSize = True
        Me.lblQuality.Location = New System.Drawing.Point(12, 45)
        Me.lblQuality.Name = "lblQuality"
        Me.lblQuality.Text = "Quality"
        '
        'tbQuality
        '
        Me.tbQuality.Location = New System.Drawing.Point(120, 40)
        Me.tbQuality.Maximum = 100
        Me.tbQuality.Name = "tbQuality"
        Me.tbQuality.Size = New System.Drawing.Size(180, 45)
        Me.tbQuality.TabIndex = 1
        Me.tbQuality.TickFrequency = 10
        '
        'lblQualityValue
        '
        Me.lblQualityValue.AutoSize = True
        Me.lblQualityValue.Location = New System.Drawing.Point(305, 45)
        Me.lblQualityValue.Name = "lblQualityValue"
        Me.lblQualityValue.Text = "0 %"
        '
        'lblImageSize
        '
        Me.lblImageSize.AutoSize = True
        Me.lblImageSize.Location = New System.Drawing.Point(12, 93)
        Me.lblImageSize.Name = "lblImageSize"
        Me.lblImageSize.Text = "Size"
        '
        'cmbImageSize
        '
        Me.cmbImageSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbImageSize.Items.AddRange(New Object() {"Size of the frame", "640 x 480", "320 x 240", "160 x 120"})
        Me.cmbImageSize.Location = New System.Drawing.Point(120, 90)
        Me.cmbImageSize.Name = "cmbImageSize"
        Me.cmbImageSize.Size = New System.Drawing.Size(120, 21)
        Me.cmbImageSize.TabIndex = 2
        '
        'lblInterval
        '
        Me.lblInterval.AutoSize = True
        Me.lblInterval.Location = New System.Drawing.Point(12, 121)
        Me.lblInterval.Name = "lblInterval"
        Me.lblInterval.Text = "Upload every (s)"
        '
        'nudInterval
        '
        Me.nudInterval.Location = New System.Drawing.Point(120, 118)
        Me.nudInterval.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nudInterval.Name = "nudInterval"
        Me.nudInterval.Size = New System.Drawing.Size(80, 20)
        Me.nudInterval.TabIndex = 3
        '
        'picPreview
        '
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picPreview.Location = New System.Drawing.Point(12, 150)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(320, 240)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.picPreview.TabStop = False
        '
        'lblImageSizeValue
        '
        Me.lblImageSizeValue.AutoSize = True
        Me.lblImageSizeValue.Location = New System.Drawing.Point(12, 398)
        Me.lblImageSizeValue.Name = "lblImageSizeValue"
        Me.lblImageSizeValue.Text = "-"
        '
        'frmImageSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 425)
        Me.Controls.Add(Me.lblCompressor)
        Me.Controls.Add(Me.cmbCompressor)
        Me.Controls.Add(Me.lblQuality)
        Me.Controls.Add(Me.tbQuality)
        Me.Controls.Add(Me.lblQualityValue)
        Me.Controls.Add(Me.lblImageSize)
        Me.Controls.Add(Me.cmbImageSize)
        Me.Controls.Add(Me.lblInterval)
        Me.Controls.Add(Me.nudInterval)
        Me.Controls.Add(Me.picPreview)
        Me.Controls.Add(Me.lblImageSizeValue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmImageSettings"
        Me.Text = "Image settings"
        CType(Me.tbQuality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudInterval, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCompressor As System.Windows.Forms.Label
    Friend WithEvents cmbCompressor As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuality As System.Windows.Forms.Label
    Friend WithEvents tbQuality As System.Windows.Forms.TrackBar
    Friend WithEvents lblQualityValue As System.Windows.Forms.Label
    Friend WithEvents lblImageSize As System.Windows.Forms.Label
    Friend WithEvents cmbImageSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents nudInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents lblImageSizeValue As System.Windows.Forms.Label
End Class
