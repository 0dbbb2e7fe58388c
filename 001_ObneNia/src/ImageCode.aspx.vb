Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Web
Public Class ImageCode
    Inherits System.Web.UI.Page

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

#End Region

    '生成随机字符串
    Public Sub DrawImage()
        ' The code is stored in the session before the image is drawn, so a later request can
        ' compare the user's input with Session("ValidCode").
        Dim VCode As String = RndNum(4)
        HttpContext.Current.Session("ValidCode") = VCode '将验证码存入Session中，续进行与用户输入的验证码进行比较
        CreateValidImage(VCode)
    End Sub

    Private Sub CreateValidImage(ByVal checkCode As String)
        ' Every entry is black, so whichever index is picked, each character is drawn black;
        ' likewise, fontNames only holds Arial Black.
        Dim fontSizes() As Color = New Color(7) {Color.Black, Color.Black, Color.Black, Color.Black, Color.Black, Color.Black, Color.Black, Color.Black}

        '字体风格数组
        Dim fontNames() As String = New String(4) {"Arial Black", "Arial Black", "Arial Black", "Arial Black", "Arial Black"}

        '字体数组
        Dim imgWidth As Integer = checkCode.Length * 13
        Dim imgHeight As Integer = 20

        ' Each character gets a 13-pixel cell, so four digits give a 52 by 20 bitmap.
        Dim img As New Bitmap(imgWidth, imgHeight)
        Dim g As Graphics = Graphics.FromImage(img)
        g.Clear(Color.White)
        Dim ms As System.IO.MemoryStream
        Dim i As Short
        Dim r As New Random()

        For i = 0 To checkCode.Length - 1

            Dim fsizes As Short = CShort(r.[Next](8))

            '随机颜色索引值
            Dim fonts As Short = CShort(r.[Next](5))

            '随机字体索引值
            Dim nfont As Font = New Font(fontNames(fonts), 10, FontStyle.Regular)

            Dim fcolor As SolidBrush = New SolidBrush(fontSizes(fsizes))

            Dim or_y As Integer = 4
            ' Characters alternate in height: the second and fourth (i = 1, 3) sit at y 2 and the
            ' others at y 4, while x runs 3, 16, 29, 42.
            If (i + 1) Mod 2 = 0 Then
                or_y = 2
            End If

            g.DrawString(checkCode.Substring(i, 1), nfont, fcolor, 3 + (i * 13), or_y)
            fcolor.Dispose()
            nfont.Dispose()

        Next

        '重新将回图形保存到输出流中
        ms = New System.IO.MemoryStream()

        img.[Save](ms, ImageFormat.Jpeg)
        ' Clearing the buffered content first leaves the JPEG bytes as the whole response body.
        HttpContext.Current.Response.ClearContent()
        HttpContext.Current.Response.ContentType = "image/Jpeg"
        HttpContext.Current.Response.BinaryWrite(ms.ToArray())
        g.Dispose()
        img.Dispose()
    End Sub


    Private Function RndNum(ByVal VCodeNum As Short) As String
        Dim sNum As String = "0,1,2,3,4,5,6,7,8,9"
        Dim ArrNum() As String = sNum.Split(","c)

        Dim anum As Integer = ArrNum.Length
        ' Each digit uses four random bytes from the cryptographic generator, read as an unsigned
        ' integer and reduced modulo the array length to pick an entry.
        Dim rnd As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
        Dim buf(3) As Byte

        '生成VCodeNum位随机数
        Dim numValue As String = ""
        Dim i As Integer = 0
        While i <= VCodeNum - 1
            rnd.GetBytes(buf)
            Dim loopNum As Integer = CInt(BitConverter.ToUInt32(buf, 0) Mod CUInt(anum))
            numValue += ArrNum(loopNum)
            i += 1
        End While

        Return numValue
    End Function

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DrawImage() '生成登陆验证码
        ' Ending the response stops the page from rendering its markup after the image bytes.
        Response.End()
    End Sub

End Class
