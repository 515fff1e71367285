<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBaumerColors
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBaumerColors))
        Me.TimerFade = New System.Windows.Forms.Timer(Me.components)
        Me.TimerMouse = New System.Windows.Forms.Timer(Me.components)
        Me.UcButtonAutoRgb = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonAutoExposure = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonFilter = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonGain = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonExposure = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonBlue = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonGreen = New In_BaumerSDK_Universal.ucButton()
        Me.UcButtonRed = New In_BaumerSDK_Universal.ucButton()
        Me.SuspendLayout()
        '
        'TimerFade
        '
        Me.TimerFade.Tag = "EMPTY"
        '
        'TimerMouse
        '
        Me.TimerMouse.Interval = 1000
        '
        'UcButtonAutoRgb
        '
        Me.UcButtonAutoRgb.Active = True
        Me.UcButtonAutoRgb.ActiveFromExternal = True
        Me.UcButtonAutoRgb.ActiveOnChangeValue = False
        Me.UcButtonAutoRgb.AllowScrollThroughtMinMax = False
        Me.UcButtonAutoRgb.AlwaysInActiveState = False
        Me.UcButtonAutoRgb.Bitmap = Nothing
        Me.UcButtonAutoRgb.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UcButtonAutoRgb.ButtonContextMenuStrip = Nothing
        Me.UcButtonAutoRgb.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonAutoRgb.ButtonText = "AUTO"
        Me.UcButtonAutoRgb.ComIsSynchronized = True
        Me.UcButtonAutoRgb.ComReceiveState = ""
        Me.UcButtonAutoRgb.ComReceiveValue = ""
        Me.UcButtonAutoRgb.ComSendState = ""
        Me.UcButtonAutoRgb.ComSendValue = ""
        Me.UcButtonAutoRgb.DecimalPaintCount = 0
        Me.UcButtonAutoRgb.DefaultValue = 1.0!
        Me.UcButtonAutoRgb.EditableValues = False
        Me.UcButtonAutoRgb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonAutoRgb.Location = New System.Drawing.Point(0, 91)
        Me.UcButtonAutoRgb.Max = 1.0!
        Me.UcButtonAutoRgb.Min = 0!
        Me.UcButtonAutoRgb.Name = "UcButtonAutoRgb"
        Me.UcButtonAutoRgb.OptionalOffText = ""
        Me.UcButtonAutoRgb.ProgressBitmapOff = Nothing
        Me.UcButtonAutoRgb.ProgressBitmapOn = Nothing
        Me.UcButtonAutoRgb.ShowProgressBar = CType(10, Short)
        Me.UcButtonAutoRgb.Size = New System.Drawing.Size(30, 25)
        Me.UcButtonAutoRgb.SmoothValue = False
        Me.UcButtonAutoRgb.SoundEffect = False
        Me.UcButtonAutoRgb.StepValue = 1.0!
        Me.UcButtonAutoRgb.TabIndex = 7
        Me.UcButtonAutoRgb.TrueColorProgressbar = False
        Me.UcButtonAutoRgb.UseAsSlider = False
        Me.UcButtonAutoRgb.UserMax = -1.0!
        Me.UcButtonAutoRgb.UserMin = -1.0!
        Me.UcButtonAutoRgb.Value = 1.0!
        Me.UcButtonAutoRgb.ValueArray = ""
        Me.UcButtonAutoRgb.ValueFromExternal = 1.0!
        Me.UcButtonAutoRgb.ValueImageList = Nothing
        '
        'UcButtonAutoExposure
        '
        Me.UcButtonAutoExposure.Active = True
        Me.UcButtonAutoExposure.ActiveFromExternal = True
        Me.UcButtonAutoExposure.ActiveOnChangeValue = False
        Me.UcButtonAutoExposure.AllowScrollThroughtMinMax = False
        Me.UcButtonAutoExposure.AlwaysInActiveState = False
        Me.UcButtonAutoExposure.Bitmap = Nothing
        Me.UcButtonAutoExposure.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UcButtonAutoExposure.ButtonContextMenuStrip = Nothing
        Me.UcButtonAutoExposure.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonAutoExposure.ButtonText = "AUTO"
        Me.UcButtonAutoExposure.ComIsSynchronized = True
        Me.UcButtonAutoExposure.ComReceiveState = ""
        Me.UcButtonAutoExposure.ComReceiveValue = ""
        Me.UcButtonAutoExposure.ComSendState = ""
        Me.UcButtonAutoExposure.ComSendValue = ""
        Me.UcButtonAutoExposure.DecimalPaintCount = 0
        Me.UcButtonAutoExposure.DefaultValue = 1.0!
        Me.UcButtonAutoExposure.EditableValues = False
        Me.UcButtonAutoExposure.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonAutoExposure.Location = New System.Drawing.Point(0, 0)
        Me.UcButtonAutoExposure.Max = 1.0!
        Me.UcButtonAutoExposure.Min = 0!
        Me.UcButtonAutoExposure.Name = "UcButtonAutoExposure"
        Me.UcButtonAutoExposure.OptionalOffText = ""
        Me.UcButtonAutoExposure.ProgressBitmapOff = Nothing
        Me.UcButtonAutoExposure.ProgressBitmapOn = Nothing
        Me.UcButtonAutoExposure.ShowProgressBar = CType(10, Short)
        Me.UcButtonAutoExposure.Size = New System.Drawing.Size(30, 25)
        Me.UcButtonAutoExposure.SmoothValue = False
        Me.UcButtonAutoExposure.SoundEffect = False
        Me.UcButtonAutoExposure.StepValue = 1.0!
        Me.UcButtonAutoExposure.TabIndex = 6
        Me.UcButtonAutoExposure.TrueColorProgressbar = False
        Me.UcButtonAutoExposure.UseAsSlider = False
        Me.UcButtonAutoExposure.UserMax = -1.0!
        Me.UcButtonAutoExposure.UserMin = -1.0!
        Me.UcButtonAutoExposure.Value = 1.0!
        Me.UcButtonAutoExposure.ValueArray = ""
        Me.UcButtonAutoExposure.ValueFromExternal = 1.0!
        Me.UcButtonAutoExposure.ValueImageList = Nothing
        '
        'UcButtonFilter
        '
        Me.UcButtonFilter.Active = True
        Me.UcButtonFilter.ActiveFromExternal = True
        Me.UcButtonFilter.ActiveOnChangeValue = False
        Me.UcButtonFilter.AllowScrollThroughtMinMax = False
        Me.UcButtonFilter.AlwaysInActiveState = True
        Me.UcButtonFilter.Bitmap = Nothing
        Me.UcButtonFilter.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UcButtonFilter.ButtonContextMenuStrip = Nothing
        Me.UcButtonFilter.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonFilter.ButtonText = "FILTER [Hz]"
        Me.UcButtonFilter.ComIsSynchronized = True
        Me.UcButtonFilter.ComReceiveState = ""
        Me.UcButtonFilter.ComReceiveValue = ""
        Me.UcButtonFilter.ComSendState = ""
        Me.UcButtonFilter.ComSendValue = ""
        Me.UcButtonFilter.DecimalPaintCount = 0
        Me.UcButtonFilter.DefaultValue = 50.0!
        Me.UcButtonFilter.EditableValues = False
        Me.UcButtonFilter.Location = New System.Drawing.Point(29, 52)
        Me.UcButtonFilter.Max = 200.0!
        Me.UcButtonFilter.Min = 0!
        Me.UcButtonFilter.Name = "UcButtonFilter"
        Me.UcButtonFilter.OptionalOffText = ""
        Me.UcButtonFilter.ProgressBitmapOff = Nothing
        Me.UcButtonFilter.ProgressBitmapOn = Nothing
        Me.UcButtonFilter.ShowProgressBar = CType(10, Short)
        Me.UcButtonFilter.Size = New System.Drawing.Size(135, 25)
        Me.UcButtonFilter.SmoothValue = True
        Me.UcButtonFilter.SoundEffect = False
        Me.UcButtonFilter.StepValue = 1.0!
        Me.UcButtonFilter.TabIndex = 5
        Me.UcButtonFilter.TrueColorProgressbar = False
        Me.UcButtonFilter.UseAsSlider = False
        Me.UcButtonFilter.UserMax = -1.0!
        Me.UcButtonFilter.UserMin = -1.0!
        Me.UcButtonFilter.Value = 50.0!
        Me.UcButtonFilter.ValueArray = ""
        Me.UcButtonFilter.ValueFromExternal = 50.0!
        Me.UcButtonFilter.ValueImageList = Nothing
        '
        'UcButtonGain
        '
        Me.UcButtonGain.Active = True
        Me.UcButtonGain.ActiveFromExternal = True
        Me.UcButtonGain.ActiveOnChangeValue = False
        Me.UcButtonGain.AllowScrollThroughtMinMax = False
        Me.UcButtonGain.AlwaysInActiveState = True
        Me.UcButtonGain.Bitmap = Nothing
        Me.UcButtonGain.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UcButtonGain.ButtonContextMenuStrip = Nothing
        Me.UcButtonGain.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonGain.ButtonText = "GAIN"
        Me.UcButtonGain.ComIsSynchronized = True
        Me.UcButtonGain.ComReceiveState = ""
        Me.UcButtonGain.ComReceiveValue = ""
        Me.UcButtonGain.ComSendState = ""
        Me.UcButtonGain.ComSendValue = ""
        Me.UcButtonGain.DecimalPaintCount = 1
        Me.UcButtonGain.DefaultValue = 0.0!
        Me.UcButtonGain.EditableValues = False
        Me.UcButtonGain.Location = New System.Drawing.Point(29, 26)
        Me.UcButtonGain.Max = 20.0!
        Me.UcButtonGain.Min = 0!
        Me.UcButtonGain.Name = "UcButtonGain"
        Me.UcButtonGain.OptionalOffText = ""
        Me.UcButtonGain.ProgressBitmapOff = Nothing
        Me.UcButtonGain.ProgressBitmapOn = Nothing
        Me.UcButtonGain.ShowProgressBar = CType(10, Short)
        Me.UcButtonGain.Size = New System.Drawing.Size(135, 25)
        Me.UcButtonGain.SmoothValue = True
        Me.UcButtonGain.SoundEffect = False
        Me.UcButtonGain.StepValue = 0.1!
        Me.UcButtonGain.TabIndex = 4
        Me.UcButtonGain.TrueColorProgressbar = False
        Me.UcButtonGain.UseAsSlider = False
        Me.UcButtonGain.UserMax = -1.0!
        Me.UcButtonGain.UserMin = -1.0!
        Me.UcButtonGain.Value = 1.0!
        Me.UcButtonGain.ValueArray = ""
        Me.UcButtonGain.ValueFromExternal = 1.0!
        Me.UcButtonGain.ValueImageList = Nothing
        '
        'UcButtonExposure
        '
        Me.UcButtonExposure.Active = True
        Me.UcButtonExposure.ActiveFromExternal = True
        Me.UcButtonExposure.ActiveOnChangeValue = False
        Me.UcButtonExposure.AllowScrollThroughtMinMax = False
        Me.UcButtonExposure.AlwaysInActiveState = True
        Me.UcButtonExposure.Bitmap = Nothing
        Me.UcButtonExposure.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.UcButtonExposure.ButtonContextMenuStrip = Nothing
        Me.UcButtonExposure.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonExposure.ButtonText = "EXPOSURE"
        Me.UcButtonExposure.ComIsSynchronized = True
        Me.UcButtonExposure.ComReceiveState = ""
        Me.UcButtonExposure.ComReceiveValue = ""
        Me.UcButtonExposure.ComSendState = ""
        Me.UcButtonExposure.ComSendValue = ""
        Me.UcButtonExposure.DecimalPaintCount = 0
        Me.UcButtonExposure.DefaultValue = 100.0!
        Me.UcButtonExposure.EditableValues = False
        Me.UcButtonExposure.Location = New System.Drawing.Point(29, 0)
        Me.UcButtonExposure.Max = 5000.0!
        Me.UcButtonExposure.Min = 0!
        Me.UcButtonExposure.Name = "UcButtonExposure"
        Me.UcButtonExposure.OptionalOffText = ""
        Me.UcButtonExposure.ProgressBitmapOff = Nothing
        Me.UcButtonExposure.ProgressBitmapOn = Nothing
        Me.UcButtonExposure.ShowProgressBar = CType(10, Short)
        Me.UcButtonExposure.Size = New System.Drawing.Size(135, 25)
        Me.UcButtonExposure.SmoothValue = True
        Me.UcButtonExposure.SoundEffect = False
        Me.UcButtonExposure.StepValue = 0.1!
        Me.UcButtonExposure.TabIndex = 3
        Me.UcButtonExposure.TrueColorProgressbar = False
        Me.UcButtonExposure.UseAsSlider = False
        Me.UcButtonExposure.UserMax = -1.0!
        Me.UcButtonExposure.UserMin = -1.0!
        Me.UcButtonExposure.Value = 100.0!
        Me.UcButtonExposure.ValueArray = ""
        Me.UcButtonExposure.ValueFromExternal = 100.0!
        Me.UcButtonExposure.ValueImageList = Nothing
        '
        'UcButtonBlue
        '
        Me.UcButtonBlue.Active = True
        Me.UcButtonBlue.ActiveFromExternal = True
        Me.UcButtonBlue.ActiveOnChangeValue = False
        Me.UcButtonBlue.AllowScrollThroughtMinMax = False
        Me.UcButtonBlue.AlwaysInActiveState = True
        Me.UcButtonBlue.Bitmap = Nothing
        Me.UcButtonBlue.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.UcButtonBlue.ButtonContextMenuStrip = Nothing
        Me.UcButtonBlue.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonBlue.ButtonText = "BLUE"
        Me.UcButtonBlue.ComIsSynchronized = True
        Me.UcButtonBlue.ComReceiveState = ""
        Me.UcButtonBlue.ComReceiveValue = ""
        Me.UcButtonBlue.ComSendState = ""
        Me.UcButtonBlue.ComSendValue = ""
        Me.UcButtonBlue.DecimalPaintCount = 1
        Me.UcButtonBlue.DefaultValue = 1.0!
        Me.UcButtonBlue.EditableValues = False
        Me.UcButtonBlue.Location = New System.Drawing.Point(29, 145)
        Me.UcButtonBlue.Max = 10.0!
        Me.UcButtonBlue.Min = 0!
        Me.UcButtonBlue.Name = "UcButtonBlue"
        Me.UcButtonBlue.OptionalOffText = ""
        Me.UcButtonBlue.ProgressBitmapOff = Nothing
        Me.UcButtonBlue.ProgressBitmapOn = Nothing
        Me.UcButtonBlue.ShowProgressBar = CType(10, Short)
        Me.UcButtonBlue.Size = New System.Drawing.Size(135, 25)
        Me.UcButtonBlue.SmoothValue = True
        Me.UcButtonBlue.SoundEffect = False
        Me.UcButtonBlue.StepValue = 0.1!
        Me.UcButtonBlue.TabIndex = 2
        Me.UcButtonBlue.TrueColorProgressbar = False
        Me.UcButtonBlue.UseAsSlider = False
        Me.UcButtonBlue.UserMax = -1.0!
        Me.UcButtonBlue.UserMin = -1.0!
        Me.UcButtonBlue.Value = 1.0!
        Me.UcButtonBlue.ValueArray = ""
        Me.UcButtonBlue.ValueFromExternal = 1.0!
        Me.UcButtonBlue.ValueImageList = Nothing
        '
        'UcButtonGreen
        '
        Me.UcButtonGreen.Active = True
        Me.UcButtonGreen.ActiveFromExternal = True
        Me.UcButtonGreen.ActiveOnChangeValue = False
        Me.UcButtonGreen.AllowScrollThroughtMinMax = False
        Me.UcButtonGreen.AlwaysInActiveState = True
        Me.UcButtonGreen.Bitmap = Nothing
        Me.UcButtonGreen.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.UcButtonGreen.ButtonContextMenuStrip = Nothing
        Me.UcButtonGreen.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonGreen.ButtonText = "GREEN"
        Me.UcButtonGreen.ComIsSynchronized = True
        Me.UcButtonGreen.ComReceiveState = ""
        Me.UcButtonGreen.ComReceiveValue = ""
        Me.UcButtonGreen.ComSendState = ""
        Me.UcButtonGreen.ComSendValue = ""
        Me.UcButtonGreen.DecimalPaintCount = 1
        Me.UcButtonGreen.DefaultValue = 1.0!
        Me.UcButtonGreen.EditableValues = False
        Me.UcButtonGreen.Location = New System.Drawing.Point(29, 118)
        Me.UcButtonGreen.Max = 10.0!
        Me.UcButtonGreen.Min = 0!
        Me.UcButtonGreen.Name = "UcButtonGreen"
        Me.UcButtonGreen.OptionalOffText = ""
        Me.UcButtonGreen.ProgressBitmapOff = Nothing
        Me.UcButtonGreen.ProgressBitmapOn = Nothing
        Me.UcButtonGreen.ShowProgressBar = CType(10, Short)
        Me.UcButtonGreen.Size = New System.Drawing.Size(135, 25)
        Me.UcButtonGreen.SmoothValue = True
        Me.UcButtonGreen.SoundEffect = False
        Me.UcButtonGreen.StepValue = 0.1!
        Me.UcButtonGreen.TabIndex = 1
        Me.UcButtonGreen.TrueColorProgressbar = False
        Me.UcButtonGreen.UseAsSlider = False
        Me.UcButtonGreen.UserMax = -1.0!
        Me.UcButtonGreen.UserMin = -1.0!
        Me.UcButtonGreen.Value = 1.0!
        Me.UcButtonGreen.ValueArray = ""
        Me.UcButtonGreen.ValueFromExternal = 1.0!
        Me.UcButtonGreen.ValueImageList = Nothing
        '
        'UcButtonRed
        '
        Me.UcButtonRed.Active = True
        Me.UcButtonRed.ActiveFromExternal = True
        Me.UcButtonRed.ActiveOnChangeValue = False
        Me.UcButtonRed.AllowScrollThroughtMinMax = False
        Me.UcButtonRed.AlwaysInActiveState = True
        Me.UcButtonRed.Bitmap = Nothing
        Me.UcButtonRed.ButtonBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.UcButtonRed.ButtonContextMenuStrip = Nothing
        Me.UcButtonRed.ButtonFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UcButtonRed.ButtonText = "RED"
        Me.UcButtonRed.ComIsSynchronized = True
        Me.UcButtonRed.ComReceiveState = ""
        Me.UcButtonRed.ComReceiveValue = ""
        Me.UcButtonRed.ComSendState = ""
        Me.UcButtonRed.ComSendValue = ""
        Me.UcButtonRed.DecimalPaintCount = 1
        Me.UcButtonRed.DefaultValue = 1.0!
        Me.UcButtonRed.EditableValues = False
        Me.UcButtonRed.Location = New System.Drawing.Point(29, 91)
        Me.UcButtonRed.Max = 10.0!
        Me.UcButtonRed.Min = 0!
        Me.UcButtonRed.Name = "UcButtonRed"
        Me.UcButtonRed.OptionalOffText = ""
        Me.UcButtonRed.ProgressBitmapOff = Nothing
        Me.UcButtonRed.ProgressBitmapOn = Nothing
        Me.UcButtonRed.ShowProgressBar = CType(10, Short)
        Me.UcButtonRed.Size = New System.Drawing.Size(135, 25)
        Me.UcButtonRed.SmoothValue = True
        Me.UcButtonRed.SoundEffect = False
        Me.UcButtonRed.StepValue = 0.1!
        Me.UcButtonRed.TabIndex = 0
        Me.UcButtonRed.TrueColorProgressbar = False
        Me.UcButtonRed.UseAsSlider = False
        Me.UcButtonRed.UserMax = -1.0!
        Me.UcButtonRed.UserMin = -1.0!
        Me.UcButtonRed.Value = 1.0!
        Me.UcButtonRed.ValueArray = ""
        Me.UcButtonRed.ValueFromExternal = 1.0!
        Me.UcButtonRed.ValueImageList = Nothing
        '
        'frmBaumerColors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(164, 171)
        Me.Controls.Add(Me.UcButtonAutoRgb)
        Me.Controls.Add(Me.UcButtonAutoExposure)
        Me.Controls.Add(Me.UcButtonFilter)
        Me.Controls.Add(Me.UcButtonGain)
        Me.Controls.Add(Me.UcButtonExposure)
        Me.Controls.Add(Me.UcButtonBlue)
        Me.Controls.Add(Me.UcButtonGreen)
        Me.Controls.Add(Me.UcButtonRed)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBaumerColors"
        Me.Opacity = 0
        Me.ShowInTaskbar = False
        Me.Text = "Digital panel"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcButtonRed As In_BaumerSDK_Universal.ucButton
    Friend WithEvents UcButtonGreen As In_BaumerSDK_Universal.ucButton
    Friend WithEvents UcButtonBlue As In_BaumerSDK_Universal.ucButton
    Friend WithEvents UcButtonExposure As In_BaumerSDK_Universal.ucButton
    Friend WithEvents UcButtonGain As In_BaumerSDK_Universal.ucButton
    Friend WithEvents TimerFade As System.Windows.Forms.Timer
    Friend WithEvents TimerMouse As System.Windows.Forms.Timer
    Friend WithEvents UcButtonFilter As In_BaumerSDK_Universal.ucButton
    Friend WithEvents UcButtonAutoExposure As In_BaumerSDK_Universal.ucButton
    Friend WithEvents UcButtonAutoRgb As In_BaumerSDK_Universal.ucButton
End Class
