' Stand-in for the CamSnapShot camera library: a camera is a device and is not rebuilt here.
' It shows a frame of the requested size in the preview box and returns a copy of it.
Namespace CamSnapShot
    Public Class Capture
        Implements IDisposable

        Private m_Frame As Bitmap
        Private m_Preview As PictureBox

        Public Sub New(device As Integer, width As Integer, height As Integer, bitsPerPixel As Integer, preview As PictureBox)
            m_Frame = New Bitmap(Math.Max(width, 1), Math.Max(height, 1))
            Using g As Graphics = Graphics.FromImage(m_Frame)
                g.Clear(Color.DimGray)
                g.DrawString("Camera " & device & " (stand-in) " & Now.ToString("HH:mm:ss"), SystemFonts.DefaultFont, Brushes.White, 4, 4)
            End Using
            m_Preview = preview
            If m_Preview IsNot Nothing Then m_Preview.Image = m_Frame
        End Sub

        Public Function SnapShot() As Image
            Return New Bitmap(m_Frame)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_Preview IsNot Nothing Then m_Preview.Image = Nothing
            m_Frame.Dispose()
        End Sub
    End Class
End Namespace
