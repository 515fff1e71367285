<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTestbildInput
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTestBild = New System.Windows.Forms.Label()
        Me.cmbTestBild = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'lblTestBild
        '
        Me.lblTestBild.AutoSize = True
        Me.lblTestBild.Location = New System.Drawing.Point(12, 15)
        Me.lblTestBild.Name = "lblTestBild"
        Me.lblTestBild.Size = New System.Drawing.Size(58, 13)
        Me.lblTestBild.TabIndex = 0
        Me.lblTestBild.Text = "Test image"
        '
        'cmbTestBild
        '
        Me.cmbTestBild.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTestBild.Items.AddRange(New Object() {"Default", "Simple", "Moving pen"})
        Me.cmbTestBild.Location = New System.Drawing.Point(90, 12)
        Me.cmbTestBild.Name = "cmbTestBild"
        Me.cmbTestBild.Size = New System.Drawing.Size(160, 21)
        Me.cmbTestBild.TabIndex = 1
        '
        'frmTestbildInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(266, 48)
        Me.Controls.Add(Me.cmbTestBild)
        Me.Controls.Add(Me.lblTestBild)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmTestbildInput"
        Me.Text = "Test image - input"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTestBild As System.Windows.Forms.Label
    Friend WithEvents cmbTestBild As System.Windows.Forms.ComboBox
End Class
