<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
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
        Me.trckBarValue = New System.Windows.Forms.TrackBar
        Me.lblValueName = New System.Windows.Forms.Label
        Me.lblValue = New System.Windows.Forms.Label
        CType(Me.trckBarValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trckBarValue
        '
        Me.trckBarValue.LargeChange = 100
        Me.trckBarValue.Location = New System.Drawing.Point(12, 25)
        Me.trckBarValue.Maximum = 1000
        Me.trckBarValue.Name = "trckBarValue"
        Me.trckBarValue.Size = New System.Drawing.Size(260, 42)
        Me.trckBarValue.SmallChange = 10
        Me.trckBarValue.TabIndex = 0
        Me.trckBarValue.TickFrequency = 100
        '
        'lblValueName
        '
        Me.lblValueName.AutoSize = True
        Me.lblValueName.Location = New System.Drawing.Point(12, 9)
        Me.lblValueName.Name = "lblValueName"
        Me.lblValueName.Size = New System.Drawing.Size(47, 13)
        Me.lblValueName.TabIndex = 1
        Me.lblValueName.Text = "Strength"
        '
        'lblValue
        '
        Me.lblValue.Location = New System.Drawing.Point(205, 9)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(67, 13)
        Me.lblValue.TabIndex = 2
        Me.lblValue.Text = "0"
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 72)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.lblValueName)
        Me.Controls.Add(Me.trckBarValue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmOptions"
        Me.Text = "Image manipulation options"
        CType(Me.trckBarValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents trckBarValue As System.Windows.Forms.TrackBar
    Friend WithEvents lblValueName As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label
End Class
