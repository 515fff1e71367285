<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOptions))
        Me.trckBarImageNoiseTreshold = New System.Windows.Forms.TrackBar
        Me.lblImageNoise = New System.Windows.Forms.Label
        Me.chkAutoNoiseTreshold = New System.Windows.Forms.CheckBox
        Me.chkAutoObjectSizeTreshold = New System.Windows.Forms.CheckBox
        Me.lblObjectSizeTreshold = New System.Windows.Forms.Label
        Me.trckBarObjectSizeTreshold = New System.Windows.Forms.TrackBar
        Me.lblValueImageNoiseTreshold = New System.Windows.Forms.Label
        Me.lblValueObjectSizeTreshold = New System.Windows.Forms.Label
        CType(Me.trckBarImageNoiseTreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trckBarObjectSizeTreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trckBarImageNoiseTreshold
        '
        Me.trckBarImageNoiseTreshold.LargeChange = 10
        Me.trckBarImageNoiseTreshold.Location = New System.Drawing.Point(66, 22)
        Me.trckBarImageNoiseTreshold.Maximum = 128
        Me.trckBarImageNoiseTreshold.Name = "trckBarImageNoiseTreshold"
        Me.trckBarImageNoiseTreshold.Size = New System.Drawing.Size(153, 42)
        Me.trckBarImageNoiseTreshold.TabIndex = 0
        Me.trckBarImageNoiseTreshold.TickFrequency = 10
        Me.trckBarImageNoiseTreshold.Value = 10
        '
        'lblImageNoise
        '
        Me.lblImageNoise.AutoSize = True
        Me.lblImageNoise.Location = New System.Drawing.Point(12, 9)
        Me.lblImageNoise.Name = "lblImageNoise"
        Me.lblImageNoise.Size = New System.Drawing.Size(110, 13)
        Me.lblImageNoise.TabIndex = 1
        Me.lblImageNoise.Text = "Image noise threshold"
        '
        'chkAutoNoiseTreshold
        '
        Me.chkAutoNoiseTreshold.AutoSize = True
        Me.chkAutoNoiseTreshold.Location = New System.Drawing.Point(12, 25)
        Me.chkAutoNoiseTreshold.Name = "chkAutoNoiseTreshold"
        Me.chkAutoNoiseTreshold.Size = New System.Drawing.Size(48, 17)
        Me.chkAutoNoiseTreshold.TabIndex = 2
        Me.chkAutoNoiseTreshold.Text = "Auto"
        Me.chkAutoNoiseTreshold.UseVisualStyleBackColor = True
        '
        'chkAutoObjectSizeTreshold
        '
        Me.chkAutoObjectSizeTreshold.AutoSize = True
        Me.chkAutoObjectSizeTreshold.Location = New System.Drawing.Point(12, 83)
        Me.chkAutoObjectSizeTreshold.Name = "chkAutoObjectSizeTreshold"
        Me.chkAutoObjectSizeTreshold.Size = New System.Drawing.Size(48, 17)
        Me.chkAutoObjectSizeTreshold.TabIndex = 5
        Me.chkAutoObjectSizeTreshold.Text = "Auto"
        Me.chkAutoObjectSizeTreshold.UseVisualStyleBackColor = True
        '
        'lblObjectSizeTreshold
        '
        Me.lblObjectSizeTreshold.AutoSize = True
        Me.lblObjectSizeTreshold.Location = New System.Drawing.Point(12, 67)
        Me.lblObjectSizeTreshold.Name = "lblObjectSizeTreshold"
        Me.lblObjectSizeTreshold.Size = New System.Drawing.Size(119, 13)
        Me.lblObjectSizeTreshold.TabIndex = 4
        Me.lblObjectSizeTreshold.Text = "Object size  treshold [%]"
        '
        'trckBarObjectSizeTreshold
        '
        Me.trckBarObjectSizeTreshold.LargeChange = 10
        Me.trckBarObjectSizeTreshold.Location = New System.Drawing.Point(66, 83)
        Me.trckBarObjectSizeTreshold.Maximum = 50
        Me.trckBarObjectSizeTreshold.Name = "trckBarObjectSizeTreshold"
        Me.trckBarObjectSizeTreshold.Size = New System.Drawing.Size(153, 42)
        Me.trckBarObjectSizeTreshold.TabIndex = 3
        Me.trckBarObjectSizeTreshold.TickFrequency = 10
        Me.trckBarObjectSizeTreshold.Value = 5
        '
        'lblValueImageNoiseTreshold
        '
        Me.lblValueImageNoiseTreshold.Location = New System.Drawing.Point(143, 9)
        Me.lblValueImageNoiseTreshold.Name = "lblValueImageNoiseTreshold"
        Me.lblValueImageNoiseTreshold.Size = New System.Drawing.Size(67, 13)
        Me.lblValueImageNoiseTreshold.TabIndex = 6
        Me.lblValueImageNoiseTreshold.Text = "000"
        Me.lblValueImageNoiseTreshold.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblValueObjectSizeTreshold
        '
        Me.lblValueObjectSizeTreshold.Location = New System.Drawing.Point(143, 67)
        Me.lblValueObjectSizeTreshold.Name = "lblValueObjectSizeTreshold"
        Me.lblValueObjectSizeTreshold.Size = New System.Drawing.Size(67, 13)
        Me.lblValueObjectSizeTreshold.TabIndex = 6
        Me.lblValueObjectSizeTreshold.Text = "000"
        Me.lblValueObjectSizeTreshold.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(222, 128)
        Me.Controls.Add(Me.lblValueObjectSizeTreshold)
        Me.Controls.Add(Me.lblValueImageNoiseTreshold)
        Me.Controls.Add(Me.chkAutoObjectSizeTreshold)
        Me.Controls.Add(Me.lblObjectSizeTreshold)
        Me.Controls.Add(Me.trckBarObjectSizeTreshold)
        Me.Controls.Add(Me.chkAutoNoiseTreshold)
        Me.Controls.Add(Me.lblImageNoise)
        Me.Controls.Add(Me.trckBarImageNoiseTreshold)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(230, 155)
        Me.MinimumSize = New System.Drawing.Size(230, 155)
        Me.Name = "frmOptions"
        Me.Text = "Motion Options"
        CType(Me.trckBarImageNoiseTreshold, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trckBarObjectSizeTreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents trckBarImageNoiseTreshold As System.Windows.Forms.TrackBar
    Friend WithEvents lblImageNoise As System.Windows.Forms.Label
    Friend WithEvents chkAutoNoiseTreshold As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoObjectSizeTreshold As System.Windows.Forms.CheckBox
    Friend WithEvents lblObjectSizeTreshold As System.Windows.Forms.Label
    Friend WithEvents trckBarObjectSizeTreshold As System.Windows.Forms.TrackBar
    Friend WithEvents lblValueImageNoiseTreshold As System.Windows.Forms.Label
    Friend WithEvents lblValueObjectSizeTreshold As System.Windows.Forms.Label
End Class
