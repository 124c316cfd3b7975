''' <summary>
''' Shows a window that closes on a mouse click, a double click, Return or Escape, and keeps its
''' size and position between runs. Load reads the geometry from application settings and
''' FormClosing writes it back and saves it.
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

    Private Sub dlgImage_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Me.Close()
    End Sub

    Private Sub dlgImage_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Me.Close()
    End Sub

    Private Sub dlgImage_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Only Return and Escape close the form, and any other key is ignored.
        If e.KeyCode = Keys.Return OrElse e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub
    Private Sub dlgImage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the geometry that FormClosing last saved.
        Me.Width = My.Settings.DLG_IMAGE_WIDTH
        Me.Height = My.Settings.DLG_IMAGE_HEIGHT
        Me.Left = My.Settings.DLG_IMAGE_LEFT
        Me.Top = My.Settings.DLG_IMAGE_TOP
    End Sub
    ''' <summary>
    ''' Runs whichever handler closes the form, so the geometry is stored however the window is
    ''' dismissed. Save commits it so the next Load reads these values.
    ''' </summary>
    Private Sub dlgImage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.DLG_IMAGE_WIDTH = Me.Width
        My.Settings.DLG_IMAGE_HEIGHT = Me.Height
        My.Settings.DLG_IMAGE_LEFT = Me.Left
        My.Settings.DLG_IMAGE_TOP = Me.Top
        My.Settings.Save()
    End Sub
End Class
