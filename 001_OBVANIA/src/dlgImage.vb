''' <summary>
''' Restores its size and position from My.Settings on load, and writes them back and saves them on
''' close, so the dialog reopens where it was left. Any mouse click, double-click, Enter or Escape
''' closes it.
''' </summary>
Public Class dlgImage
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgImage_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Me.Close()
    End Sub

    Private Sub dlgImage_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Me.Close()
    End Sub

    Private Sub dlgImage_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Applies the four saved values in turn: width, height, left, then top.
    ''' </summary>
    Private Sub dlgImage_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.Width = My.Settings.DLG_IMAGE_WIDTH
        Me.Height = My.Settings.DLG_IMAGE_HEIGHT
        Me.Left = My.Settings.DLG_IMAGE_LEFT
        Me.Top = My.Settings.DLG_IMAGE_TOP
    End Sub

    ''' <summary>
    ''' Runs on every close path above, so the geometry is stored however the dialog is dismissed.
    ''' Save persists the user settings immediately instead of waiting for application exit.
    ''' </summary>
    Private Sub dlgImage_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.DLG_IMAGE_WIDTH = Me.Width
        My.Settings.DLG_IMAGE_HEIGHT = Me.Height
        My.Settings.DLG_IMAGE_LEFT = Me.Left
        My.Settings.DLG_IMAGE_TOP = Me.Top
        My.Settings.Save()
    End Sub
End Class
