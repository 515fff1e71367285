<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucIpAddress
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'KEEP THIS PROCEDURE FOR THE WINDOWS FORM DESIGNER
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtA = New System.Windows.Forms.TextBox
        Me.txtB = New System.Windows.Forms.TextBox
        Me.txtC = New System.Windows.Forms.TextBox
        Me.txtD = New System.Windows.Forms.TextBox
        Me.lblA = New System.Windows.Forms.Label
        Me.lblB = New System.Windows.Forms.Label
        Me.lblC = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtA
        '
        Me.txtA.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtA.Location = New System.Drawing.Point(0, 0)
        Me.txtA.Name = "txtA"
        Me.txtA.Size = New System.Drawing.Size(27, 13)
        Me.txtA.TabIndex = 0
        Me.txtA.Text = "128"
        Me.txtA.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtB
        '
        Me.txtB.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtB.Location = New System.Drawing.Point(33, 0)
        Me.txtB.Name = "txtB"
        Me.txtB.Size = New System.Drawing.Size(27, 13)
        Me.txtB.TabIndex = 1
        Me.txtB.Text = "128"
        Me.txtB.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtC
        '
        Me.txtC.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtC.Location = New System.Drawing.Point(66, 0)
        Me.txtC.Name = "txtC"
        Me.txtC.Size = New System.Drawing.Size(27, 13)
        Me.txtC.TabIndex = 2
        Me.txtC.Text = "128"
        Me.txtC.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtD
        '
        Me.txtD.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtD.Location = New System.Drawing.Point(99, 0)
        Me.txtD.Name = "txtD"
        Me.txtD.Size = New System.Drawing.Size(27, 13)
        Me.txtD.TabIndex = 3
        Me.txtD.Text = "128"
        Me.txtD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblA
        '
        Me.lblA.AutoSize = True
        Me.lblA.Location = New System.Drawing.Point(26, 0)
        Me.lblA.Name = "lblA"
        Me.lblA.Size = New System.Drawing.Size(10, 13)
        Me.lblA.TabIndex = 4
        Me.lblA.Text = "."
        '
        'lblB
        '
        Me.lblB.AutoSize = True
        Me.lblB.Location = New System.Drawing.Point(59, 0)
        Me.lblB.Name = "lblB"
        Me.lblB.Size = New System.Drawing.Size(10, 13)
        Me.lblB.TabIndex = 4
        Me.lblB.Text = "."
        '
        'lblC
        '
        Me.lblC.AutoSize = True
        Me.lblC.Location = New System.Drawing.Point(91, 0)
        Me.lblC.Name = "lblC"
        Me.lblC.Size = New System.Drawing.Size(10, 13)
        Me.lblC.TabIndex = 4
        Me.lblC.Text = "."
        '
        'ucIpAddress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.txtD)
        Me.Controls.Add(Me.txtC)
        Me.Controls.Add(Me.txtB)
        Me.Controls.Add(Me.txtA)
        Me.Controls.Add(Me.lblC)
        Me.Controls.Add(Me.lblB)
        Me.Controls.Add(Me.lblA)
        Me.Name = "ucIpAddress"
        Me.Size = New System.Drawing.Size(126, 13)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtA As System.Windows.Forms.TextBox
    Friend WithEvents txtB As System.Windows.Forms.TextBox
    Friend WithEvents txtC As System.Windows.Forms.TextBox
    Friend WithEvents txtD As System.Windows.Forms.TextBox
    Friend WithEvents lblA As System.Windows.Forms.Label
    Friend WithEvents lblB As System.Windows.Forms.Label
    Friend WithEvents lblC As System.Windows.Forms.Label

End Class
