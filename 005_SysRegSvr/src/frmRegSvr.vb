' Runs a server registration dialog. On load it fills the two combo boxes, points the database URL
' at the machine's last IPv4 address and sets the identity type of every IIS application pool to
' 0. The test button probes up to three certificate hosts in a fixed order, then the database
' server's check page, then the local ADODB connection, then any pasted certificate text. Each
' result is kept in form-level flags and strings. The register button reads those flags, so the
' test has to run first; it then posts an XML description built from the probed data to the
' certificate host that answered and records the registration through G_objService.
Imports System.Windows.Forms
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports ADODB
Imports System.DirectoryServices

Public Class frmRegSvr
    '调试选项
    Private b_Debug As Boolean = False
    ''' <summary>
    ''' Set only by BtnTest_Click from TestDBSvrURL. For a company other than "TTCS", BtnReg_Click
    ''' blocks only when both this flag and b_CheckCertText are false.
    ''' </summary>
    Private b_CheckDBSvrURL As Boolean = False
    ''' <summary>
    ''' Must be true before BtnReg_Click goes on; only BtnTest_Click sets it, from TestDBConfig.
    ''' </summary>
    Private b_CheckDBConfig As Boolean = False
    ''' <summary>
    ''' True once a probed certificate host returns a non-empty HWCode; BtnTest_Click uses it to
    ''' decide whether to try the next host.
    ''' </summary>
    Private b_CheckCertSvrURL As Boolean = False
    ''' <summary>
    ''' Set by TestCertText. While true, IsMustCert returns false, so neither an unreachable
    ''' certificate host nor a failed SysRegServer call blocks registration.
    ''' </summary>
    Private b_CheckCertText As Boolean = False
    'CertService
    Private strCertServer As String = ""
    ''' <summary>
    ''' strDBSvrName, strDBSvrIP, strDBSvrHWCode and strDBSvrTime are filled from the SvrCheck reply
    ''' of the database server and copied into the registration XML by MakeSendXML. Each is only
    ''' overwritten when its attribute is present, so earlier values survive a reply that lacks
    ''' them.
    ''' </summary>
    Private strDBSvrName As String
    Private strDBSvrIP As String
    Private strDBSvrHWCode As String = ""
    Private strDBSvrTime As String = ""
    ''' <summary>
    ''' The order in which combo items are added fixes their indexes. Server type 0 is what
    ''' IsMustCert requires for certification, and the index is also sent as SvrType.
    ''' </summary>
    Private Sub frmRegSvr_Load(sender As Object, e As EventArgs) Handles Me.Load
        '类型初始化
        Me.cboSvrType.Items.Add("正式/业务数据库服务器")
        Me.cboSvrType.Items.Add("备份/测试数据库服务器")
        Me.cboSvrType.SelectedIndex = 0
        '类型初始化
        Me.cboRegType.Items.Add("正式版客户注册")
        Me.cboRegType.Items.Add("试用版客户注册")
        ' Moving from -1 to 0 raises cboRegType_SelectedIndexChanged, which unlocks and clears the
        ' company, day, branch and user fields.
        Me.cboRegType.SelectedIndex = 0
        '默认
        Me.txtDBSvrURL.Text = "http://" & GetLocalIP() & "/CargoWeb"
        '设置IIS应用池为隐式
        AllAppPoolSet()
    End Sub
    ''' <summary>
    ''' Checks run in order: company code length, then the database test flag, then (skipped for
    ''' "TTCS") the certificate requirements. After that it calls the certificate server, then
    ''' records the registration.
    ''' </summary>
    Private Sub BtnReg_Click(sender As System.Object, e As System.EventArgs) Handles BtnReg.Click
        '需编入验证程序
        '用于更新Registor中数据信息
        Dim strCompanyNo As String
        ' Trimmed and uppercased, so " ttcs" matches "TTCS" here. IsMustCert compares the raw text
        ' instead, so the same input still counts as requiring certification there.
        strCompanyNo = Trim(Me.txtCompanyID.Text).ToUpper
        '检验数据
        '四位有效的公司编码
        If Len(strCompanyNo) <> 4 Then
            ' The length is counted after trimming: " ab12 " becomes "AB12" and passes.
            MsgBox("请输入四位公司编号！", vbOKOnly, "软件注册")
            Exit Sub
        End If
        '测试数据库连接
        If Not b_CheckDBConfig Then
            MsgBox("请先进行数据库服务器连接测试！")
            Exit Sub
        End If
        '内部公司编号跳过
        If strCompanyNo <> "TTCS" Then
            '测试验证服务
            If (Not b_CheckCertText) And (Not b_CheckDBSvrURL) And (strCompanyNo <> "TTCS") Then
                ' Blocks only when both the pasted certificate and the database URL test have
                ' failed.
                MsgBox("请先测试数据库服务器验证地址！")
                Exit Sub
            End If
            '本地代码 CertSvr没有放到服务器相关号段
            If IsMustCert() And strCertServer.Length = 0 Then
                ' Reached when certification is required but none of the three hosts answered the
                ' last test.
                MsgBox("连接验证服务器错误,请检查当前服务器是否在线!")
                Exit Sub
            End If
        End If
        '执行注册
        Dim bResult As Boolean
        Me.Cursor = Cursors.WaitCursor
        Try
            bResult = SysRegServer(10, strCertServer, strCompanyNo)
            If IsMustCert() And Not bResult And Not b_CheckCertText Then
                MsgBox("验证服务器验证失败，请联系软件供应商!")
                ' The cursor is reset here because Exit Sub skips the reset after the Try block.
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' The Boolean result is not used; RegisterToDB shows its own success or failure
            ' message.
            RegisterToDB(strCompanyNo, txtDBSvrURL.Text)
        Catch ex As Exception
            MsgBox("程序注册失败!")
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    Private Function RegisterToDB(ByVal strCustomerNo As String, ByVal strDBURL As String) As Boolean
        Dim strData As String
        strData = Trim(strDBURL) & "," & CStr(Me.cboSvrType.SelectedIndex) & "," & _
                    Val(Me.txtUseBranch.Text) & "," & Val(Me.txtUseDay.Text) & "," & Format(Today, "yyyy-MM-dd")
        ' Only the exact string "TRUE" counts as success; any other reply shows the failure
        ' message and leaves the form open.
        If G_objService.Sys_GetSysPara(500000001, 0, strCustomerNo, strData) = "TRUE" Then
            MsgBox("程序注册成功完成!")
            Me.Close()
        Else
            MsgBox("程序注册失败!请检查数据连接等参数信息!")
        End If
    End Function
    ''' <summary>
    ''' Re-runs every check from scratch so that BtnReg_Click sees fresh flags. Database messages
    ''' build up in strMSG and are shown together at the end.
    ''' </summary>
    Private Sub BtnTest_Click(sender As System.Object, e As System.EventArgs) Handles BtnTest.Click
        '测试数据库服务器
        Me.Cursor = Cursors.WaitCursor
        ' strMSG2 receives the certificate probe errors; this handler does not display it.
        Dim strMSG As String = ""
        Dim strMSG2 As String = ""

        '测试验证服务器(最多测定3次)
        b_CheckCertSvrURL = False
        ' Hosts are tried in a fixed order and the first one to answer wins. The later probes run
        ' only while b_CheckCertSvrURL is still false.
        b_CheckCertSvrURL = TestCertSvrURL("cert.regvendor.example", strMSG2)
        If b_CheckCertSvrURL Then
            strCertServer = "cert.regvendor.example"
        End If
        If (Not b_CheckCertSvrURL) Then
            b_CheckCertSvrURL = TestCertSvrURL("www.regvendor.example", strMSG2)
            If b_CheckCertSvrURL Then
                strCertServer = "www.regvendor.example"
            End If
        End If
        If (Not b_CheckCertSvrURL) Then
            b_CheckCertSvrURL = TestCertSvrURL("cert.regbackup.example", strMSG2)
            If b_CheckCertSvrURL Then
                strCertServer = "cert.regbackup.example"
            End If
        End If
        '测试默认数据库服务器
        b_CheckDBSvrURL = TestDBSvrURL(strMSG)
        '测试数据库连接(本地)
        b_CheckDBConfig = TestDBConfig(strMSG)
        '如果已经验证过授权信息,则不再检查:
        TestCertText()
        If strMSG.Length > 0 Then
            MsgBox(strMSG)
        End If
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sends a GET to the URL in the text box plus "/SysMyCheck.aspx?RequestType=101" and reads
    ''' attributes from the root SvrCheck element of the reply. Success depends only on
    ''' strDBSvrHWCode being non-empty afterwards, so a value kept from an earlier run also counts.
    ''' </summary>
    Public Function TestDBSvrURL(ByRef strMSG As String) As Boolean
        '数据库服务器启动正常
        Try
            '注册DB取得传入参数
            Dim oResponseXML As System.Xml.XmlElement
            Dim oAttrib As System.Xml.XmlAttribute
            Dim strRequest As String
            Dim strResult As String
            strRequest = Me.txtDBSvrURL.Text & "/SysMyCheck.aspx?" & "RequestType=101"
            If b_Debug Then
                MsgBox("TestDBSvrURL-URL：" & strRequest)
            End If
            ' A malformed URL in the text box throws here; the outer Catch turns it into a
            ' message.
            Dim myUri As New Uri(strRequest)
            Dim myWebRequest As System.Net.WebRequest = System.Net.HttpWebRequest.Create(myUri)
            Dim myHttpWebRequest As System.Net.HttpWebRequest = CType(myWebRequest, System.Net.HttpWebRequest)
            Dim myHttpWebResponse As System.Net.HttpWebResponse
            ' 60000 ms, three times the 20-second limit used for the certificate hosts.
            myHttpWebRequest.Timeout = 60000       '60秒超时
            myHttpWebRequest.Method = "GET"
            myHttpWebResponse = CType(myHttpWebRequest.GetResponse(), System.Net.HttpWebResponse)
            'Get response stream.  
            Dim readStream As System.IO.StreamReader = Nothing
            Dim oXMLDOM As New System.Xml.XmlDocument
            ' With no resolver, DTDs or external entities in the reply are not fetched.
            oXMLDOM.XmlResolver = Nothing
            ' The Finally block closes the reader and the response even when reading fails; the
            ' exception then reaches the outer Catch.
            Try
                readStream = New System.IO.StreamReader(myHttpWebResponse.GetResponseStream(), _
                    System.Text.Encoding.GetEncoding("UTF-8"))
                strResult = readStream.ReadToEnd
            Finally
                If readStream IsNot Nothing Then readStream.Close()
                myHttpWebResponse.Close()
            End Try
            If b_Debug Then
                MsgBox("TestDBSvrURL-DBSvrXML：" & strResult)
            End If
            ' LoadXml throws on empty or malformed text, which the outer Catch reports.
            oXMLDOM.LoadXml(strResult)
            '解析返回值
            If oXMLDOM.InnerXml.Length > 0 Then
                ' A missing SvrCheck root returns Nothing, and the next line then throws inside
                ' the Try.
                oResponseXML = oXMLDOM.SelectSingleNode("SvrCheck")
                oAttrib = oResponseXML.Attributes.GetNamedItem("HWCode")
                If Not (oAttrib Is Nothing) Then
                    strDBSvrHWCode = oAttrib.InnerText
                End If
                oAttrib = oResponseXML.Attributes.GetNamedItem("HostName")
                If Not (oAttrib Is Nothing) Then
                    strDBSvrName = oAttrib.InnerText
                End If
                oAttrib = oResponseXML.Attributes.GetNamedItem("IPAddr")
                If Not (oAttrib Is Nothing) Then
                    strDBSvrIP = oAttrib.InnerText
                End If
                oAttrib = oResponseXML.Attributes.GetNamedItem("SvrTime")
                If Not (oAttrib Is Nothing) Then
                    strDBSvrTime = oAttrib.InnerText
                End If
                If strDBSvrHWCode.Length > 0 Then
                    strMSG = CvtMSGShow(strMSG, "数据库服务器验证地址测试成功！")
                    Return True
                Else
                    strMSG = CvtMSGShow(strMSG, "数据库服务器验证地址测试错误,数据库服务器硬件值为空！")
                End If
            Else
                strMSG = CvtMSGShow(strMSG, "数据库服务器验证地址测试错误！ (XML=" & strResult & ")")
                MsgBox("数据库服务器验证地址测试错误！ (XML=" & strResult & ")")
            End If
        Catch ex As Exception
            strMSG = CvtMSGShow(strMSG, "数据库服务器验证地址测试错误！(" & Err.Description & ")")
        End Try
        ' Every failure path ends here, so a failed test always clears the flag, even though the
        ' caller assigns it as well.
        Me.b_CheckDBSvrURL = False
        Return False
    End Function
    ''' <summary>
    ''' Opens the connection string returned by Sys_ConnString(0) and runs one query against
    ''' SystemSet. Success means only that the open and the query did not throw; no rows are
    ''' checked.
    ''' </summary>
    Public Function TestDBConfig(ByRef strMSG As String) As Boolean
        '测试DB连接配置
        '数据库服务器启动正常
        If b_Debug Then
            MsgBox("TestDBConfig-DB.CONFIG：" & G_objService.Sys_ConnString(0))
        End If
        Try
            Dim oConnection As ADODB.Connection
            Dim rstTemp As ADODB.Recordset = Nothing
            oConnection = New ADODB.Connection
            Try
                oConnection.Open(G_objService.Sys_ConnString(0))
                rstTemp = oConnection.Execute("Select * from SystemSet where SetIndex=10000")
            Finally
                ' Each object is closed only if it was actually opened, so a failure in Open or
                ' Execute cannot raise a second error here.
                If rstTemp IsNot Nothing AndAlso rstTemp.State <> ObjectStateEnum.adStateClosed Then rstTemp.Close()
                If oConnection.State <> ObjectStateEnum.adStateClosed Then oConnection.Close()
            End Try
            strMSG = CvtMSGShow(strMSG, "数据库服务器数据连接测试成功！")
            Return True
        Catch ex As Exception
            strMSG = CvtMSGShow(strMSG, "数据库服务器连接测试错误，请检查当前目录下DB.CONFIG文件！" & "(" & ex.Message & ")")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Looks up the pasted text through Sys_GetSysPara(8889, …) and splits the result on commas.
    ''' Item 1 must equal the uppercased company ID and item 2 must be a date less than 3 days from
    ''' today in either direction. A date 2 days back gives |2| &lt; 3 and passes; 3 days fails.
    ''' Every other outcome, including empty text, clears the flag.
    ''' </summary>
    Public Sub TestCertText()
        Dim strCert As String = Me.txtHWReg.Text
        '取证书验证结果
        If strCert.Length > 0 Then
            Dim strResult As String = G_objService.Sys_GetSysPara(8889, 0, strCert, "")
            If strResult.Length > 0 Then
                '证书存在则不再测试
                Dim strSvrFennozaOA As String = G_objService.SB_SeperateGetItem(strResult, 1, ",").ToUpper
                Dim dateSign As Date = G_objService.DB_MyDate(G_objService.SB_SeperateGetItem(strResult, 2, ","))
                Dim strSvrOA As String = Trim(txtCompanyID.Text).ToUpper
                If strSvrFennozaOA = strSvrOA And Math.Abs(DateDiff(DateInterval.Day, dateSign, Today)) < 3 Then
                    b_CheckCertText = True
                    Exit Sub
                End If
            End If
        End If
        b_CheckCertText = False
    End Sub
    ''' <summary>
    ''' Sends a GET to "/AWFennozaOA/SysMyCheck.aspx?RequestType=100" on the given host with a
    ''' 20-second timeout. It returns True only for a non-empty HWCode; a reply without HWCode
    ''' returns False and adds no message.
    ''' </summary>
    Public Function TestCertSvrURL(ByVal strSvr As String, ByRef strMSG As String) As Boolean
        '验证服务器启动正常
        Dim strCertHWCode As String = ""
        Try
            If b_Debug Then
                MsgBox("TestCertSvrURL-DBSvr：" & "HTTP://" & strSvr & "/AWFennozaOA/SysMyCheck.aspx?RequestType=100")
            End If
            Dim myUri As New Uri("HTTP://" & strSvr & "/AWFennozaOA/SysMyCheck.aspx?RequestType=100")
            Dim myWebRequest As System.Net.WebRequest = System.Net.HttpWebRequest.Create(myUri)
            Dim myHttpWebRequest As System.Net.HttpWebRequest = CType(myWebRequest, System.Net.HttpWebRequest)
            Dim myHttpWebResponse As System.Net.HttpWebResponse
            myHttpWebRequest.Timeout = 20000       '20秒超时
            myHttpWebRequest.Method = "GET"
            myHttpWebResponse = CType(myHttpWebRequest.GetResponse(), System.Net.HttpWebResponse)
            'Get response stream.  
            Dim readStream As New System.IO.StreamReader(myHttpWebResponse.GetResponseStream(), _
                System.Text.Encoding.GetEncoding("UTF-8"))
            Dim oXMLDOM As New System.Xml.XmlDocument
            oXMLDOM.XmlResolver = Nothing
            Dim oResponseXML As System.Xml.XmlElement
            Dim oAttrib As System.Xml.XmlAttribute
            Dim strResult = readStream.ReadToEnd
            readStream.Close()
            myHttpWebResponse.Close()
            If b_Debug Then
                MsgBox("TestCertSvrURL-DBSvrXML：" & strResult)
            End If
            oXMLDOM.LoadXml(strResult)
            '解析返回值
            If oXMLDOM.InnerXml.Length > 0 Then
                oResponseXML = oXMLDOM.SelectSingleNode("SvrCheck")
                oAttrib = oResponseXML.Attributes.GetNamedItem("HWCode")
                If Not (oAttrib Is Nothing) Then
                    strCertHWCode = oAttrib.InnerText
                End If
                If strCertHWCode.Length > 0 Then
                    Return True
                End If
            Else
                strMSG = CvtMSGShow(strMSG, "供应商验证服务器验证地址测试错误！ XML=" & strResult)
                MsgBox("供应商验证服务器验证地址测试错误！ XML=" & strResult)
            End If
        Catch ex As Exception
            strMSG = CvtMSGShow(strMSG, "供应商验证服务器验证地址测试错误！" & Err.Description)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Appends a message on a new line. "" plus "A" gives "A"; "A" plus "B" gives "A", CRLF, "B".
    ''' </summary>
    Private Function CvtMSGShow(ByVal strInit As String, ByVal strMSG As String) As String
        If strInit.Length > 0 Then
            strInit = strInit & vbCrLf & strMSG
        Else
            strInit = strMSG
        End If
        Return strInit
    End Function
    Private Function GetLocalIP() As String
        Dim strName As String = Dns.GetHostName()
        Dim MYIP As System.Net.IPHostEntry = System.Net.Dns.GetHostEntry(strName)
        Dim strResult As String = ""
        Dim myAddress As System.Net.IPAddress
        For Each myAddress In MYIP.AddressList
            If myAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                strResult = myAddress.ToString()
            End If
        Next
        Return strResult
    End Function
    ''' <summary>
    ''' Builds the request XML, sends it as a POST to RequestType=1000 on strCertSvr and returns
    ''' True only when the reply's ValidFlag equals 101. Any other value shows the server's ErrorMsg
    ''' if one is present. Exceptions and empty replies are logged through Sys_WriteDebug instead of
    ''' being shown.
    ''' </summary>
    Public Function SysRegServer(ByVal lTestValue As Integer, ByVal strCertSvr As String, ByVal strCompanyNo As String) As Boolean
        Try
            Dim oXMLSend As System.Xml.XmlDocument
            oXMLSend = New System.Xml.XmlDocument
            ' CInt(Val("")) gives 0, so empty branch or day fields are sent as 0.
            MakeSendXML(oXMLSend, lTestValue, strCompanyNo, Trim(txtDBSvrURL.Text), cboSvrType.SelectedIndex, CInt(Val(txtUseBranch.Text)), CInt(Val(txtUseDay.Text)))
            If b_Debug Then
                MsgBox("SysRegServer-SendXML：" & oXMLSend.InnerXml)
            End If
            Dim myUri As New Uri("HTTP://" & strCertSvr & "/AWFennozaOA/SysMyCheck.aspx?RequestType=1000")
            Dim myWebRequest As System.Net.HttpWebRequest = CType(System.Net.HttpWebRequest.Create(myUri), System.Net.HttpWebRequest)
            myWebRequest.Timeout = 20000       '20秒超时
            myWebRequest.Method = "POST"
            myWebRequest.ContentType = "application/x-www-form-urlencoded"
            ' ASCII encoding replaces non-ASCII characters, such as Chinese host names, with '?'.
            Dim byteArray As Byte() = System.Text.Encoding.ASCII.GetBytes(oXMLSend.InnerXml)
            ' ContentLength has to be set before GetRequestStream. It uses the byte count, which
            ' matches the character count only because the encoding is ASCII.
            myWebRequest.ContentLength = byteArray.Length
            ' Create a new string object to POST.  
            Dim newStream As System.IO.Stream = myWebRequest.GetRequestStream()
            newStream.Write(byteArray, 0, byteArray.Length)
            newStream.Close()
            ' Get response stream.  
            Dim myHttpWebResponse As System.Net.HttpWebResponse = CType(myWebRequest.GetResponse(), System.Net.HttpWebResponse)
            Dim readStream As New System.IO.StreamReader(myHttpWebResponse.GetResponseStream(), _
                System.Text.Encoding.GetEncoding("UTF-8"))
            Dim oXMLDOM As New System.Xml.XmlDocument
            oXMLDOM.XmlResolver = Nothing
            Dim strResult = readStream.ReadToEnd
            readStream.Close()
            myHttpWebResponse.Close()
            If b_Debug Then
                MsgBox("SysRegServer-RecvXML：" & strResult)
            End If
            oXMLDOM.LoadXml(strResult)
            '解析返回值
            If oXMLDOM.InnerXml.Length > 0 Then
                Dim oResponseXML As System.Xml.XmlElement
                Dim oAttrib As System.Xml.XmlAttribute
                oResponseXML = oXMLDOM.SelectSingleNode("SvrCheck")
                oAttrib = oResponseXML.Attributes.GetNamedItem("ValidFlag")
                If Not (oAttrib Is Nothing) Then
                    ' The flag is converted with SB_MyVal before CInt, so the comparison is
                    ' numeric and not textual.
                    Dim lValue As Integer = CInt(G_objService.SB_MyVal(oAttrib.InnerText))
                    If lValue = 101 Then
                        Return True
                    Else
                        oAttrib = oResponseXML.Attributes.GetNamedItem("ErrorMsg")
                        If Not (oAttrib Is Nothing) Then
                            Dim strMSG As String = oAttrib.InnerText
                            If strMSG.Length > 0 Then
                                MsgBox(strMSG)
                            End If
                        End If
                    End If
                End If
            Else
                G_objService.Sys_WriteDebug("SysRegServer0", "Return XML Empty!")
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SysRegServer1", ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Appends one SvrCheck root element to oXMLRet. It carries the form inputs, the database data
    ''' stored by TestDBSvrURL, this machine's name and IPv4 address, and the chosen certificate
    ''' host. A document can hold only one root, so oXMLRet must be empty; SysRegServer creates a
    ''' new one on each call.
    ''' </summary>
    Private Sub MakeSendXML(ByVal oXMLRet As System.Xml.XmlDocument, ByVal lTestValue As Integer, _
                       ByVal strCustomerNo As String, ByVal strSvrURL As String, ByVal lSvrType As Integer, _
                       ByVal lBranchCount As Integer, ByVal lUserDayCount As Integer)
        Dim oXMLChild As System.Xml.XmlElement
        Dim oAttribChide As System.Xml.XmlAttribute
        Dim oMyDns As System.Net.IPHostEntry
        oXMLChild = oXMLRet.CreateElement("SvrCheck")
        '参数
        oAttribChide = oXMLRet.CreateAttribute("TestValue")
        oAttribChide.InnerText = lTestValue.ToString
        oXMLChild.Attributes.Append(oAttribChide)
        '客户编号
        oAttribChide = oXMLRet.CreateAttribute("CustomerNo")
        oAttribChide.InnerText = strCustomerNo
        oXMLChild.Attributes.Append(oAttribChide)
        '服务器URL
        oAttribChide = oXMLRet.CreateAttribute("SvrURL")
        oAttribChide.InnerText = strSvrURL
        oXMLChild.Attributes.Append(oAttribChide)
        '服务器类型
        oAttribChide = oXMLRet.CreateAttribute("SvrType")
        oAttribChide.InnerText = CStr(lSvrType)
        oXMLChild.Attributes.Append(oAttribChide)
        '分公司数
        oAttribChide = oXMLRet.CreateAttribute("BranchCount")
        oAttribChide.InnerText = CStr(lBranchCount)
        oXMLChild.Attributes.Append(oAttribChide)
        '使用天数
        oAttribChide = oXMLRet.CreateAttribute("UserDayCount")
        oAttribChide.InnerText = CStr(lUserDayCount)
        oXMLChild.Attributes.Append(oAttribChide)
        '数据库服务器名称
        oAttribChide = oXMLRet.CreateAttribute("DBSvrName")
        oAttribChide.InnerText = strDBSvrName
        oXMLChild.Attributes.Append(oAttribChide)
        '数据库服务器IP
        oAttribChide = oXMLRet.CreateAttribute("DBSvrIP")
        oAttribChide.InnerText = strDBSvrIP
        oXMLChild.Attributes.Append(oAttribChide)
        '数据库服务器硬件地址
        oAttribChide = oXMLRet.CreateAttribute("DBSvrHWCode")
        oAttribChide.InnerText = strDBSvrHWCode
        oXMLChild.Attributes.Append(oAttribChide)
        '数据库服务器时间
        oAttribChide = oXMLRet.CreateAttribute("DBSvrTime")
        oAttribChide.InnerText = strDBSvrTime
        oXMLChild.Attributes.Append(oAttribChide)
        '当前服务器名称
        Dim strName As String = Dns.GetHostName()
        oMyDns = Dns.GetHostEntry(strName)
        Dim strResult As String = oMyDns.HostName.ToString()
        oAttribChide = oXMLRet.CreateAttribute("CurrSvrName")
        oAttribChide.InnerText = strResult
        oXMLChild.Attributes.Append(oAttribChide)
        '当前服务器IP地址
        oAttribChide = oXMLRet.CreateAttribute("CurrSvrIP")
        ' Reuses the entry resolved just above instead of looking the name up again.
        oAttribChide.InnerText = GetLocalIP(oMyDns)
        oXMLChild.Attributes.Append(oAttribChide)
        '验证服务器
        oAttribChide = oXMLRet.CreateAttribute("CertServer")
        oAttribChide.InnerText = strCertServer
        oXMLChild.Attributes.Append(oAttribChide)
        oXMLRet.AppendChild(oXMLChild)
    End Sub
    ''' <summary>
    ''' True only when no recent certificate text was accepted, the raw company text is not exactly
    ''' "TTCS" and the server type is index 0. For example, choosing the backup type (index 1)
    ''' returns False.
    ''' </summary>
    Public Function IsMustCert() As Boolean
        '软件中心服务器必须链接CERT服务器
        If (Not b_CheckCertText) And Me.txtCompanyID.Text <> "TTCS" And _
            Me.cboSvrType.SelectedIndex = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Index 0 unlocks the fields and clears them for manual entry. Index 1 locks them and fills
    ''' trial values, including company "TTCS" and server type 1, which together make IsMustCert
    ''' false. Index 2 sets the same values but leaves the server type unlocked and unchanged.
    ''' </summary>
    Private Sub cboRegType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboRegType.SelectedIndexChanged
        Select Case cboRegType.SelectedIndex
            Case 0          '正式版注册
                UnLockControl(Me.txtCompanyID)
                UnLockControl(Me.txtUseDay)
                UnLockControl(Me.txtUseBranch)
                UnLockControl(Me.txtUseUser)
                UnLockControl(Me.cboSvrType)
                '默认值
                Me.cboSvrType.SelectedIndex = 0
                Me.txtCompanyID.Text = ""
                Me.txtUseDay.Text = ""
                Me.txtUseBranch.Text = ""
                Me.txtUseUser.Text = ""
            Case 1          '试用版注册
                LockControl(Me.txtCompanyID)
                LockControl(Me.txtUseDay)
                LockControl(Me.txtUseBranch)
                LockControl(Me.txtUseUser)
                LockControl(Me.ChkLocalNet)
                LockControl(Me.cboSvrType)
                '默认值
                Me.cboSvrType.SelectedIndex = 1     '备份服务器
                Me.txtCompanyID.Text = "TTCS"
                Me.txtUseDay.Text = "0"
                Me.txtUseBranch.Text = "0"
                Me.txtUseUser.Text = "10"
            Case 2          '开发版注册
                LockControl(Me.txtCompanyID)
                LockControl(Me.txtUseDay)
                LockControl(Me.txtUseBranch)
                LockControl(Me.txtUseUser)
                LockControl(Me.ChkLocalNet)
                '默认
                Me.txtCompanyID.Text = "TTCS"
                Me.txtUseDay.Text = "0"
                Me.txtUseBranch.Text = "0"
                Me.txtUseUser.Text = "10"
        End Select
    End Sub
    Private Sub Label12_Click(sender As Object, e As EventArgs) Handles Label12.Click

    End Sub
    ''' <summary>
    ''' Double-clicking the label opens frmDateLimit as a modal dialog.
    ''' </summary>
    Private Sub Label12_DoubleClick(sender As Object, e As EventArgs) Handles Label12.DoubleClick
        '注册时间限制
        Dim objLimit As frmDateLimit
        objLimit = New frmDateLimit
        objLimit.ShowDialog()
    End Sub

    ''' <summary>
    ''' Walks the child entries of the local IIS AppPools directory and commits AppPoolIdentityType
    ''' 0 on each. Any exception, for example no IIS or no rights, is swallowed. Pools reached
    ''' before the error keep the change and the rest are left as they were.
    ''' </summary>
    Private Sub AllAppPoolSet()
        Dim ouMachine, ouApplication As DirectoryEntry
        Dim strPool As String = "IIS://localhost/W3SVC/AppPools"
        ouMachine = New DirectoryEntry(strPool)
        Try
            For Each ouApplication In ouMachine.Children
                ouApplication.InvokeSet("AppPoolIdentityType", 0)  '改为指定用户：3；内置系统账户：0；
                ouApplication.CommitChanges()
                ouApplication.Close()
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Switches the default URL between localhost and this machine's last IPv4 address; any manual
    ''' edit is overwritten.
    ''' </summary>
    Private Sub chkLocal_CheckedChanged(sender As Object, e As EventArgs) Handles chkLocal.CheckedChanged
        If Me.chkLocal.Checked Then
            Me.txtDBSvrURL.Text = "http://localhost/CargoWeb"
        Else
            Me.txtDBSvrURL.Text = "http://" & GetLocalIP() & "/CargoWeb"
        End If
    End Sub
    ''' <summary>
    ''' Same rule as the parameterless GetLocalIP: the last IPv4 address of the given entry wins,
    ''' and "" is returned if there is none.
    ''' </summary>
    Private Function GetLocalIP(ByVal MYIP As System.Net.IPHostEntry) As String
        Dim strResult As String = ""
        Dim myAddress As System.Net.IPAddress
        For Each myAddress In MYIP.AddressList
            If myAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                strResult = myAddress.ToString()
            End If
        Next
        Return strResult
    End Function
End Class
