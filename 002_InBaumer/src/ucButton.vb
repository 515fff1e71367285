Namespace Global.In_BaumerSDK_Universal

    ''' <summary>
    ''' A button that is also a value slider. It holds Value between Min and Max: the mouse wheel moves it by
    ''' StepValue, and with AlwaysInActiveState a press or drag sets it by position; without it a press
    ''' switches Active. Changes made by the user raise ValueChanged or ActiveChanged with FromExternal False,
    ''' values given through ValueFromExternal or ActiveFromExternal raise them with True, and Value or Active
    ''' set by code raise nothing.
    ''' </summary>
    Public Class ucButton
        Inherits UserControl

        Public Event ValueChanged(ByVal sender As Object, ByVal NewValue As Single, ByVal FromExternal As Boolean)
        Public Event ActiveChanged(ByVal sender As Object, ByVal NewValue As Boolean, ByVal FromExternal As Boolean)

        Private m_Value As Single
        Private m_Active As Boolean
        Private m_ButtonBackColor As Color = SystemColors.Control
        Private m_ButtonFont As Font = SystemFonts.DefaultFont

        Public Property Min As Single
        Public Property Max As Single = 1
        Public Property StepValue As Single = 1
        Public Property DefaultValue As Single
        Public Property DecimalPaintCount As Integer
        ''' <summary>Above 0, a bar along the bottom edge shows Value between Min and Max.</summary>
        Public Property ShowProgressBar As Short
        Public Property AlwaysInActiveState As Boolean
        'Set by the designer; this control gives them no behaviour of their own.
        Public Property ActiveOnChangeValue As Boolean
        Public Property AllowScrollThroughtMinMax As Boolean
        Public Property Bitmap As Bitmap
        Public Property ButtonContextMenuStrip As ContextMenuStrip
        Public Property ComIsSynchronized As Boolean
        Public Property ComReceiveState As String = ""
        Public Property ComReceiveValue As String = ""
        Public Property ComSendState As String = ""
        Public Property ComSendValue As String = ""
        Public Property EditableValues As Boolean
        Public Property OptionalOffText As String = ""
        Public Property ProgressBitmapOff As Bitmap
        Public Property ProgressBitmapOn As Bitmap
        Public Property SmoothValue As Boolean
        Public Property SoundEffect As Boolean
        Public Property TrueColorProgressbar As Boolean
        Public Property UseAsSlider As Boolean
        Public Property UserMax As Single = -1
        Public Property UserMin As Single = -1
        Public Property ValueArray As String = ""
        Public Property ValueImageList As ImageList

        Public Sub New()
            ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer lets OnPaint draw
            ' everything without flicker, and ResizeRedraw repaints the whole control on resize,
            ' which the bar and centred caption need because both depend on Width and Height.
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property Value As Single
            Get
                Return m_Value
            End Get
            Set(ByVal value As Single)
                ' Stored as given, neither clamped to Min..Max nor put on the StepValue grid; only
                ' ChangeValue does that.
                m_Value = value
                Repaint()
            End Set
        End Property
        Public Property ValueFromExternal As Single
            Get
                Return m_Value
            End Get
            Set(ByVal value As Single)
                ' Unlike ChangeValue, this raises the event even when the value is unchanged or
                ' outside Min..Max.
                Me.Value = value
                RaiseEvent ValueChanged(Me, value, True)
            End Set
        End Property
        Public Property Active As Boolean
            Get
                Return m_Active
            End Get
            Set(ByVal value As Boolean)
                m_Active = value
                Repaint()
            End Set
        End Property
        Public Property ActiveFromExternal As Boolean
            Get
                Return m_Active
            End Get
            Set(ByVal value As Boolean)
                Me.Active = value
                RaiseEvent ActiveChanged(Me, value, True)
            End Set
        End Property
        Public Property ButtonText As String
            Get
                Return Me.Text
            End Get
            Set(ByVal value As String)
                ' Text changes reach OnTextChanged, which invalidates, so no Repaint call is
                ' needed here.
                Me.Text = value
            End Set
        End Property
        Public Property ButtonBackColor As Color
            Get
                Return m_ButtonBackColor
            End Get
            Set(ByVal value As Color)
                m_ButtonBackColor = value
                Repaint()
            End Set
        End Property
        Public Property ButtonFont As Font
            Get
                Return m_ButtonFont
            End Get
            Set(ByVal value As Font)
                m_ButtonFont = value
                Repaint()
            End Set
        End Property

        'Values also arrive from the camera's thread.
        Private Sub Repaint()
            ' When called from another thread, BeginInvoke queues Invalidate on the control's
            ' thread without waiting for it.
            If InvokeRequired Then BeginInvoke(New MethodInvoker(AddressOf Invalidate)) Else Invalidate()
        End Sub
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            MyBase.OnEnabledChanged(e)
            ' The caption is painted in GrayText while disabled, so it must be redrawn.
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            ' ButtonBackColor shows only while Active. The mouse never toggles Active with
            ' AlwaysInActiveState, so there it depends on code setting Active.
            g.Clear(If(m_Active, m_ButtonBackColor, SystemColors.ControlDark))
            If ShowProgressBar > 0 AndAlso Max > Min Then
                ' The Max > Min test above prevents a division by zero. Example: Min 0, Max 10,
                ' Value 2.5 gives Part 0.25, so the bar fills a quarter of Width; values outside
                ' the range give an empty or full bar.
                Dim Part As Single = Math.Max(0, Math.Min(1, (m_Value - Min) / (Max - Min)))
                ' The bar is ShowProgressBar \ 2 high and sits 2 pixels above the bottom. Example:
                ' ShowProgressBar 10 and Height 40 give a 5-pixel bar starting at y 33.
                g.FillRectangle(Brushes.SteelBlue, 0, Height - ShowProgressBar \ 2 - 2, Width * Part, ShowProgressBar \ 2)
            End If
            Dim Caption As String = Me.Text
            ' "F" with DecimalPaintCount 2 shows 3.14159 as "3.14"; DecimalPaintCount 0 shows
            ' whole numbers.
            If AlwaysInActiveState Then Caption &= "  " & m_Value.ToString("F" & DecimalPaintCount)
            ' The text area leaves out the bar's height at the bottom, so the caption centres
            ' above the bar.
            TextRenderer.DrawText(g, Caption, m_ButtonFont, New Rectangle(0, 0, Width, Height - ShowProgressBar \ 2), If(Enabled, ForeColor, SystemColors.GrayText), TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            ' Sunken marks a pressed toggle; slider mode always looks raised.
            ControlPaint.DrawBorder3D(g, ClientRectangle, If(m_Active AndAlso Not AlwaysInActiveState, Border3DStyle.Sunken, Border3DStyle.Raised))
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            ' Taking focus lets this control receive the wheel messages that OnMouseWheel handles.
            Focus()
            If AlwaysInActiveState Then
                SetValueAt(e.X)
            Else
                ' The Active setter raises nothing, so the user's toggle is reported here with
                ' FromExternal False.
                Active = Not Active
                RaiseEvent ActiveChanged(Me, m_Active, False)
            End If
        End Sub
        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If e.Button = MouseButtons.Left AndAlso AlwaysInActiveState Then SetValueAt(e.X)
        End Sub
        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ' Math.Sign makes each wheel message one step whatever its Delta. This works in toggle
            ' mode too.
            ChangeValue(m_Value + Math.Sign(e.Delta) * StepValue)
        End Sub

        Private Sub SetValueAt(ByVal X As Integer)
            ' X is clamped to 0..Width and mapped linearly. Example: Min 0, Max 100, Width 200 and
            ' X 50 give 25. Math.Max(1, Width) avoids dividing by zero on a zero-width control.
            ChangeValue(Min + (Max - Min) * Math.Max(0, Math.Min(X, Width)) / Math.Max(1, Width))
        End Sub
        'A change by the user: on the StepValue grid from Min, kept within Min..Max, and reported.
        Private Sub ChangeValue(ByVal NewValue As Single)
            ' Example: Min 0, StepValue 5 and 12.6 give Round(2.52) = 3, so 15. Math.Round rounds
            ' halves to even, so 12.5 gives 10. A StepValue of 0 or less leaves the value off any
            ' grid.
            If StepValue > 0 Then NewValue = Min + CSng(Math.Round((NewValue - Min) / StepValue)) * StepValue
            ' Clamping comes after rounding, so with Max 12 the grid point 15 becomes 12, which
            ' lies off the grid.
            NewValue = Math.Max(Min, Math.Min(Max, NewValue))
            ' At a limit or with no change, nothing is repainted or raised.
            If NewValue = m_Value Then Return
            Value = NewValue
            RaiseEvent ValueChanged(Me, NewValue, False)
        End Sub
    End Class

End Namespace
