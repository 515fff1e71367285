''' <summary>
''' A user control that edits one IPv4 address in four text boxes, one per octet, and raises
''' IpAddressChanged when the stored address changes. Setting IpAddress parses and stores the value,
''' writes its octets into the boxes through RefreshIp, then runs SetIp. Typing into a box clamps it
''' to 0–255 and runs SetIp, which joins the boxes, parses them, colours them orange-red when
''' invalid and hands a changed address back to the IpAddress setter. When SaveIpFlag is set, the
''' address is read from and written to the registry under section "ucIpAddress", keyed by the
''' control's Name.
''' </summary>
Public Class ucIpAddress

#Region " Variablen declarations "

    Public Event IpAddressChanged()

    Private m_IpAddress As System.Net.IPAddress = System.Net.IPAddress.Parse("0.0.0.0")
    ''' <summary>
    ''' Stays False until InitializeComponent has run, so TextChanged events raised while the
    ''' designer builds the boxes are ignored.
    ''' </summary>
    Private IsInitialized As Boolean
    ''' <summary>
    ''' True while RefreshIp writes the boxes, so txt_TextChanged does not run SetIp on a mix of new
    ''' and old octets.
    ''' </summary>
    Private RefreshFlag As Boolean
    Private m_SaveIpFlag As Boolean
    ''' <summary>
    ''' True until the constructor ends, so SetIp does not write the registry while the initial
    ''' address is being loaded.
    ''' </summary>
    Private StartAktiv As Boolean = True

#End Region

#Region " Properties "

    Public Property SaveIpFlag() As Boolean
        Get
            Return m_SaveIpFlag
        End Get
        Set(ByVal Value As Boolean)
            m_SaveIpFlag = Value
            'The saved address (section "ucIpAddress", key: the control's name) is read once the flag is set.
            If Value Then
                Try
                    ' If no entry exists, the current address is returned as the default, so the
                    ' address is left unchanged; read errors are ignored.
                    Me.IpAddress = GetSetting(My.Application.Info.ProductName, "ucIpAddress", Me.Name, Me.IpAddress)
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property

    Public Property IpAddress() As String
        Get
            Return m_IpAddress.ToString
        End Get
        Set(ByVal Value As String)
            Dim NewIp As System.Net.IPAddress

            Try
                ' Parse throws on unparsable text, and the outer Catch ignores it, so the previous
                ' address is kept.
                NewIp = System.Net.IPAddress.Parse(Value)
                'The four fields hold an IPv4 address alone.
                If NewIp.AddressFamily <> System.Net.Sockets.AddressFamily.InterNetwork Then Exit Property
                ' An unchanged address causes no refresh and no event. This also ends the loop
                ' between SetIp and this setter.
                If m_IpAddress IsNot Nothing AndAlso NewIp IsNot Nothing AndAlso m_IpAddress.Equals(NewIp) Then Exit Property

                Try
                    m_IpAddress = NewIp
                    RefreshIp()
                    ' The boxes are updated before the event is raised, so handlers see a display
                    ' that matches IpAddress.
                    RaiseEvent IpAddressChanged()
                Catch ex As System.Exception
                End Try

            Catch ex As System.Exception
            End Try

        End Set
    End Property

    Private Sub RefreshIp()
        'Aktualisiert die Anzeige

        RefreshFlag = True
        Me.txtA.Text = m_IpAddress.ToString.Split(".".ToCharArray)(0)
        Me.txtB.Text = m_IpAddress.ToString.Split(".".ToCharArray)(1)
        Me.txtC.Text = m_IpAddress.ToString.Split(".".ToCharArray)(2)
        Me.txtD.Text = m_IpAddress.ToString.Split(".".ToCharArray)(3)
        RefreshFlag = False

        ' Re-parses the freshly written boxes. Since they equal m_IpAddress the setter is not
        ' re-entered, but SetIp resets the colours and may save.
        SetIp()

    End Sub

#End Region

#Region "Initialisierung"

    Public Sub New()
        'Initialisiert das Steuerelement

        MyBase.New()
        Me.InitializeComponent()
        IsInitialized = True

        Me.BackColor = Me.txtA.BackColor
        Me.lblA.BackColor = Color.Transparent
        Me.lblB.BackColor = Color.Transparent
        Me.lblC.BackColor = Color.Transparent

        Try
            Me.IpAddress = System.Net.Dns.GetHostAddresses(System.Net.Dns.GetHostName).First(Function(a) a.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork).ToString
            If Me.m_SaveIpFlag = True Then
                Try
                    Me.IpAddress = GetSetting(My.Application.Info.ProductName, "ucIpAddress", Me.Name, Me.IpAddress) 'Lesen des Registry-Eintrags
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Me.IpAddress = System.Net.IPAddress.Parse("127.0.0.1").ToString
        End Try
        ' Applies the enabled or disabled colours. The nested SetIp does not save because
        ' StartAktiv is still True.
        RefreshEnabled()

        StartAktiv = False

    End Sub
#End Region

#Region "Global Functions"


    Private Sub txtA_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtA.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Left Then txtA.Focus()
        ' Focus moves on after three digits or after a separator, Tab, Right or Page Down key.
        If txtA.Text.Length >= 3 Or e.KeyCode = Keys.Decimal Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Next Or _
        e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.OemPeriod Then txtB.Focus()

        ' Removes the dot left behind when "." is used to jump to the next box.
        txtA.Text = txtA.Text.Replace(".", "")
    End Sub
    Private Sub txtB_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtB.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Left Then txtA.Focus()
        If txtB.Text.Length >= 3 Or e.KeyCode = Keys.Decimal Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Next Or _
        e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.OemPeriod Then txtC.Focus()

        txtB.Text = txtB.Text.Replace(".", "")
    End Sub
    Private Sub txtC_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtC.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Left Then txtB.Focus()

        If txtC.Text.Length >= 3 Or e.KeyCode = Keys.Decimal Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Next Or _
        e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.OemPeriod Then txtD.Focus()

        txtC.Text = txtC.Text.Replace(".", "")
    End Sub
    Private Sub txtD_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtD.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Left Then txtC.Focus()
        If txtD.Text.Length >= 3 Or e.KeyCode = Keys.Decimal Or e.KeyCode = Keys.Tab Or e.KeyCode = Keys.Next Or _
        e.KeyCode = Keys.Oemcomma Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.OemPeriod Then txtD.Focus()

        txtD.Text = txtD.Text.Replace(".", "")
    End Sub
    Private Sub txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtD.GotFocus, txtC.GotFocus, txtB.GotFocus, txtA.GotFocus
        Dim txtBox As TextBox = DirectCast(sender, TextBox)
        ' Selecting all lets a typed digit replace the whole octet.
        txtBox.SelectAll()
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtA.TextChanged, txtB.TextChanged, txtC.TextChanged, txtD.TextChanged
        If IsInitialized = False Then Exit Sub

        If RefreshFlag = True Then Exit Sub

        Dim txtBox As TextBox = DirectCast(sender, TextBox)
        ' Val reads the leading number. "300" is clamped to 255 and the box is rewritten, and "-5"
        ' becomes 0. An empty box yields 0 but keeps its text, so SetIp later fails to parse and
        ' colours the boxes.
        Dim myval As Integer = CInt(Val(txtBox.Text))
        Dim oldVal As Integer = myval

        myval = Math.Max(0, myval)
        myval = Math.Min(255, myval)
        If myval <> oldVal Then txtBox.Text = myval.ToString

        SetIp()
    End Sub

    Private Sub SetIp()
        'Setzt die Variable m_IpAddress auf  "A.B.C.D"

        Try
            Dim ip As System.Net.IPAddress = System.Net.IPAddress.Parse(Me.txtA.Text & "." & Me.txtB.Text & "." & Me.txtC.Text & "." & Me.txtD.Text)

            ' Colours are only touched while enabled; otherwise the disabled colours from
            ' RefreshEnabled remain.
            If Me.Enabled = True Then
                Me.txtA.BackColor = Color.FromKnownColor(KnownColor.Window)
                Me.txtB.BackColor = Color.FromKnownColor(KnownColor.Window)
                Me.txtC.BackColor = Color.FromKnownColor(KnownColor.Window)
                Me.txtD.BackColor = Color.FromKnownColor(KnownColor.Window)
            End If

            ' The setter runs only for a different address, which prevents it from calling back
            ' into SetIp endlessly.
            If ip.Equals(System.Net.IPAddress.Parse(Me.IpAddress)) = False Then Me.IpAddress = ip.ToString
            ' Saves only when SaveIpFlag is set and the constructor has finished.
            If Me.m_SaveIpFlag = True And Me.StartAktiv = False Then SaveSetting(My.Application.Info.ProductName, "ucIpAddress", Me.Name, Me.IpAddress) 'Schreiben der Registry

        Catch ex As Exception
            If Me.Enabled = True Then
                Me.txtA.BackColor = Color.OrangeRed
                Me.txtB.BackColor = Color.OrangeRed
                Me.txtC.BackColor = Color.OrangeRed
                Me.txtD.BackColor = Color.OrangeRed
            End If
        End Try

    End Sub

    Private Sub ucIpAddress_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.EnabledChanged
        RefreshEnabled()
    End Sub
    Private Sub RefreshEnabled()
        If Me.Enabled = True Then
            ' Sets the whole control's colours; the SetIp call below then resets the boxes to the
            ' window colour when enabled and the address is valid.
            Me.BackColor = Color.FromKnownColor(KnownColor.Control)
        Else
            Me.BackColor = Color.FromKnownColor(KnownColor.ControlDarkDark)
        End If
        Me.txtA.BackColor = Me.BackColor
        Me.txtB.BackColor = Me.BackColor
        Me.txtC.BackColor = Me.BackColor
        Me.txtD.BackColor = Me.BackColor

        SetIp()
    End Sub

    Private Sub ucIpAddress_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Pins the control to 126 × 16 whenever anything tries to resize it.
        Me.Size = New System.Drawing.Size(126, 16)
    End Sub

#End Region

End Class
