<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemo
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
        Me.pic = New System.Windows.Forms.PictureBox()
        Me.TimerGenerate = New System.Windows.Forms.Timer(Me.components)
        Me.btnInput = New System.Windows.Forms.Button()
        Me.btnFormat = New System.Windows.Forms.Button()
        CType(Me.pic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pic
        '
        Me.pic.Location = New System.Drawing.Point(0, 0)
        Me.pic.Name = "pic"
        Me.pic.Size = New System.Drawing.Size(252, 177)
        Me.pic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pic.TabIndex = 0
        Me.pic.TabStop = False
        '
        'btnInput
        '
        Me.btnInput.Location = New System.Drawing.Point(30, 12)
        Me.btnInput.Name = "btnInput"
        Me.btnInput.Size = New System.Drawing.Size(75, 23)
        Me.btnInput.TabIndex = 1
        Me.btnInput.Text = "Input"
        Me.btnInput.UseVisualStyleBackColor = True
        '
        'btnFormat
        '
        Me.btnFormat.Location = New System.Drawing.Point(111, 12)
        Me.btnFormat.Name = "btnFormat"
        Me.btnFormat.Size = New System.Drawing.Size(75, 23)
        Me.btnFormat.TabIndex = 2
        Me.btnFormat.Text = "Format"
        Me.btnFormat.UseVisualStyleBackColor = True
        '
        'frmDemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(738, 380)
        Me.Controls.Add(Me.btnFormat)
        Me.Controls.Add(Me.btnInput)
        Me.Controls.Add(Me.pic)
        Me.Name = "frmDemo"
        Me.Text = "Testbild Generator"
        CType(Me.pic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pic As System.Windows.Forms.PictureBox
    Friend WithEvents TimerGenerate As System.Windows.Forms.Timer
    Friend WithEvents btnInput As System.Windows.Forms.Button
    Friend WithEvents btnFormat As System.Windows.Forms.Button

End Class
