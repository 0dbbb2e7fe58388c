' Returns the print template list from SysPrtFile as XML. ProcessRequest builds a joined query
' that adds the department name and the maker and last-editor names, and may narrow it to one
' template type and to shared plus current-department rows. It emits one numbered PrtFile element
' per row whose EditFlag is below 10 and puts the count in StdCnt. Errors jump to NOLIST_RETURN,
' which logs them and closes the recordset without writing a body.
Option Explicit On
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath
Imports System.Web.SessionState
Imports System.Data.OleDb
Imports ADODB
Public Class TempletList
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

        Dim iTempletIdx As Integer
        Dim iOhterDep As Integer
        Dim iCnt As Integer
        Dim rdPrtFile As Recordset
        Dim xmlAttr_Templet As XmlAttribute
        Dim xmlElm_Templet As XmlElement
        Dim xmlDoc As XmlDocument
        Dim xmlNode As XmlElement
        Dim strSQL As String
        Dim sXML As String

        ':检查与返回数据库连接状态
        G_CheckConnect()

        On Error GoTo NOLIST_RETURN

        iTempletIdx = CInt(G_objService.SB_MyVal(req.Item("TempletIdx")))
        'SessionKey作为标识，分开保护
        Dim strCurrUserNo, strCurrPwd, strCurrDepNo As String
        strCurrUserNo = G_objService.SB_MyTrim(req.Item("CurrUserNo"))
        strCurrPwd = G_objService.SB_MyTrim(req.Item("CurrPwd"))
        strCurrDepNo = G_objService.SB_MyTrim(req.Item("CurrDepNo"))
        iOhterDep = CInt(G_objService.SB_MyVal(req.Item("PrvOhterDep")))


        ' LEFT JOINs keep templates whose department or employee numbers have no match, with the
        ' joined names null. MTEmployee is joined twice, under MKPerson and LastPerson, to expose
        ' the maker as MKPSN and the last editor as LastPSN.
        strSQL = "Select SysPrtFile.SysPrtFileID,SysPrtFile.TempletIdx,SysPrtFile.FileName,SysPrtFile.InnerName,SysPrtFile.EditFlag,SysPrtFile.MakingDate,SysPrtFile.LatestDate,MTDepartment.DepartmentNameC,MKPerson.EmployeeNameC AS MKPSN,LastPerson.EmployeeNameC AS LastPSN "
        strSQL = strSQL & " From SysPrtFile LEFT JOIN MTDepartment ON SysPrtFile.DepartmentNo = MTDepartment.DepartmentNo"
        strSQL = strSQL & " LEFT JOIN MTEmployee as MKPerson ON SysPrtFile.MakingPersonNo = MKPerson.EmployeeNo"
        strSQL = strSQL & " LEFT JOIN MTEmployee as LastPerson ON SysPrtFile.LatestPersonNo = LastPerson.EmployeeNo"

        ' A TempletIdx of 0 or less lists every template type; TempletIdx=3 keeps only type 3.
        If iTempletIdx > 0 Then
            strSQL = G_objService.SB_AddSQLString(strSQL, " And TempletIdx=" & iTempletIdx)
        End If

        ' With CurrDepNo set and PrvOhterDep below 1, only rows with an empty DepartmentNo or the
        ' caller's department remain; quotes are doubled to keep the literal intact.
        If strCurrDepNo.Length > 0 And iOhterDep < 1 Then
            strSQL = G_objService.SB_AddSQLString(strSQL, "And (SysPrtFile.DepartmentNo='' Or SysPrtFile.DepartmentNo='" & strCurrDepNo.Replace("'", "''") & "')")
        End If

        ' Sorting by TempletIdx first groups the templates by type, then by OrderIdx and InnerName
        ' within each type.
        strSQL = strSQL & " Order By TempletIdx,OrderIdx,InnerName"

        rdPrtFile = G_objService.DB_ExecSelectSQL(strSQL)

        xmlDoc = New XmlDocument
        xmlNode = xmlDoc.CreateElement("SysPrtFile")

        iCnt = 0
        Do Until rdPrtFile.EOF
            ' EditFlag 10 is the value TempletDelete writes, so deleted templates drop out here.
            ' Only kept rows raise iCnt, which keeps the element names contiguous.
            If G_objService.SB_MyVal(rdPrtFile.Fields("EditFlag").Value) < 10 Then
                iCnt = iCnt + 1

                Dim xmlElmTemplet As XmlElement = xmlDoc.CreateElement("PrtFile" & Trim(iCnt))

                xmlAttr_Templet = xmlDoc.CreateAttribute("SysPrtFileID")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("SysPrtFileID").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("InnerName")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("InnerName").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("FileName")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("FileName").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("MKDate")
                xmlAttr_Templet.Value = CStr(G_objService.DB_MyDate(rdPrtFile.Fields("MakingDate").Value))
                If xmlAttr_Templet.Value.Length > 0 Then
                    xmlAttr_Templet.Value = Format(CDate(xmlAttr_Templet.Value), "yyyy-MM-dd HH:mm:ss")
                End If

                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("EditFlag")
                ' The raw EditFlag is passed on so the client can tell editable templates (1, the
                ' only value TempletSave and TempletDelete accept) from the others.
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("EditFlag").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("LTDate")
                xmlAttr_Templet.Value = CStr(G_objService.DB_MyDate(rdPrtFile.Fields("LatestDate").Value))
                If xmlAttr_Templet.Value.Length > 0 Then
                    xmlAttr_Templet.Value = Format(CDate(xmlAttr_Templet.Value), "yyyy-MM-dd HH:mm:ss")
                End If
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("MKPSN")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("MKPSN").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("LTPSN")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("LastPSN").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("DEP")
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("DepartmentNameC").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlAttr_Templet = xmlDoc.CreateAttribute("TypeIdx")
                ' TempletIdx goes out under the name TypeIdx.
                xmlAttr_Templet.Value = G_objService.SB_MyTrim(rdPrtFile.Fields("TempletIdx").Value)
                xmlElmTemplet.Attributes.SetNamedItem(xmlAttr_Templet)

                xmlNode.AppendChild(xmlElmTemplet)
            End If

            rdPrtFile.MoveNext()
        Loop
        rdPrtFile.Close()

        '加入节点记录数
        xmlAttr_Templet = xmlDoc.CreateAttribute("StdCnt")
        xmlAttr_Templet.Value = Trim(iCnt)
        xmlNode.Attributes.SetNamedItem(xmlAttr_Templet)
        xmlDoc.AppendChild(xmlNode)

        With context.Response
            .ContentType = "text/xml"
            .Expires = 0
            .Buffer = False
            .Write(xmlDoc.OuterXml)
            .End()
        End With

        Exit Sub

NOLIST_RETURN:
        G_objService.Sys_WriteDebug("RequestTempletList", Err.Description)
        If Not rdPrtFile Is Nothing AndAlso rdPrtFile.State = ObjectStateEnum.adStateOpen Then
            rdPrtFile.Close()
        End If

    End Sub

End Class
