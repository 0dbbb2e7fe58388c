' Stores an uploaded picture in the application's SysPrtPic folder and records it as a new
' SysPrtPic row. The client's name arrives Base64-encoded in ParaFileName. It is decoded and
' prefixed with a timestamp, a random tag and the department number when one is given. The result
' must resolve inside SysPrtPic and carry an image extension. The request body is copied to that
' file in 1024-byte reads before the row is saved, so a failed write creates no row. Failures
' inside the Try are only logged and no response body is written.
Imports System.Web
Imports System.Web.SessionState
Imports System.IO
Public Class TempPicUpload
    Implements System.Web.IHttpHandler, IRequiresSessionState

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim req As HttpRequest = context.Request  '客户端request请求
        Dim res As HttpResponse = context.Response '请求后response应答
        Dim strCurrDepNo, strCurrUserNo, strParaFileName, strInnerFileName As String
        Dim objPic As SysPrtPic

        '检查与返回数据库连接状态
        G_CheckConnect()

        strCurrDepNo = G_objService.SB_MyTrim(req.Item("CurrDepNo"))
        strCurrUserNo = G_objService.SB_MyTrim(req.Item("CurrUserNo"))

        '获取客户端传递过来的图片文件名
        strParaFileName = G_objService.SB_MyTrim(req.Item("ParaFileName"))
        strInnerFileName = ""
        If strParaFileName.Length > 0 Then
            '从传递的参数转整理成原始TAR中的文件名Base64编码方式,如ART-120.BMP
            strInnerFileName = G_objService.SB_Base64Decode(strParaFileName)

            '将文件名称进行处理之后，增加日期时间可防止重名文件，其后再附加编码中的可见文件名
            strParaFileName = Format(Now, "yyMMddHHmmss") & SubGetRandom() & strInnerFileName
            '再附加部门编号进行保存
            If strCurrDepNo.Length > 0 Then
                ' With department D01 and the decoded name ART-120.BMP, the stored name becomes
                ' D01_ + twelve yyMMddHHmmss digits + _NN_ + ART-120.BMP, where NN comes from
                ' SubGetRandom.
                strParaFileName = (strCurrDepNo & "_") + strParaFileName
            End If

        End If

        Try
            Dim strFolder As String
            Dim isstream As Stream
            Dim fs As FileStream
            Dim arByte(1024) As Byte, iStreamLen As Integer


            ' GetFullPath resolves any .. segments, so a name that climbs out of SysPrtPic fails
            ' the StartsWith test before anything is written. An empty name resolves to the folder
            ' itself and then fails the extension check.
            Dim strBaseFolder As String = Path.GetFullPath(AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "SysPrtPic\")
            strFolder = Path.GetFullPath(strBaseFolder & strParaFileName)
            If Not strFolder.StartsWith(strBaseFolder, StringComparison.OrdinalIgnoreCase) Then
                Throw New IOException("Invalid file name: " & strParaFileName)
            End If
            Dim strExt As String = Path.GetExtension(strFolder).ToLowerInvariant()
            If Array.IndexOf(New String() {".bmp", ".jpg", ".jpeg", ".png", ".gif", ".tif", ".tiff", ".ico", ".wmf", ".emf"}, strExt) < 0 Then
                Throw New IOException("Invalid file type: " & strParaFileName)
            End If

            ' FileMode.Create overwrites an existing file with the same name.
            fs = New FileStream(strFolder, FileMode.Create) '创建用于存储图片的文件;
            Try
            '写入将用于前台显示的文件时，以保存的文件名为前台的名称，后台不做处理
            G_objService.Sys_WriteDebug("strFolder", strFolder)
            '读取内容写入时，当网站重新发布到服务器，已有文件被删除时引起系统错误

            iStreamLen = req.InputStream.Read(arByte, 0, 1024)
            While iStreamLen > 0
                fs.Write(arByte, 0, iStreamLen)
                iStreamLen = req.InputStream.Read(arByte, 0, 1024)
            End While

            Finally
                fs.Close()
            End Try

            ' PrtInitFileName receives the generated stored name and PrtPicFileName the decoded
            ' client name; TempPicList returns these as InitName and FileName.
            objPic = New SysPrtPic
            objPic.SetService(G_objService)
            objPic.MakingDate = Now
            objPic.MakingPersonNo = strCurrUserNo
            objPic.DepartmentNo = CStr(strCurrDepNo)
            objPic.ValidFlag = 1
            objPic.PrtInitFileName = CStr(strParaFileName)
            objPic.PrtPicFileName = CStr(strInnerFileName)
            objPic.SaveToDB()

        Catch ex As Exception
            G_objService.Sys_WriteDebug("TempPicUpload", ex.Message)
        End Try

    End Sub

    '获取随机数，防止存储图片重名 
    Private Function SubGetRandom() As String
        Dim iRandom As Integer
        Dim random As Random

        random = New Random()
        ' Next(0, 99) yields 0 to 98, which is padded to two digits, so 7 becomes _07_.
        iRandom = random.Next(0, 99)
        Return "_" & Format(iRandom, "00") & "_"
    End Function

End Class
