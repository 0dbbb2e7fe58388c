' Saves a print template sent as the XML request body into SysPrtFile, either updating an existing
' row or creating one. ProcessRequest reads IDs and names from the request values and loads the
' body with DTD processing prohibited. A positive SysPrtFileID updates the row only if IsCanUpdate
' finds EditFlag 1, and -1 inserts a new row. The result and the saved or new ID go back through
' XMLSendResult. Any runtime error jumps to SendError, which reports failure with ID -1.
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports System.Web.SessionState
Imports ADODB
Public Class TempletSave
    Implements System.Web.IHttpHandler, IReadOnlySessionState

    ''' <summary>
    ''' Set only for a read-only template, so in other cases XMLSendResult receives an empty
    ''' message.
    ''' </summary>
    Private strErrorMSG As String = ""

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        ':获取request对象，从中取得前台要传递的XML文件数据
        Dim req As HttpRequest = context.Request  '客户端request请求
        Dim res As HttpResponse = context.Response '请求后response应答

        Dim lTempletID As Integer
        Dim lOrderIdx As Integer
        Dim lTypeID As Integer
        Dim strCurrUserNo As String
        Dim strCurrPwd, strCurrDepNo, strFileName, strInnerName As String
        Dim bIsOK As Boolean
        Dim xmlDoc As XmlDocument
        Dim xmlreader As XmlReader
        Dim xmlsetting As XmlReaderSettings
        Dim objSysPrtFile As SysPrtFile
        bIsOK = False

        ':检查与返回数据库连接状态
        G_CheckConnect()

        On Error GoTo SendError

        lTempletID = CInt(G_objService.SB_MyVal(req.Item("SysPrtFileID")))
        lTypeID = CInt(G_objService.SB_MyVal(req.Item("TempletIdx")))
        lOrderIdx = CInt(G_objService.SB_MyVal(req.Item("OrderIdx")))

        'SessionKey作为标识，分开保护

        strFileName = HttpUtility.UrlDecode(G_objService.SB_MyTrim(req.Item("FileName")))
        strInnerName = HttpUtility.UrlDecode(G_objService.SB_MyTrim(req.Item("InnerName")))

        strCurrUserNo = HttpUtility.UrlDecode(G_objService.SB_MyTrim(req.Item("CurrUserNo")))
        strCurrPwd = HttpUtility.UrlDecode(G_objService.SB_MyTrim(req.Item("CurrPwd")))
        strCurrDepNo = HttpUtility.UrlDecode(G_objService.SB_MyTrim(req.Item("CurrDepNo")))

        xmlDoc = New XmlDocument
        xmlsetting = New XmlReaderSettings
        xmlsetting.DtdProcessing = DtdProcessing.Prohibit
        xmlsetting.ProhibitDtd = True
        xmlsetting.IgnoreWhitespace = True
        ' The body is parsed straight from the request stream; an empty or malformed body raises
        ' an error and goes to SendError.
        xmlreader = System.Xml.XmlReader.Create(req.InputStream, xmlsetting)
        xmlDoc.Load(xmlreader)

        '如果接收到数据
        If xmlDoc.InnerXml.Length > 0 Then

            '更新记录
            objSysPrtFile = New SysPrtFile
            objSysPrtFile.SetService(G_objService)

            '如果模版ID不为空，则判断是新建还是修改
            '2016-3-30 增加对可修改状态的判断
            If lTempletID > 0 Then
                If IsCanUpdate(lTempletID) Then
                    ' On update only OrderIdx, InnerName, LatestPersonNo and TempletData are
                    ' reassigned; FileName, TempletIdx, department and maker are not touched here.
                    If objSysPrtFile.LoadFromDB(lTempletID) = True Then
                        objSysPrtFile.OrderIdx = CInt(lOrderIdx)
                        objSysPrtFile.InnerName = CStr(strInnerName)
                        objSysPrtFile.LatestPersonNo = strCurrUserNo
                        objSysPrtFile.TempletData = xmlDoc.InnerXml

                        bIsOK = objSysPrtFile.SaveToDB()

                    End If
                Else
                    Me.strErrorMSG = "This Templet Can't Be Update, It's Read Only!"
                    bIsOK = False
                End If
            Else
                '新建模版，程序传递模版ID=-1，默认为其文件编号错为空
                If lTempletID = -1 Then
                    objSysPrtFile.MakingDate = CDate(G_objService.SB_GetTimeNow)
                    objSysPrtFile.MakingPersonNo = strCurrUserNo
                    objSysPrtFile.TempletIdx = CInt(lTypeID)
                    objSysPrtFile.FileName = CStr(strFileName)
                    objSysPrtFile.InnerName = CStr(strInnerName)
                    objSysPrtFile.LatestPersonNo = strCurrUserNo
                    objSysPrtFile.DepartmentNo = strCurrDepNo

                    objSysPrtFile.TempletData = xmlDoc.InnerXml

                    If objSysPrtFile.SaveToDB() = True Then
                        bIsOK = True
                        ' The ID is read after SaveToDB, so the reply carries the value the object
                        ' holds once the new row is saved.
                        lTempletID = objSysPrtFile.SysPrtFileID
                    End If

                End If

            End If
        End If
        On Error GoTo 0     'Response.End 的中止不再转入 SendError
        XMLSendResult(res, bIsOK, lTempletID, Me.strErrorMSG)

        Exit Sub

SendError:
        ' ErrorToString gives the message of the current Err, which is sent to the client as the
        ' failure text.
        XMLSendResult(res, False, -1, ErrorToString())

    End Sub

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    '验证是否可以进行更改
    'True=可以更新，FALSE=不可更新，为只读模式
    Private Function IsCanUpdate(ByVal lSysPrtFileID As Integer) As Boolean
        Dim rdtemp As Recordset

        rdtemp = G_objService.DB_ExecSelectSQL("Select EditFlag From SysPrtFile where SysPrtFileID=" & lSysPrtFileID.ToString)
        Try

        If rdtemp.EOF = False Then
            If G_objService.SB_MyVal(rdtemp.Fields("EditFlag").Value) = 1 Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
        Finally
            rdtemp.Close()
        End Try
    End Function


End Class
