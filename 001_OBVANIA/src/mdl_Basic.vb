Imports FlexCell
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Web
Imports System.Net
Imports System.Security.Cryptography

Module mdl_Common
    Public MainForm As Form1 = Nothing
    ''' <summary>
    ''' Picks the first IPv4 address of this host. If there is none, it falls back to the first
    ''' address of any family. addrList(0) is read before the loop, so an empty list raises an
    ''' exception.
    ''' </summary>
    Function GetLocalIPAddress() As String
        Dim strHostName As String = System.Net.Dns.GetHostName()
        Dim hostAddress As IPAddress
        Dim addrList As IPAddress() = System.Net.Dns.GetHostEntry(strHostName).AddressList
        hostAddress = addrList(0)
        For Each addr As IPAddress In addrList
            If addr.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                hostAddress = addr
                Exit For
            End If
        Next

        Return hostAddress.ToString

    End Function


    ''' <summary>
    ''' 根据网域返回IP,失败返回空字符串
    ''' </summary>
    ''' <param name="url"></param>
    ''' <returns></returns>
    Function GetIPFromNetUrl(ByVal url As String) As String
        Try
            Dim host As IPHostEntry = Dns.GetHostEntry(url)
            ' Returns the first DNS result, which may be an IPv6 address. On any failure the
            ' message is shown and an empty string is returned.
            Return host.AddressList(0).ToString
        Catch e As Exception
            MessageBox.Show(e.Message)
        End Try

        Return ""

    End Function

    Public Function IsValidDomainUsingUri(ByVal domain As String) As Boolean
        Try
            ' 创建一个临时的URI以使用Uri类进行解析
            Dim uriString As String = "http://" & domain
            Dim uri As New Uri(uriString)

            ' 检查Host属性是否与输入的域名相等
            ' Host属性会返回解析后的域名部分
            ' 如果输入无效，Uri构造函数会抛出异常
            If String.IsNullOrWhiteSpace(uri.Host) Then
                Return False
            End If

            ' 理论上，只要Uri构造函数不抛出异常，Host就应该是有效的域名
            ' 但为了更严格的验证，我们可以进一步检查Host和原始域名是否相同
            ' 注意：这里可能会因为大小写或端口号等问题失败，但通常用于DNS解析应该足够了
            Return uri.Host.Equals(domain, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' 如果Uri构造函数抛出异常，则域名无效
            Return False
        End Try
    End Function
    Function ZoomImage(ByRef image As System.Drawing.Image, ByVal aimRect As Rectangle) As System.Drawing.Image
        Dim zoomD As Double
        Dim dw As Double, dh As Double
        '原始宽高
        dw = CDbl(image.Width)
        dh = CDbl(image.Height)
        '计算缩放比例
        zoomD = aimRect.Width / dw
        '高比例大于宽比例时
        If (zoomD > aimRect.Height / dh) Then
            zoomD = aimRect.Height / dh
        End If
        Dim zoomRect As Rectangle = New Rectangle()
        '缩放后的宽高
        zoomRect.Width = zoomD * dw
        zoomRect.Height = zoomD * dh
        ' The image is drawn at the origin of a 24-bit canvas, so any alpha channel is lost.
        Dim zoomImg As System.Drawing.Bitmap = New System.Drawing.Bitmap(zoomRect.Width, zoomRect.Height, PixelFormat.Format24bppRgb) '作画布
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(zoomImg)
        g.DrawImage(image, zoomRect, New Rectangle(0, 0, image.Width, image.Height), GraphicsUnit.Pixel)
        g.Dispose()

        Return zoomImg
    End Function

    Public Function GetBytesFromImage(ByVal image As Image, ByRef picBuffer() As Byte) As Boolean
        Dim ms As New System.IO.MemoryStream()
        ' Always encodes as BMP and always returns True.
        image.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
        picBuffer = ms.ToArray()
        Return True
    End Function

    Public Function GetImageFromBytes(ByRef picBuffer() As Byte) As Image
        Dim img As Image = Nothing
        Try
            ' The stream is left open because GDI+ needs it for the lifetime of an Image made by
            ' FromStream. Any decoding failure leaves img as Nothing.
            Dim ms As New System.IO.MemoryStream(picBuffer)
            img = System.Drawing.Image.FromStream(ms)
        Catch ex As Exception

        End Try
        Return img
    End Function

    Public Function isDoubleValue(ByVal valString As String) As Boolean
        Dim val As Double = 0
        Try
            ' CDbl uses the current culture, and an empty or non-numeric string throws, so the
            ' result is False.
            val = CDbl(valString)
        Catch ex As Exception
            Return (0)
        End Try
        Return (1)
    End Function
End Module

Module mdl_SQLConst
    Public Enum SEC_LENGTH
        料号PN = 32
        供应商ID = 16
        单位 = 20
    End Enum

    ''' <summary>
    ''' Column 0 is the label shown to the user and column 1 is the SQL keyword.
    ''' </summary>
    Public rel_Conditions As String(,) = New String(,) {
         {"并且", "AND"},
         {"或者", "OR"},
         {"非", "NOT"}
        }

    ''' <summary>
    ''' Columns are the label, the text placed before the value, the text placed after it, and a
    ''' flag. For example, "包含" with abc gives LIKE '%abc%'. The flag is "1" exactly on the rows
    ''' whose pieces add a % wildcard.
    ''' </summary>
    Public rel_Operator As String(,) = New String(,) {
         {"包含", "LIKE '%", "%'", "1"},
         {"等于", "= '", "'", "0"},
         {"不等于", "!= '", "'", "0"},
         {"大于等于", ">= '", "'", "0"},
         {"大于", "> '", "'", "0"},
         {"小于等于", "<= '", "'", "0"},
         {"小于", "< '", "'", "0"},
         {"类似", "LIKE '", "'", "0"},
         {"开始于", "LIKE '", "%'", "1"},
         {"结束于", "LIKE '%", "'", "1"}
        }

End Module
