' Shows a list of image format names and reports the user's choice through the
' ImageFormatHasChanged event, passing both the list index and the item text. The owner fills the
' list with RefresImageFormatList and brings the window up with ShowForm. OK or a double-click
' raises the event and hides the window, Apply raises it and keeps the window open, and Cancel
' only hides it. Closing a visible window hides it instead, so one instance can be shown again.
Option Strict On
Option Explicit On

Public Class frmBaumerImageFormat

    Public Sub ShowForm()
        Me.Show()
        ' Setting TopMost on and then off again brings the window to the front without pinning it
        ' above other windows.
        Me.TopMost = True
        Me.TopMost = False
    End Sub

    Public Sub RefresImageFormatList(ByVal L As List(Of String), ByVal SelectedIndex As Integer)
        ' The list is cleared even when L is Nothing, which leaves it empty.
        Me.lstFormat.Items.Clear()

        If L IsNot Nothing Then
            Try
                lstFormat.Items.AddRange(L.ToArray)
            Catch ex As Exception
            End Try
        End If

        Try
            ' An index out of range throws, and the exception is swallowed, so the list is left
            ' with no selection.
            lstFormat.SelectedIndex = SelectedIndex
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmBaumerImageFormat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a visible window cancels the close, so closing an already hidden one goes ahead.
        If Me.Visible = True Then
            Me.Visible = False
            e.Cancel = True
        End If

    End Sub

    Private Sub lstFormat_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFormat.DoubleClick
        btnOk_Click(Nothing, Nothing)
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' With nothing selected this passes -1 and Nothing.
        RaiseEvent ImageFormatHasChanged(lstFormat.SelectedIndex, CStr(lstFormat.SelectedItem))
        Me.Visible = False
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Visible = False
    End Sub

    Private Sub btnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' The buttons stay disabled while the event handlers run, and ShowForm then brings this
        ' window back to the front.
        btnApply.Enabled = False
        btnOk.Enabled = False

        RaiseEvent ImageFormatHasChanged(lstFormat.SelectedIndex, CStr(lstFormat.SelectedItem))
        ShowForm()
        btnApply.Enabled = True
        btnOk.Enabled = True
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Event ImageFormatHasChanged(ByVal ListIndex As Integer, ByVal ListText As String)


End Class
