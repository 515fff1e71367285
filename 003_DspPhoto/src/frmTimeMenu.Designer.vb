<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTimeMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTimeMenu))
        Me.Label1 = New System.Windows.Forms.Label
        Me.picClock = New System.Windows.Forms.PictureBox
        Me.txtHours = New System.Windows.Forms.TextBox
        Me.lblHours = New System.Windows.Forms.Label
        Me.lblMinutes = New System.Windows.Forms.Label
        Me.txtMinutes = New System.Windows.Forms.TextBox
        Me.lblSeconds = New System.Windows.Forms.Label
        Me.txtSeconds = New System.Windows.Forms.TextBox
        Me.lblMilliSeconds = New System.Windows.Forms.Label
        Me.txtMilliSeconds = New System.Windows.Forms.TextBox
        Me.lblDot = New System.Windows.Forms.Label
        CType(Me.picClock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Time delay"
        '
        'picClock
        '
        Me.picClock.Image = My.Resources.Resources.Clock
        Me.picClock.Location = New System.Drawing.Point(8, 25)
        Me.picClock.Name = "picClock"
        Me.picClock.Size = New System.Drawing.Size(48, 48)
        Me.picClock.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClock.TabIndex = 1
        Me.picClock.TabStop = False
        '
        'txtHours
        '
        Me.txtHours.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHours.Location = New System.Drawing.Point(65, 51)
        Me.txtHours.Name = "txtHours"
        Me.txtHours.Size = New System.Drawing.Size(27, 22)
        Me.txtHours.TabIndex = 2
        Me.txtHours.Text = "0"
        Me.txtHours.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblHours
        '
        Me.lblHours.AutoSize = True
        Me.lblHours.Location = New System.Drawing.Point(62, 37)
        Me.lblHours.Name = "lblHours"
        Me.lblHours.Size = New System.Drawing.Size(30, 13)
        Me.lblHours.TabIndex = 3
        Me.lblHours.Text = "Hour"
        '
        'lblMinutes
        '
        Me.lblMinutes.AutoSize = True
        Me.lblMinutes.Location = New System.Drawing.Point(95, 37)
        Me.lblMinutes.Name = "lblMinutes"
        Me.lblMinutes.Size = New System.Drawing.Size(27, 13)
        Me.lblMinutes.TabIndex = 5
        Me.lblMinutes.Text = "Min."
        '
        'txtMinutes
        '
        Me.txtMinutes.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMinutes.Location = New System.Drawing.Point(98, 51)
        Me.txtMinutes.Name = "txtMinutes"
        Me.txtMinutes.Size = New System.Drawing.Size(27, 22)
        Me.txtMinutes.TabIndex = 4
        Me.txtMinutes.Text = "0"
        Me.txtMinutes.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSeconds
        '
        Me.lblSeconds.AutoSize = True
        Me.lblSeconds.Location = New System.Drawing.Point(128, 37)
        Me.lblSeconds.Name = "lblSeconds"
        Me.lblSeconds.Size = New System.Drawing.Size(29, 13)
        Me.lblSeconds.TabIndex = 7
        Me.lblSeconds.Text = "Sec."
        '
        'txtSeconds
        '
        Me.txtSeconds.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSeconds.Location = New System.Drawing.Point(131, 51)
        Me.txtSeconds.Name = "txtSeconds"
        Me.txtSeconds.Size = New System.Drawing.Size(27, 22)
        Me.txtSeconds.TabIndex = 6
        Me.txtSeconds.Text = "0"
        Me.txtSeconds.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMilliSeconds
        '
        Me.lblMilliSeconds.AutoSize = True
        Me.lblMilliSeconds.Location = New System.Drawing.Point(170, 37)
        Me.lblMilliSeconds.Name = "lblMilliSeconds"
        Me.lblMilliSeconds.Size = New System.Drawing.Size(20, 13)
        Me.lblMilliSeconds.TabIndex = 9
        Me.lblMilliSeconds.Text = "ms"
        '
        'txtMilliSeconds
        '
        Me.txtMilliSeconds.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtMilliSeconds.Location = New System.Drawing.Point(173, 51)
        Me.txtMilliSeconds.Name = "txtMilliSeconds"
        Me.txtMilliSeconds.Size = New System.Drawing.Size(32, 22)
        Me.txtMilliSeconds.TabIndex = 8
        Me.txtMilliSeconds.Text = "000"
        Me.txtMilliSeconds.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblDot
        '
        Me.lblDot.AutoSize = True
        Me.lblDot.Location = New System.Drawing.Point(164, 60)
        Me.lblDot.Name = "lblDot"
        Me.lblDot.Size = New System.Drawing.Size(10, 13)
        Me.lblDot.TabIndex = 10
        Me.lblDot.Text = "."
        '
        'frmTimeMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(211, 79)
        Me.Controls.Add(Me.lblMilliSeconds)
        Me.Controls.Add(Me.txtMilliSeconds)
        Me.Controls.Add(Me.lblSeconds)
        Me.Controls.Add(Me.txtSeconds)
        Me.Controls.Add(Me.lblMinutes)
        Me.Controls.Add(Me.txtMinutes)
        Me.Controls.Add(Me.lblHours)
        Me.Controls.Add(Me.txtHours)
        Me.Controls.Add(Me.picClock)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblDot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTimeMenu"
        Me.Text = "Photo - Time menu"
        CType(Me.picClock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picClock As System.Windows.Forms.PictureBox
    Friend WithEvents txtHours As System.Windows.Forms.TextBox
    Friend WithEvents lblHours As System.Windows.Forms.Label
    Friend WithEvents lblMinutes As System.Windows.Forms.Label
    Friend WithEvents txtMinutes As System.Windows.Forms.TextBox
    Friend WithEvents lblSeconds As System.Windows.Forms.Label
    Friend WithEvents txtSeconds As System.Windows.Forms.TextBox
    Friend WithEvents lblMilliSeconds As System.Windows.Forms.Label
    Friend WithEvents txtMilliSeconds As System.Windows.Forms.TextBox
    Friend WithEvents lblDot As System.Windows.Forms.Label
End Class
