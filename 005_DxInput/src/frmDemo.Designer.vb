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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDemo))
        Me.trckBarX1 = New System.Windows.Forms.TrackBar
        Me.trckBarY1 = New System.Windows.Forms.TrackBar
        Me.trckBarZ = New System.Windows.Forms.TrackBar
        Me.dgv = New System.Windows.Forms.DataGridView
        Me.key = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.value = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.chkGo = New System.Windows.Forms.CheckBox
        Me.trckBarY2 = New System.Windows.Forms.TrackBar
        Me.trckBarX2 = New System.Windows.Forms.TrackBar
        Me.chkBtn1 = New System.Windows.Forms.CheckBox
        Me.chkBtn2 = New System.Windows.Forms.CheckBox
        Me.chkBtn3 = New System.Windows.Forms.CheckBox
        Me.chkBtn6 = New System.Windows.Forms.CheckBox
        Me.chkBtn5 = New System.Windows.Forms.CheckBox
        Me.chkBtn4 = New System.Windows.Forms.CheckBox
        Me.chkBtn9 = New System.Windows.Forms.CheckBox
        Me.chkBtn8 = New System.Windows.Forms.CheckBox
        Me.chkBtn7 = New System.Windows.Forms.CheckBox
        Me.chkBtn12 = New System.Windows.Forms.CheckBox
        Me.chkBtn11 = New System.Windows.Forms.CheckBox
        Me.chkBtn10 = New System.Windows.Forms.CheckBox
        Me.chkP1 = New System.Windows.Forms.CheckBox
        Me.chkP2 = New System.Windows.Forms.CheckBox
        Me.chkP3 = New System.Windows.Forms.CheckBox
        Me.chkP6 = New System.Windows.Forms.CheckBox
        Me.chkP5 = New System.Windows.Forms.CheckBox
        Me.chkP4 = New System.Windows.Forms.CheckBox
        Me.chkP9 = New System.Windows.Forms.CheckBox
        Me.chkP8 = New System.Windows.Forms.CheckBox
        Me.chkP7 = New System.Windows.Forms.CheckBox
        Me.chkRumble = New System.Windows.Forms.CheckBox
        CType(Me.trckBarX1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trckBarY1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trckBarZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trckBarY2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trckBarX2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trckBarX1
        '
        Me.trckBarX1.AutoSize = False
        Me.trckBarX1.Location = New System.Drawing.Point(12, 233)
        Me.trckBarX1.Name = "trckBarX1"
        Me.trckBarX1.Size = New System.Drawing.Size(132, 45)
        Me.trckBarX1.TabIndex = 3
        Me.trckBarX1.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'trckBarY1
        '
        Me.trckBarY1.AutoSize = False
        Me.trckBarY1.Location = New System.Drawing.Point(150, 146)
        Me.trckBarY1.Name = "trckBarY1"
        Me.trckBarY1.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trckBarY1.Size = New System.Drawing.Size(45, 132)
        Me.trckBarY1.TabIndex = 4
        Me.trckBarY1.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'trckBarZ
        '
        Me.trckBarZ.AutoSize = False
        Me.trckBarZ.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.trckBarZ.Location = New System.Drawing.Point(216, 114)
        Me.trckBarZ.Name = "trckBarZ"
        Me.trckBarZ.Size = New System.Drawing.Size(228, 26)
        Me.trckBarZ.TabIndex = 5
        Me.trckBarZ.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        '
        'dgv
        '
        Me.dgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.key, Me.value})
        Me.dgv.Location = New System.Drawing.Point(12, 12)
        Me.dgv.Name = "dgv"
        Me.dgv.Size = New System.Drawing.Size(432, 99)
        Me.dgv.TabIndex = 6
        '
        'key
        '
        Me.key.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.key.HeaderText = "Key"
        Me.key.Name = "key"
        '
        'value
        '
        Me.value.HeaderText = "Value"
        Me.value.Name = "value"
        '
        'chkGo
        '
        Me.chkGo.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkGo.Location = New System.Drawing.Point(116, 114)
        Me.chkGo.Name = "chkGo"
        Me.chkGo.Size = New System.Drawing.Size(79, 34)
        Me.chkGo.TabIndex = 7
        Me.chkGo.Text = "START"
        Me.chkGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkGo.UseVisualStyleBackColor = True
        '
        'trckBarY2
        '
        Me.trckBarY2.AutoSize = False
        Me.trckBarY2.Location = New System.Drawing.Point(399, 146)
        Me.trckBarY2.Name = "trckBarY2"
        Me.trckBarY2.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trckBarY2.Size = New System.Drawing.Size(45, 132)
        Me.trckBarY2.TabIndex = 9
        Me.trckBarY2.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'trckBarX2
        '
        Me.trckBarX2.AutoSize = False
        Me.trckBarX2.Location = New System.Drawing.Point(261, 233)
        Me.trckBarX2.Name = "trckBarX2"
        Me.trckBarX2.Size = New System.Drawing.Size(132, 45)
        Me.trckBarX2.TabIndex = 8
        Me.trckBarX2.TickStyle = System.Windows.Forms.TickStyle.Both
        '
        'chkBtn1
        '
        Me.chkBtn1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn1.Location = New System.Drawing.Point(470, 156)
        Me.chkBtn1.Name = "chkBtn1"
        Me.chkBtn1.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn1.TabIndex = 10
        Me.chkBtn1.Text = "1"
        Me.chkBtn1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn1.UseVisualStyleBackColor = True
        '
        'chkBtn2
        '
        Me.chkBtn2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn2.Location = New System.Drawing.Point(516, 156)
        Me.chkBtn2.Name = "chkBtn2"
        Me.chkBtn2.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn2.TabIndex = 11
        Me.chkBtn2.Text = "2"
        Me.chkBtn2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn2.UseVisualStyleBackColor = True
        '
        'chkBtn3
        '
        Me.chkBtn3.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn3.Location = New System.Drawing.Point(562, 156)
        Me.chkBtn3.Name = "chkBtn3"
        Me.chkBtn3.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn3.TabIndex = 12
        Me.chkBtn3.Text = "3"
        Me.chkBtn3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn3.UseVisualStyleBackColor = True
        '
        'chkBtn6
        '
        Me.chkBtn6.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn6.Location = New System.Drawing.Point(562, 202)
        Me.chkBtn6.Name = "chkBtn6"
        Me.chkBtn6.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn6.TabIndex = 15
        Me.chkBtn6.Text = "6"
        Me.chkBtn6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn6.UseVisualStyleBackColor = True
        '
        'chkBtn5
        '
        Me.chkBtn5.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn5.Location = New System.Drawing.Point(516, 202)
        Me.chkBtn5.Name = "chkBtn5"
        Me.chkBtn5.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn5.TabIndex = 14
        Me.chkBtn5.Text = "5"
        Me.chkBtn5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn5.UseVisualStyleBackColor = True
        '
        'chkBtn4
        '
        Me.chkBtn4.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn4.Location = New System.Drawing.Point(470, 202)
        Me.chkBtn4.Name = "chkBtn4"
        Me.chkBtn4.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn4.TabIndex = 13
        Me.chkBtn4.Text = "4"
        Me.chkBtn4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn4.UseVisualStyleBackColor = True
        '
        'chkBtn9
        '
        Me.chkBtn9.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn9.Enabled = False
        Me.chkBtn9.Location = New System.Drawing.Point(562, 59)
        Me.chkBtn9.Name = "chkBtn9"
        Me.chkBtn9.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn9.TabIndex = 18
        Me.chkBtn9.Text = "9"
        Me.chkBtn9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn9.UseVisualStyleBackColor = True
        '
        'chkBtn8
        '
        Me.chkBtn8.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn8.Location = New System.Drawing.Point(516, 59)
        Me.chkBtn8.Name = "chkBtn8"
        Me.chkBtn8.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn8.TabIndex = 17
        Me.chkBtn8.Text = "8"
        Me.chkBtn8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn8.UseVisualStyleBackColor = True
        '
        'chkBtn7
        '
        Me.chkBtn7.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn7.Location = New System.Drawing.Point(470, 59)
        Me.chkBtn7.Name = "chkBtn7"
        Me.chkBtn7.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn7.TabIndex = 16
        Me.chkBtn7.Text = "7"
        Me.chkBtn7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn7.UseVisualStyleBackColor = True
        '
        'chkBtn12
        '
        Me.chkBtn12.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn12.Enabled = False
        Me.chkBtn12.Location = New System.Drawing.Point(562, 12)
        Me.chkBtn12.Name = "chkBtn12"
        Me.chkBtn12.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn12.TabIndex = 21
        Me.chkBtn12.Text = "12"
        Me.chkBtn12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn12.UseVisualStyleBackColor = True
        '
        'chkBtn11
        '
        Me.chkBtn11.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn11.Location = New System.Drawing.Point(516, 12)
        Me.chkBtn11.Name = "chkBtn11"
        Me.chkBtn11.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn11.TabIndex = 20
        Me.chkBtn11.Text = "11"
        Me.chkBtn11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn11.UseVisualStyleBackColor = True
        '
        'chkBtn10
        '
        Me.chkBtn10.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkBtn10.Location = New System.Drawing.Point(470, 12)
        Me.chkBtn10.Name = "chkBtn10"
        Me.chkBtn10.Size = New System.Drawing.Size(40, 40)
        Me.chkBtn10.TabIndex = 19
        Me.chkBtn10.Text = "10"
        Me.chkBtn10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkBtn10.UseVisualStyleBackColor = True
        '
        'chkP1
        '
        Me.chkP1.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP1.Location = New System.Drawing.Point(12, 114)
        Me.chkP1.Name = "chkP1"
        Me.chkP1.Size = New System.Drawing.Size(26, 22)
        Me.chkP1.TabIndex = 22
        Me.chkP1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP1.UseVisualStyleBackColor = True
        '
        'chkP2
        '
        Me.chkP2.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP2.Location = New System.Drawing.Point(37, 114)
        Me.chkP2.Name = "chkP2"
        Me.chkP2.Size = New System.Drawing.Size(26, 22)
        Me.chkP2.TabIndex = 23
        Me.chkP2.Text = "^"
        Me.chkP2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP2.UseVisualStyleBackColor = True
        '
        'chkP3
        '
        Me.chkP3.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP3.Location = New System.Drawing.Point(62, 114)
        Me.chkP3.Name = "chkP3"
        Me.chkP3.Size = New System.Drawing.Size(26, 22)
        Me.chkP3.TabIndex = 24
        Me.chkP3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP3.UseVisualStyleBackColor = True
        '
        'chkP6
        '
        Me.chkP6.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP6.Location = New System.Drawing.Point(62, 135)
        Me.chkP6.Name = "chkP6"
        Me.chkP6.Size = New System.Drawing.Size(26, 22)
        Me.chkP6.TabIndex = 27
        Me.chkP6.Text = ">"
        Me.chkP6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP6.UseVisualStyleBackColor = True
        '
        'chkP5
        '
        Me.chkP5.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP5.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP5.Location = New System.Drawing.Point(37, 135)
        Me.chkP5.Name = "chkP5"
        Me.chkP5.Size = New System.Drawing.Size(26, 22)
        Me.chkP5.TabIndex = 26
        Me.chkP5.Text = "O"
        Me.chkP5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP5.UseVisualStyleBackColor = True
        '
        'chkP4
        '
        Me.chkP4.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP4.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP4.Location = New System.Drawing.Point(12, 135)
        Me.chkP4.Name = "chkP4"
        Me.chkP4.Size = New System.Drawing.Size(26, 22)
        Me.chkP4.TabIndex = 25
        Me.chkP4.Text = "<"
        Me.chkP4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP4.UseVisualStyleBackColor = True
        '
        'chkP9
        '
        Me.chkP9.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP9.Location = New System.Drawing.Point(62, 156)
        Me.chkP9.Name = "chkP9"
        Me.chkP9.Size = New System.Drawing.Size(26, 22)
        Me.chkP9.TabIndex = 30
        Me.chkP9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP9.UseVisualStyleBackColor = True
        '
        'chkP8
        '
        Me.chkP8.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP8.Location = New System.Drawing.Point(37, 156)
        Me.chkP8.Name = "chkP8"
        Me.chkP8.Size = New System.Drawing.Size(26, 22)
        Me.chkP8.TabIndex = 29
        Me.chkP8.Text = "v"
        Me.chkP8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP8.UseVisualStyleBackColor = True
        '
        'chkP7
        '
        Me.chkP7.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkP7.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkP7.Location = New System.Drawing.Point(12, 156)
        Me.chkP7.Name = "chkP7"
        Me.chkP7.Size = New System.Drawing.Size(26, 22)
        Me.chkP7.TabIndex = 28
        Me.chkP7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkP7.UseVisualStyleBackColor = True
        '
        'chkRumble
        '
        Me.chkRumble.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkRumble.Enabled = False
        Me.chkRumble.Location = New System.Drawing.Point(244, 178)
        Me.chkRumble.Name = "chkRumble"
        Me.chkRumble.Size = New System.Drawing.Size(79, 34)
        Me.chkRumble.TabIndex = 31
        Me.chkRumble.Text = "RUMBLE"
        Me.chkRumble.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkRumble.UseVisualStyleBackColor = True
        '
        'frmDemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(611, 284)
        Me.Controls.Add(Me.chkRumble)
        Me.Controls.Add(Me.chkP9)
        Me.Controls.Add(Me.chkP8)
        Me.Controls.Add(Me.chkP7)
        Me.Controls.Add(Me.chkP6)
        Me.Controls.Add(Me.chkP5)
        Me.Controls.Add(Me.chkP4)
        Me.Controls.Add(Me.chkP3)
        Me.Controls.Add(Me.chkP2)
        Me.Controls.Add(Me.chkP1)
        Me.Controls.Add(Me.chkBtn12)
        Me.Controls.Add(Me.chkBtn11)
        Me.Controls.Add(Me.chkBtn10)
        Me.Controls.Add(Me.chkBtn9)
        Me.Controls.Add(Me.chkBtn8)
        Me.Controls.Add(Me.chkBtn7)
        Me.Controls.Add(Me.chkBtn6)
        Me.Controls.Add(Me.chkBtn5)
        Me.Controls.Add(Me.chkBtn4)
        Me.Controls.Add(Me.chkBtn3)
        Me.Controls.Add(Me.chkBtn2)
        Me.Controls.Add(Me.chkBtn1)
        Me.Controls.Add(Me.trckBarY2)
        Me.Controls.Add(Me.trckBarX2)
        Me.Controls.Add(Me.chkGo)
        Me.Controls.Add(Me.dgv)
        Me.Controls.Add(Me.trckBarZ)
        Me.Controls.Add(Me.trckBarY1)
        Me.Controls.Add(Me.trckBarX1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDemo"
        Me.Text = "Wingman Demo (Jane Doe)"
        CType(Me.trckBarX1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trckBarY1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trckBarZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trckBarY2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trckBarX2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trckBarX1 As System.Windows.Forms.TrackBar
    Friend WithEvents trckBarY1 As System.Windows.Forms.TrackBar
    Friend WithEvents trckBarZ As System.Windows.Forms.TrackBar
    Friend WithEvents dgv As System.Windows.Forms.DataGridView
    Friend WithEvents key As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkGo As System.Windows.Forms.CheckBox
    Friend WithEvents trckBarY2 As System.Windows.Forms.TrackBar
    Friend WithEvents trckBarX2 As System.Windows.Forms.TrackBar
    Friend WithEvents chkBtn1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBtn10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkP7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkRumble As System.Windows.Forms.CheckBox
End Class
