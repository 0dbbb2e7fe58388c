' Carries interface calls between this system and outside parties. EDIReceive holds a request, and
' EDIExecMethod finds the valid SysEDIOpMTType definition for its Method. It then either posts
' form fields to the definition's URL and reads the reply into an EDIResult, or accepts the call
' directly when no URL is set. After a success, delivery-bill methods mark the bill in TrkCarBill,
' and each call that finds a definition is logged through SysEDIOpMain.MakeEDIResult. EDIExecHis
' rebuilds a request from a history row and runs it again. The database work goes through
' G_objService, which SetService supplies.
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Global.Fennoza.SysInterface

    ''' <summary>
    ''' 接口调用的参数：方法 Method（SysEDIOpMTType.EDIOpMethod）、客户 ClientNo、键 KeyID/MainKey/FlowNo、业务数据 DataContent、备注 Note。
    ''' </summary>
    Public Class EDIReceive
        Inherits CalvoBex.SysBaseCargo
        Public Property Method As String = ""
        Public Property ClientNo As String = ""
        Public Property KeyID As String = ""
        Public Property MainKey As String = ""
        Public Property FlowNo As String = ""
        Public Property DataContent As String = ""
        Public Property Note As String = ""

        Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
            Return G_SetService(objSvc)
        End Function
    End Class

    ''' <summary>
    ''' 接口调用的结果：成功 OK、错误码 ErrorCode、错误信息 ErrorMessage、对方返回的数据 Data。
    ''' </summary>
    Public Class EDIResult
        Public Property OK As Boolean = False
        Public Property ErrorCode As String = ""
        Public Property ErrorMessage As String = ""
        Public Property Data As String = ""

        '本系统接口（SysAllApi）的返回 JSON
        Public Function MakeResult() As String
            ' The anonymous type's member names become the JSON keys: OK, ErrorCode, ErrorMessage
            ' and Data.
            Return JsonConvert.SerializeObject(New With {.OK = OK, .ErrorCode = ErrorCode, .ErrorMessage = ErrorMessage, .Data = Data})
        End Function

        '对外 API（SysApi）的返回 JSON：status 1 成功，0 失败
        Public Function MakeResult_Api(ByVal lStatus As Integer) As String
            ' Uses lowercase keys, and status is whatever the caller passes rather than OK. For
            ' example, MakeResult_Api(1) gives {"status":1,"code":"","message":"","data":""} for a
            ' default result.
            Return JsonConvert.SerializeObject(New With {.status = lStatus, .code = ErrorCode, .message = ErrorMessage, .data = Data})
        End Function
    End Class

    ''' <summary>
    ''' 接口执行：按 Method 找 SysEDIOpMTType 的有效定义。定义有发送地址 MTSendURL 时，把参数与数据（DataContent，
    ''' 为空时取 MTSendParaData 的 Select 按 @KeyID/@MainKey/@FlowNo/@ClientNo 查得的行）POST 给对方，按其返回定结果；
    ''' 无发送地址的（对方调入本系统的）收下。每次调用记入 SysEDIOpMain/SysEDIOpHis（EDIType = EDIOpTypeIdx）。
    ''' </summary>
    Public Class EDIInterface
        Inherits CalvoBex.SysBaseCargo
        Private strErrorMsg As String = ""

        Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
            Return G_SetService(objSvc)
        End Function

        Public ReadOnly Property ErrorMessage() As String
            Get
                Return strErrorMsg
            End Get
        End Property

        Public Function EDIExecMethod(ByVal oRec As EDIReceive, ByRef oRet As EDIResult) As Boolean
            ' ByRef, so a caller that passes Nothing receives the new result object.
            If oRet Is Nothing Then oRet = New EDIResult
            ' The method name is escaped with SB_FormatSQLString. When several valid rows match,
            ' only Rows(0) is used.
            Dim tbDef As DataTable = G_objService.DB_ExecSelectSQLTable("Select * From SysEDIOpMTType Where ValidFlag=1 And EDIOpMethod='" & G_objService.SB_FormatSQLString(oRec.Method) & "'", False)
            If tbDef Is Nothing OrElse tbDef.Rows.Count = 0 Then
                oRet.OK = False
                ' Returns before the logging step, so an undefined method leaves no SysEDIOpMain
                ' record.
                oRet.ErrorCode = "002"
                oRet.ErrorMessage = "接口方法未定义:" & oRec.Method
                strErrorMsg = oRet.ErrorMessage
                Return False
            End If
            Dim rDef As DataRow = tbDef.Rows(0)
            Dim strURL As String = G_objService.SB_MyTrim(rDef("MTSendURL"))
            Dim strData As String = oRec.DataContent
            Try
                If strURL.Length > 0 Then
                    Dim strParaData As String = G_objService.SB_MyTrim(rDef("MTSendParaData"))
                    ' The definition's query runs only when the caller sent no data and
                    ' MTSendParaData starts with "select" in any case. Placeholders are replaced
                    ' case-insensitively by quoted, escaped values; for example, "ID=@KeyID" with
                    ' KeyID 15 becomes "ID='15'".
                    If strData.Length = 0 AndAlso strParaData.StartsWith("select", StringComparison.OrdinalIgnoreCase) Then
                        For Each kv As String() In {({"@KeyID", oRec.KeyID}), ({"@MainKey", oRec.MainKey}), ({"@FlowNo", oRec.FlowNo}), ({"@ClientNo", oRec.ClientNo})}
                            strParaData = Replace(strParaData, kv(0), "'" & G_objService.SB_FormatSQLString(kv(1)) & "'", , , CompareMethod.Text)
                        Next
                        ' Json.NET turns the DataTable into a JSON array with one object per row,
                        ' and that array is sent as data_content.
                        strData = JsonConvert.SerializeObject(G_objService.DB_ExecSelectSQLTable(strParaData, False))
                    End If
                    Dim nv As New System.Collections.Specialized.NameValueCollection
                    nv("Method") = oRec.Method
                    nv("ClientID") = oRec.ClientNo
                    nv("KeyID") = oRec.KeyID
                    nv("MainKey") = oRec.MainKey
                    ' FlowNo is sent as ObjectNo and ClientNo as ClientID; the login pair comes
                    ' from the definition row.
                    nv("ObjectNo") = oRec.FlowNo
                    nv("Uid") = G_objService.SB_MyTrim(rDef("MTEDIUid"))
                    nv("Pwd") = G_objService.SB_MyTrim(rDef("MTEDIPwd"))
                    nv("data_content") = strData
                    Dim wc As New System.Net.WebClient
                    ' MTSendParaOther is appended to the URL. UploadValues posts the fields
                    ' form-encoded, and the reply bytes are decoded as UTF-8.
                    oRet.Data = Encoding.UTF8.GetString(wc.UploadValues(strURL & G_objService.SB_MyTrim(rDef("MTSendParaOther")), nv))
                    Dim oReply As JObject = Nothing
                    ' Only a reply starting with "{" is parsed. Any other reply, including an
                    ' empty one, or a JSON reply without an OK key, counts as success, and the raw
                    ' text stays in Data. For example, {"OK":false,"ErrorMessage":"x"} gives OK
                    ' False with message "x".
                    If oRet.Data.TrimStart().StartsWith("{") Then oReply = JObject.Parse(oRet.Data)
                    oRet.OK = (oReply Is Nothing OrElse oReply("OK") Is Nothing OrElse CBool(oReply("OK")))
                    If oReply IsNot Nothing AndAlso oReply("ErrorCode") IsNot Nothing Then oRet.ErrorCode = CStr(oReply("ErrorCode"))
                    If oReply IsNot Nothing AndAlso oReply("ErrorMessage") IsNot Nothing Then oRet.ErrorMessage = CStr(oReply("ErrorMessage"))
                    If oReply IsNot Nothing AndAlso oReply("Data") IsNot Nothing Then oRet.Data = oReply("Data").ToString()
                Else
                    oRet.OK = True
                End If
            Catch ex As Exception
                ' Any exception, whether from the query, the network or JSON parsing, gives code
                ' 003. The call is still logged below.
                oRet.OK = False
                oRet.ErrorCode = "003"
                oRet.ErrorMessage = ex.Message
            End Try

            '送货单推送、弃审：运单 CarAirSeaType 记为 1 已推送、2 已弃审
            If oRet.OK Then
                Select Case oRec.Method
                    ' KeyID goes through Val, so a non-numeric KeyID updates bill 0.
                    Case "TMS.SetDeliverybill" : G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarAirSeaType=1 Where TrkCarBillID=" & CInt(Val(oRec.KeyID)), False)
                    Case "TMS.DleDeliverybill" : G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarAirSeaType=2 Where TrkCarBillID=" & CInt(Val(oRec.KeyID)), False)
                End Select
            End If

            Dim oOpMain As New Fennoza.AWSysPrevlige.SysEDIOpMain
            oOpMain.SetService(G_objService)
            ' Logs status 1 or 0, KeyID as a number or -1 when it is not numeric, FlowNo as the
            ' key (or MainKey when FlowNo is empty), and strData, which is the data actually sent,
            ' including any query result.
            oOpMain.MakeEDIResult(CInt(G_objService.SB_MyVal(rDef("EDIOpTypeIdx"))), True, If(oRet.OK, 1, 0), oRet.ErrorMessage, If(IsNumeric(oRec.KeyID), CInt(Val(oRec.KeyID)), -1), -1, If(oRec.FlowNo.Length > 0, oRec.FlowNo, oRec.MainKey), strData, oRec.Note)
            strErrorMsg = oRet.ErrorMessage
            Return oRet.OK
        End Function

        '按历史记录（SysEDIOpHis）重做一次调用，数据用 strMyData
        Public Function EDIExecHis(ByVal lMyEDIOpHisID As Integer, ByVal strMyData As String) As Boolean
            ' Joins the history row to its main record, and that record to its method type through
            ' EDIType = EDIOpTypeIdx.
            Dim tb As DataTable = G_objService.DB_ExecSelectSQLTable("Select SysEDIOpMTType.EDIOpMethod,SysEDIOpMain.MainID,SysEDIOpHis.HisKey1,SysEDIOpHis.HisNote From SysEDIOpHis,SysEDIOpMain,SysEDIOpMTType Where SysEDIOpHis.EDIOpMainID=SysEDIOpMain.EDIOpMainID And SysEDIOpMain.EDIType=SysEDIOpMTType.EDIOpTypeIdx And SysEDIOpHis.EDIOpHisID=" & lMyEDIOpHisID, False)
            If tb Is Nothing OrElse tb.Rows.Count = 0 Then
                strErrorMsg = "未找到接口记录!"
                Return False
            End If
            Dim oRec As New EDIReceive
            oRec.Method = G_objService.SB_MyTrim(tb.Rows(0)("EDIOpMethod"))
            ' MainID becomes KeyID and HisKey1 becomes FlowNo, so the rerun can mark the delivery
            ' bill again and is logged as a new call.
            oRec.KeyID = G_objService.SB_MyTrim(tb.Rows(0)("MainID"))
            oRec.FlowNo = G_objService.SB_MyTrim(tb.Rows(0)("HisKey1"))
            oRec.Note = G_objService.SB_MyTrim(tb.Rows(0)("HisNote"))
            oRec.DataContent = strMyData
            ' The EDIResult is discarded; the caller gets only the Boolean and ErrorMessage.
            Return EDIExecMethod(oRec, New EDIResult)
        End Function
    End Class

End Namespace
