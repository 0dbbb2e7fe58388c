' Lists the print picture records in SysPrtPic as an XML document and writes it straight to the
' response. ProcessRequest builds the query and may narrow it to shared and current-department
' rows. It then walks the ADODB recordset and turns each row whose EditFlag is below 10 into a
' numbered child element with the picture's ID, names, description, making time and maker. The
' root element carries a StdCnt count. Any error jumps to NOLIST_RETURN, which logs it, closes the
' recordset if it is open and writes no XML.
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports System.Web.SessionState
Imports ADODB
Public Class TempPicList
    Implements System.Web.IHttpHandler, IRequiresSessionState

    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        ':获取request对象，从中取得前台要传递的XML文件数据
        Dim req As HttpRequest = context.Request  '客户端request请求
        Dim res As HttpResponse = context.Response '请求后response应答

        Dim iOhterDep As Integer
        Dim iCnt As Integer
        Dim rdPrtFile As Recordset
        Dim xmlAttr_Templet As XmlAttribute
        Dim xmlDoc As XmlDocument
        Dim xmlNode As XmlElement
        Dim strSQL As String

        ':检查与返回数据库连接状态
        G_CheckConnect()

        On Error GoTo NOLIST_RETURN

        'SessionKey作为标识，分开保护
        Dim strCurrDepNo As String
        strCurrDepNo = G_objService.SB_MyTrim(req.Item("CurrDepNo"))
        iOhterDep = CInt(G_objService.SB_MyVal(req.Item("PrvOhterDep")))

        strSQL = "Select * From SysPrtPic Where ValidFlag=1"

        ' The filter applies only when a department number was sent and PrvOhterDep is below 1.
        ' Rows with an empty DepartmentNo stay visible, and single quotes are doubled so the
        ' literal stays intact. With CurrDepNo=D01 and PrvOhterDep=0 the list holds the shared
        ' rows plus the D01 rows; with PrvOhterDep=1 every department's rows come back.
        If strCurrDepNo.Length > 0 And iOhterDep < 1 Then
            strSQL = G_objService.SB_AddSQLString(strSQL, "And (SysPrtPic.DepartmentNo='' Or SysPrtPic.DepartmentNo='" & strCurrDepNo.Replace("'", "''") & "')")
        End If

        strSQL = strSQL & " Order By OrderIdx,PrtPicFileName"

        rdPrtFile = G_objService.DB_ExecSelectSQL(strSQL)

        xmlDoc = New XmlDocument
        xmlNode = xmlDoc.CreateElement("SysPrtFile")

        iCnt = 0
        Do Until rdPrtFile.EOF
            ' Rows with EditFlag 10 or more are left out, and iCnt grows only for kept rows, so
            ' the element names run PrtFile1, PrtFile2 and so on without gaps.
            If G_objService.SB_MyVal(rdPrtFile.Fields("EditFlag").Value) < 10 Then
                iCnt = iCnt + 1
                Dim xmlElmTemplet As XmlElement = xmlDoc.CreateElement("PrtFile" & Trim(iCnt))

                xmlAttr_Templet = xmlDoc.CreateAttribute("PrtPicID")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("SysPrtPicID").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("FileName")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("PrtPicFileName").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("FileDesc")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("PrtPicDesc").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("InitName")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("PrtInitFileName").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("MKDate")
                xmlAttr_Templet.Value = CStr(G_objService.DB_MyDate(rdPrtFile.Fields("MakingDate").Value))
                ' An empty date from DB_MyDate stays empty; any other value is parsed again and
                ' rewritten as yyyy-MM-dd HH:mm:ss.
                If xmlAttr_Templet.Value.Length > 0 Then
                    xmlAttr_Templet.Value = Format(CDate(xmlAttr_Templet.Value), "yyyy-MM-dd HH:mm:ss")
                End If
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("MKPSN")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("MakingPersonNo").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlNode.AppendChild(xmlElmTemplet)
            End If

            rdPrtFile.MoveNext()
        Loop
        rdPrtFile.Close()

        '加入节点记录数
        xmlAttr_Templet = xmlDoc.CreateAttribute("StdCnt")
        ' StdCnt equals the number of PrtFile children, so the client can read PrtFile1 through
        ' PrtFileN.
        xmlAttr_Templet.Value = Trim(iCnt)
        xmlNode.Attributes.SetNamedItem(xmlAttr_Templet)
        xmlDoc.AppendChild(xmlNode)

        With context.Response
            .ContentType = "text/xml"
            .Expires = 0
            ' Expires 0 with buffering off keeps the list from being served from cache, and End
            ' stops the request once the XML is written.
            .Buffer = False
            .Write(xmlDoc.OuterXml)
            .End()
        End With

        Exit Sub

NOLIST_RETURN:
        G_objService.Sys_WriteDebug("RequestTempletList", Err.Description)
        ' The query may have failed before the recordset opened, so it is closed only when it
        ' exists and its state has the open bit set.
        If Not rdPrtFile Is Nothing AndAlso (rdPrtFile.State And ObjectStateEnum.adStateOpen) <> 0 Then
            rdPrtFile.Close()
        End If

    End Sub

End Class
