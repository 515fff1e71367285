Public Class frmTestbildInput

    'NewIndex: 0 default, 1 simple, 2 moving pen.
    Public Event TestBildSelectionHasChanged(ByVal NewIndex As Integer)

    Public Sub New()
        InitializeComponent()
        cmbTestBild.SelectedIndex = 0
    End Sub

    Private Sub frmTestbildInput_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Hides the form instead of closing it, so the instance and its choice are kept (not at the application's exit,
        ' its owner's close or the system's shutdown).
        If Me.Visible = True AndAlso e.CloseReason = CloseReason.UserClosing Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

    Private Sub cmbTestBild_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTestBild.SelectedIndexChanged
        RaiseEvent TestBildSelectionHasChanged(cmbTestBild.SelectedIndex)
    End Sub

End Class
