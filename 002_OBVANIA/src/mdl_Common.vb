Imports System.Net.Dns
Imports System.Net
Imports System.Net.Sockets

Public Module mdl_Common
    Public MainForm As Form1 = Nothing

    ''' <summary>
    ''' Returns the first IPv4 address of the local host. If there is none, it falls back to the
    ''' first address of any family, and an empty list makes GetValue(0) throw.
    ''' </summary>
    Function GetLocalIPAddress() As String
        Dim strHostName As String = GetHostName() ''获取本地计算机名
        Dim addressList() As IPAddress = GetHostEntry(strHostName).AddressList
        Dim ipv4Address As IPAddress = Array.Find(addressList, Function(a) a.AddressFamily = AddressFamily.InterNetwork)
        Dim ipAddress As IPAddress = If(ipv4Address, CType(addressList.GetValue(0), IPAddress)) '' 获取本地计算机的IP地址
        Return ipAddress.ToString
    End Function

    ''' <summary>
    ''' Returns the first resolved address as text. On any failure it shows the exception message
    ''' and returns "".
    ''' </summary>
    Public Function GetIPFromNetUrl(ByVal url As String) As String
        Try
            Dim objIPHost As IPHostEntry
            objIPHost = GetHostEntry(url)
            Return objIPHost.AddressList(0).ToString()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Scales the image to fit inside aimRect, keeping its aspect ratio by using the smaller of the
    ''' two ratios. For example, 400x200 into 100x100 gives ratios 0.25 and 0.5, so the result is
    ''' 100x50. The result is 24bpp RGB, so any alpha channel is dropped.
    ''' </summary>
    Public Function ZoomImage(ByRef image As Image, ByVal aimRect As Rectangle) As Image ' 缩小图象
        '尺寸调整
        Dim imageRect As Rectangle
        Dim bitmap As Bitmap
        Dim imageGraphics As Graphics
        Dim ratio As Double = (aimRect.Width) / (image.Width)
        Dim ratioTemp As Double = (aimRect.Height) / (image.Height)
        If ratio > ratioTemp Then ratio = ratioTemp

        imageRect = New Rectangle
        imageRect.Width = CInt(ratio * image.Width)
        imageRect.Height = CInt(ratio * image.Height)
        bitmap = New Bitmap(imageRect.Width, imageRect.Height, Imaging.PixelFormat.Format24bppRgb)
        imageGraphics = Graphics.FromImage(bitmap)
        imageGraphics.DrawImage(image, imageRect, New Rectangle(0, 0, image.Width, image.Height), GraphicsUnit.Pixel)
        imageGraphics.Dispose()
        Return bitmap
    End Function

    ''' <summary>
    ''' Encodes the image as BMP and always returns True. Any exception from Save reaches the
    ''' caller.
    ''' </summary>
    Public Function GetBytesFromImage(ByVal image As Image, ByRef picBuffer() As Byte) As Boolean
        '' 转换缓冲区 
        Dim mstream As New System.IO.MemoryStream()

        image.Save(mstream, Imaging.ImageFormat.Bmp)
        picBuffer = mstream.ToArray()
        Return True
    End Function

    Public Function GetImageFromBytes(ByRef picBuffer() As Byte) As Image
        Dim iImage As Image = Nothing
        Try
            ' The stream is left open, because an Image made by FromStream needs its stream for as
            ' long as the image lives.
            Dim mstream As New System.IO.MemoryStream(picBuffer)
            iImage = Image.FromStream(mstream)
        Catch ex As Exception

        End Try
        ' Returns Nothing if the buffer cannot be read or decoded.
        Return iImage
    End Function

    ''' <summary>
    ''' True only if CDbl accepts the string, parsed under the current culture's number format.
    ''' </summary>
    Public Function isDoubleValue(ByVal valString As String) As Boolean
        Dim dbVal As Double = 0.0
        Try
            dbVal = CDbl(valString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
