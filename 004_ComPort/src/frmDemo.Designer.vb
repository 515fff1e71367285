<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDemo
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
        Me.txtComFound = New System.Windows.Forms.TextBox
        Me.chkConnect = New System.Windows.Forms.CheckBox
        Me.rtbReceiveHistory = New System.Windows.Forms.RichTextBox
        Me.btnVersion = New System.Windows.Forms.Button
        Me.btnState = New System.Windows.Forms.Button
        Me.btnInit = New System.Windows.Forms.Button
        Me.trckBarValue = New System.Windows.Forms.TrackBar
        Me.rtbSendCurrent = New System.Windows.Forms.RichTextBox
        Me.gbTmcs = New System.Windows.Forms.GroupBox
        Me.rtbSendHistory = New System.Windows.Forms.RichTextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkJoyStick = New System.Windows.Forms.CheckBox
        Me.chkHistory = New System.Windows.Forms.CheckBox
        CType(Me.trckBarValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtComFound
        '
        Me.txtComFound.BackColor = System.Drawing.SystemColors.Control
        Me.txtComFound.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtComFound.HideSelection = False
        Me.txtComFound.Location = New System.Drawing.Point(97, 12)
        Me.txtComFound.Name = "txtComFound"
        Me.txtComFound.Size = New System.Drawing.Size(47, 13)
        Me.txtComFound.TabIndex = 1
        Me.txtComFound.Text = "COM0"
        Me.txtComFound.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkConnect
        '
        Me.chkConnect.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkConnect.Location = New System.Drawing.Point(3, 4)
        Me.chkConnect.Name = "chkConnect"
        Me.chkConnect.Size = New System.Drawing.Size(88, 28)
        Me.chkConnect.TabIndex = 2
        Me.chkConnect.Text = "Connect"
        Me.chkConnect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkConnect.UseVisualStyleBackColor = True
        '
        'rtbReceiveHistory
        '
        Me.rtbReceiveHistory.HideSelection = False
        Me.rtbReceiveHistory.Location = New System.Drawing.Point(3, 79)
        Me.rtbReceiveHistory.Name = "rtbReceiveHistory"
        Me.rtbReceiveHistory.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.rtbReceiveHistory.Size = New System.Drawing.Size(444, 145)
        Me.rtbReceiveHistory.TabIndex = 3
        Me.rtbReceiveHistory.Text = ""
        '
        'btnVersion
        '
        Me.btnVersion.Location = New System.Drawing.Point(278, 4)
        Me.btnVersion.Name = "btnVersion"
        Me.btnVersion.Size = New System.Drawing.Size(50, 28)
        Me.btnVersion.TabIndex = 4
        Me.btnVersion.Text = "Version"
        Me.btnVersion.UseVisualStyleBackColor = True
        '
        'btnState
        '
        Me.btnState.Location = New System.Drawing.Point(334, 4)
        Me.btnState.Name = "btnState"
        Me.btnState.Size = New System.Drawing.Size(50, 28)
        Me.btnState.TabIndex = 5
        Me.btnState.Text = "State"
        Me.btnState.UseVisualStyleBackColor = True
        '
        'btnInit
        '
        Me.btnInit.Location = New System.Drawing.Point(390, 4)
        Me.btnInit.Name = "btnInit"
        Me.btnInit.Size = New System.Drawing.Size(50, 28)
        Me.btnInit.TabIndex = 6
        Me.btnInit.Text = "Init"
        Me.btnInit.UseVisualStyleBackColor = True
        '
        'trckBarValue
        '
        Me.trckBarValue.AutoSize = False
        Me.trckBarValue.Location = New System.Drawing.Point(5, 38)
        Me.trckBarValue.Name = "trckBarValue"
        Me.trckBarValue.Size = New System.Drawing.Size(441, 19)
        Me.trckBarValue.TabIndex = 7
        '
        'rtbSendCurrent
        '
        Me.rtbSendCurrent.HideSelection = False
        Me.rtbSendCurrent.Location = New System.Drawing.Point(453, 307)
        Me.rtbSendCurrent.Name = "rtbSendCurrent"
        Me.rtbSendCurrent.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.rtbSendCurrent.Size = New System.Drawing.Size(241, 188)
        Me.rtbSendCurrent.TabIndex = 8
        Me.rtbSendCurrent.Text = ""
        '
        'gbTmcs
        '
        Me.gbTmcs.Location = New System.Drawing.Point(452, 38)
        Me.gbTmcs.Name = "gbTmcs"
        Me.gbTmcs.Size = New System.Drawing.Size(242, 246)
        Me.gbTmcs.TabIndex = 14
        Me.gbTmcs.TabStop = False
        Me.gbTmcs.Text = "TMC's"
        '
        'rtbSendHistory
        '
        Me.rtbSendHistory.HideSelection = False
        Me.rtbSendHistory.Location = New System.Drawing.Point(3, 248)
        Me.rtbSendHistory.Name = "rtbSendHistory"
        Me.rtbSendHistory.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.rtbSendHistory.Size = New System.Drawing.Size(444, 247)
        Me.rtbSendHistory.TabIndex = 15
        Me.rtbSendHistory.Text = ""
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 231)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 13)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Send history"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Receive history"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(450, 291)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(62, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Send buffer"
        '
        'chkJoyStick
        '
        Me.chkJoyStick.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkJoyStick.Location = New System.Drawing.Point(222, 4)
        Me.chkJoyStick.Name = "chkJoyStick"
        Me.chkJoyStick.Size = New System.Drawing.Size(50, 28)
        Me.chkJoyStick.TabIndex = 19
        Me.chkJoyStick.Text = "Stick"
        Me.chkJoyStick.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkJoyStick.UseVisualStyleBackColor = True
        '
        'chkHistory
        '
        Me.chkHistory.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkHistory.Location = New System.Drawing.Point(166, 4)
        Me.chkHistory.Name = "chkHistory"
        Me.chkHistory.Size = New System.Drawing.Size(50, 28)
        Me.chkHistory.TabIndex = 20
        Me.chkHistory.Text = "History"
        Me.chkHistory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkHistory.UseVisualStyleBackColor = True
        '
        'frmDemo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(705, 495)
        Me.Controls.Add(Me.chkHistory)
        Me.Controls.Add(Me.chkJoyStick)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.rtbSendHistory)
        Me.Controls.Add(Me.gbTmcs)
        Me.Controls.Add(Me.rtbSendCurrent)
        Me.Controls.Add(Me.trckBarValue)
        Me.Controls.Add(Me.btnInit)
        Me.Controls.Add(Me.btnState)
        Me.Controls.Add(Me.btnVersion)
        Me.Controls.Add(Me.rtbReceiveHistory)
        Me.Controls.Add(Me.chkConnect)
        Me.Controls.Add(Me.txtComFound)
        Me.Name = "frmDemo"
        Me.Text = "ComPort Demo"
        CType(Me.trckBarValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtComFound As System.Windows.Forms.TextBox
    Friend WithEvents chkConnect As System.Windows.Forms.CheckBox
    Friend WithEvents rtbReceiveHistory As System.Windows.Forms.RichTextBox
    Friend WithEvents btnVersion As System.Windows.Forms.Button
    Friend WithEvents btnState As System.Windows.Forms.Button
    Friend WithEvents btnInit As System.Windows.Forms.Button
    Friend WithEvents trckBarValue As System.Windows.Forms.TrackBar
    Friend WithEvents rtbSendCurrent As System.Windows.Forms.RichTextBox
    Friend WithEvents gbTmcs As System.Windows.Forms.GroupBox
    Friend WithEvents rtbSendHistory As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkJoyStick As System.Windows.Forms.CheckBox
    Friend WithEvents chkHistory As System.Windows.Forms.CheckBox

End Class
