' Sends template notifications for three warehouse events: a confirmed stock-in, a finished
' outbound, and a checked goods transfer. Each push method first loads the business record as a
' gate. It then runs SQL that walks from the customer through objects sharing its AffiliatedNo to
' employees and their WXMTUser OpenIDs. Rows are narrowed in code by comparing customer numbers,
' and each surviving row gets a four-part message sent through WXMain. SetService must first
' supply a connected SysServer, which every method then reads as G_objService. Problems with
' individual recipients go to Sys_WriteDebug, while ErrorMessage only reports a record that failed
' to load.
Imports System.Text

Imports CalvoBex
Imports ADODB
Imports Fennoza.AWWeiXin
''' <summary>
''' One instance can run several pushes after a single successful SetService, because the service
''' and template ID are shared by every method.
''' </summary>
Public Class WMSWeChatMsgPush
    Inherits SysBaseCargo

    ''' <summary>
    ''' Set only when LoadFromDB fails, and nothing here clears it, so after a later successful push
    ''' ErrorMessage can still return the earlier text.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Passed unchanged as the template argument of every WXSendTempletMsg call; being public,
    ''' callers may assign another ID before calling a push method.
    ''' </summary>
    Public strMsgTemplateID As String = "YOUR_WECHAT_TEMPLATE_ID"
    ''' <summary>
    ''' Stores the service only when DB_IsConnect is True; on False, G_objService keeps whatever it
    ''' held before, and later push calls use that value.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Only load failures reach this text; failed or throwing sends are written to the debug log
    ''' instead.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '确认后，微信通知已经入库
    Public Function MakeReceivedNotPush(ByVal lKeyID As Integer) As Boolean
    End Function
    Public Function MakeNotReceivedOnPush(ByVal lKeyID As Integer) As Boolean
    End Function

    '入库完成
    Public Function MakeInMainCompletePush(ByVal lKeyID As Integer) As Boolean
        Dim WMSInMain As New WMSInMain
        Dim objWX As New WXMain
        Dim objRec As Recordset
        Dim strAccessToken As String
        Dim strSQL As String = ""
        Dim strDetailURI As String = ""
        Dim bolIsInCustomer As Boolean
        Dim strMsgItem() As String
        Dim sbMsgItem As StringBuilder

        ' LoadFromDB serves as the gate: on False the error text is set and no token request,
        ' query or send happens. Only its return value is used, since the query below reads the
        ' tables directly.
        WMSInMain.SetService(G_objService)
        If WMSInMain.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "InMain装载错误！"
            Return False
        End If

        ' WXMain receives the same service before the token request and the sends that follow.
        objWX.SetService(G_objService)
        strAccessToken = objWX.WXSysAccessToken(1)
        ' Each send appends the row's InMainID to this base, so key 123 yields a link ending in
        ' SvcID=123.
        strDetailURI = "https://www.wms-portal.example/WeiXin/WX_WMS/WMS_MsgPush.html?PushType=WMS.InMainPush&SvcID="

        '发送到货入库的及时信息
        strSQL = "Select WMSInMain.InCustomerNo,ObjCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,InMainID,OrderBillID,CustomerCode,InvoiceCode,WXMTUser.OpenID,InMainCarNum," +
                    vbCrLf + "STUFF((Select ','+InItemMatch3No From  WMSInItem Where InMainID = WMSInMain.InMainID for xml path('')),1,1,'') As InItemMatch3No," +
                    vbCrLf + "STUFF((Select ','+InItemCargoName From  WMSInItem Where InMainID = WMSInMain.InMainID for xml path('')),1,1,'') As CargoName,InMainQty,ObjWH.Address,ObjWH.ObjectNameC As WHNameC,dbo.Fun_ConvertConst(8000805," & 2 & ") As PushStatus " +
                    vbCrLf + "From  WMSInMain" +
                    vbCrLf + "Inner join MTObject As ObjWH on WMSInMain.WareHouseNo = ObjWH.ObjectNo" +
                    vbCrLf + "Inner join MTObject As ObjCustomer on WMSInMain.InCustomerNo = ObjCustomer.ObjectNo" +
                    vbCrLf + "Inner Join MTObject As OjbEmp On OjbEmp.AffiliatedNo = ObjCustomer.AffiliatedNo" +
                    vbCrLf + "Inner Join MTEmployee On MTEmployee.MTCustomerNo = OjbEmp.ObjectNo" +
                    vbCrLf + "inner join WXMTUser on WXMTUser.StaffNo=MTEmployee.EmployeeNo" +
                    vbCrLf + "Where InMainID =" & lKeyID &
                    vbCrLf + "And WMSInMain.ConfirmFlag=1 And (SysType & Power(2,2))!=0 And (WMSStatus & Power(2," & 2 & "))!=0 " &
                    vbCrLf + "Group By WMSInMain.InCustomerNo,ObjCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,InMainID,OrderBillID,CustomerCode,InvoiceCode,WXMTUser.OpenID,InMainCarNum,InMainQty,ObjWH.Address,ObjWH.ObjectNameC"
        ' The query selects every WXMTUser tied by StaffNo to an MTEmployee whose MTCustomerNo is
        ' an MTObject sharing the in-customer's AffiliatedNo. It requires ConfirmFlag=1, SysType
        ' bit value 4 (Power(2,2)) and WMSStatus bit value 4, and Fun_ConvertConst gets the same
        ' index 2. STUFF over FOR XML PATH turns items A and B into ",A,B" and then "A,B";
        ' in-items are not grouped, so a repeated value appears twice.
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Group By leaves one row per distinct combination of its columns, so a user reached
        ' through two MTCustomerNo values gets a row and a message for each. An empty result sends
        ' nothing and still returns True.
        Do While Not objRec.EOF
            ' The Try covers one row: an exception while reading fields, formatting or sending is
            ' logged and the loop continues. MoveNext sits outside it, so a bad row cannot stall
            ' the loop, while a failure of DB_ExecSelectSQL itself reaches the caller.
            Try
                bolIsInCustomer = False
                ' The branches reduce to one rule: send when the trimmed MTCustomerNo equals
                ' AffiliatedNo or InCustomerNo. In this first branch those two are equal, so the
                ' single test covers both. Example: with InCustomerNo C01 and AffiliatedNo G01,
                ' MTCustomerNo G01 or C01 sends, and C02 does not.
                If G_objService.SB_MyTrim(objRec.Fields("InCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then bolIsInCustomer = True
                Else
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                        bolIsInCustomer = True
                    Else
                        If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("InCustomerNo").Value) Then bolIsInCustomer = True
                    End If
                End If
                If bolIsInCustomer Then

                    ' ReDim(3) makes a fresh four-slot array per row: heading, code, status text
                    ' from the query, and the multi-line body, in the order WXSendTempletMsg
                    ' receives them.
                    ReDim strMsgItem(3)
                    strMsgItem(0) = "仓储业务-入库"
                    strMsgItem(1) = G_objService.SB_MyTrim(objRec.Fields("CustomerCode").Value)
                    strMsgItem(2) = G_objService.SB_MyTrim(objRec.Fields("PushStatus").Value)

                    ' Every AppendLine ends its line with a line break, the last one included, so
                    ' the body finishes with a trailing newline.
                    sbMsgItem = New StringBuilder
                    sbMsgItem.AppendLine("客户号：" & G_objService.SB_MyTrim(objRec.Fields("InvoiceCode").Value))
                    sbMsgItem.AppendLine("品名：" & G_objService.SB_MyTrim(objRec.Fields("CargoName").Value))
                    ' The "#,##0.00" format turns 12345.5 into "12,345.50 KG" and 0 into "0.00
                    ' KG".
                    sbMsgItem.AppendLine("本次入库：" & G_objService.SB_MyVal(objRec.Fields("InMainQty").Value).ToString("#,##0.00") & " KG")
                    sbMsgItem.AppendLine("车号：" & G_objService.SB_MyTrim(objRec.Fields("InMainCarNum").Value))
                    ' Shows the comma-joined InItemMatch3No of every in-item of this record.
                    sbMsgItem.AppendLine("工厂：" & G_objService.SB_MyTrim(objRec.Fields("InItemMatch3No").Value))
                    sbMsgItem.AppendLine("验收仓库：" & G_objService.SB_MyTrim(objRec.Fields("WHNameC").Value) & "(" & G_objService.SB_MyTrim(objRec.Fields("Address").Value) & ")")
                    strMsgItem(3) = sbMsgItem.ToString

                    ' Sends with first argument 0 to the row's OpenID. A False result is logged
                    ' with WXMain's ErrorMessage and leaves the method's return value unchanged.
                    If Not objWX.WXSendTempletMsg(0, strMsgTemplateID, G_objService.SB_MyTrim(objRec.Fields("OpenID").Value),
                                              strDetailURI & G_objService.SB_MyTrim(objRec.Fields("InMainID").Value), strMsgItem) Then
                        G_objService.Sys_WriteDebug("WX Templet Msg Error", objWX.ErrorMessage)
                    End If
                End If
            Catch ex As Exception
                G_objService.Sys_WriteDebug("WX Templet Msg", ex.Message)
            End Try

            objRec.MoveNext()
        Loop

        ' True means only that the record loaded, not that any message was sent.
        Return True
    End Function

    '配车完成
    Public Function MakeOutOrderHavePush(ByVal lKeyID As Integer) As Boolean
    End Function

    '单票出库完成
    Public Function MakeOutOrderSinglePush(ByVal lKeyID As Integer) As Boolean
    End Function

    '全部出库完成
    Public Function MakeOutOrderOverPush(ByVal lKeyID As Integer, Optional ByVal lPushType As Integer = 5) As Boolean
        Dim WMSOutPreMain As New WMSOutPreMain
        Dim objWX As New WXMain
        Dim objRec As Recordset
        Dim strAccessToken As String
        Dim strSQL As String = ""
        Dim strDetailURI As String = ""
        Dim bolIsToCustomer As Boolean
        Dim strMsgItem() As String
        Dim sbMsgItem As StringBuilder

        ' Same gate as the stock-in push: a failed load sets the text and returns False before any
        ' query runs.
        WMSOutPreMain.SetService(G_objService)
        If WMSOutPreMain.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "OutPreMain装载错误！"
            Return False
        End If

        objWX.SetService(G_objService)
        strAccessToken = objWX.WXSysAccessToken(1)
        ' Completed per row with OutPreMainID, so every recipient gets a link to the same pre-out
        ' record.
        strDetailURI = "https://www.wms-portal.example/WeiXin/WX_WMS/WMS_MsgPush.html?PushType=WMS.OutOrderOverPush&SvcID="

        '发送出库信息
        strSQL = "Select WMSOutPreMain.PreOutCustomerNo,ObjCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,OutPreMainID,WMSOutPreMain.OrderBillID,InvoiceCode,OrderBillCode,TransportCode,BuyAgentName,OutPreMainCarNum,WXMTUser.OpenID," +
                    vbCrLf + "STUFF((Select ','+OutPreItemCargoName From  WMSOutPreItem Where OutPreMainID = WMSOutPreMain.OutPreMainID Group By OutPreItemCargoName for xml path('')),1,1,'') As CargoName," +
                    vbCrLf + "OutPreMainQuantity,ObjWH.Address,ObjWH.ObjectNameC,dbo.Fun_ConvertConst(8000805," & lPushType & ") As PushStatus" +
                    vbCrLf + "From  WMSOutPreMain" +
                    vbCrLf + "Inner join SvcOrderBill On WMSOutPreMain.OrderBillID=SvcOrderBill.OrderBillID" +
                    vbCrLf + "Inner join MTObject As ObjWH on WMSOutPreMain.WareHouseNo = ObjWH.ObjectNo" +
                    vbCrLf + "Inner join MTObject As ObjCustomer on WMSOutPreMain.PreOutCustomerNo = ObjCustomer.ObjectNo" + vbTab +
                    vbCrLf + "Inner Join MTObject As OjbEmp On OjbEmp.AffiliatedNo = ObjCustomer.AffiliatedNo" +
                    vbCrLf + "Inner Join MTEmployee On MTEmployee.MTCustomerNo= OjbEmp.ObjectNo" +
                    vbCrLf + "Inner join WXMTUser on WXMTUser.StaffNo=MTEmployee.EmployeeNo" +
                    vbCrLf + "Where OutPreMainID = " & lKeyID
        ' lPushType picks both the status bit and the status text. The default 5 also requires
        ' OutMainID > 0, and other values drop that condition. Power(2,lPushType) gives 32 for 5
        ' and 8 for 3, and Fun_ConvertConst receives the same number.
        If lPushType = 5 Then strSQL += vbCrLf + " And WMSOutPreMain.OutMainID >0"
        strSQL += vbCrLf + "And (SysType & Power(2,2))!=0 And (WMSStatus & Power(2," & lPushType & "))!=0 " +
                vbCrLf + "Group By WMSOutPreMain.PreOutCustomerNo,ObjCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,OutPreMainID,WMSOutPreMain.OrderBillID,InvoiceCode,OrderBillCode,TransportCode,BuyAgentName,OutPreMainCarNum,WXMTUser.OpenID,WXMTUser.StaffNo,OutPreMainQuantity,ObjWH.Address,ObjWH.ObjectNameC"
        ' Rows need a matching SvcOrderBill, and recipients come from objects sharing the
        ' PreOutCustomer's AffiliatedNo. Cargo names are grouped before STUFF, so each distinct
        ' name appears once. StaffNo is also grouped, so two staff sharing one OpenID give two
        ' rows.
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not objRec.EOF
            Try
                bolIsToCustomer = False
                ' Same rule as the stock-in push, with PreOutCustomerNo in place of InCustomerNo:
                ' send when MTCustomerNo equals AffiliatedNo or PreOutCustomerNo.
                If G_objService.SB_MyTrim(objRec.Fields("PreOutCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then bolIsToCustomer = True
                Else
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                        bolIsToCustomer = True
                    Else
                        If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("PreOutCustomerNo").Value) Then bolIsToCustomer = True
                    End If
                End If
                If bolIsToCustomer Then

                    ReDim strMsgItem(3)
                    strMsgItem(0) = "仓储业务-出库"
                    ' This push puts the order bill code in slot 1, where stock-in puts the
                    ' customer code.
                    strMsgItem(1) = G_objService.SB_MyTrim(objRec.Fields("OrderBillCode").Value)
                    strMsgItem(2) = G_objService.SB_MyTrim(objRec.Fields("PushStatus").Value)

                    sbMsgItem = New StringBuilder
                    ' InvoiceCode appears as the pick-up bill number here, and TransportCode fills
                    ' the customer-number line below.
                    sbMsgItem.AppendLine("提货单号：" & G_objService.SB_MyTrim(objRec.Fields("InvoiceCode").Value))
                    sbMsgItem.AppendLine("客户号：" & G_objService.SB_MyTrim(objRec.Fields("TransportCode").Value))
                    sbMsgItem.AppendLine("品名：" & G_objService.SB_MyTrim(objRec.Fields("CargoName").Value))
                    sbMsgItem.AppendLine("提货数量：" & G_objService.SB_MyVal(objRec.Fields("OutPreMainQuantity").Value).ToString("#,##0.00") & " KG")
                    sbMsgItem.AppendLine("提货人：" & G_objService.SB_MyTrim(objRec.Fields("BuyAgentName").Value))
                    sbMsgItem.AppendLine("提货车号：" & G_objService.SB_MyTrim(objRec.Fields("OutPreMainCarNum").Value))
                    sbMsgItem.AppendLine("提货仓库：" & G_objService.SB_MyTrim(objRec.Fields("ObjectNameC").Value) & "(" & G_objService.SB_MyTrim(objRec.Fields("Address").Value) & ")")
                    strMsgItem(3) = sbMsgItem.ToString

                    ' As in the stock-in push, a failed send is only logged and the loop goes on
                    ' to the next row.
                    If Not objWX.WXSendTempletMsg(0, strMsgTemplateID, G_objService.SB_MyTrim(objRec.Fields("OpenID").Value),
                                              strDetailURI & G_objService.SB_MyTrim(objRec.Fields("OutPreMainID").Value), strMsgItem) Then
                        G_objService.Sys_WriteDebug("WX Templet Msg Error", objWX.ErrorMessage)
                    End If
                End If
            Catch ex As Exception
                G_objService.Sys_WriteDebug("WX Templet Msg", ex.Message)
            End Try

            objRec.MoveNext()
        Loop

        ' True after the loop whether or not any row passed the filter or any send succeeded.
        Return True
    End Function

    '货转预出库完成
    Public Function MakeOutSaleOverPush(ByVal lKeyID As Integer) As Boolean
        ' Sends in two passes, each showing that side's customer number: first to staff of the transferring-out
        ' customer, then to staff of the receiving customer. Someone who matches in both passes
        ' gets two notices. Returns False only when the transfer record cannot be loaded.
        Dim objWMSOPOutSale As New WMSOPOutSale
        Dim objWX As New WXMain
        Dim objRec As Recordset
        Dim strAccessToken As String
        Dim strSQL As String = ""
        Dim strDetailURI As String = ""
        Dim bolIsToCustomer As Boolean
        Dim strMsgItem() As String
        Dim sbMsgItem As StringBuilder

        objWMSOPOutSale.SetService(G_objService)
        ' The transfer record must load before either pass runs; otherwise False is returned with
        ' the error text set.
        If objWMSOPOutSale.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "WMSOPOutSale装载数据错误！"
            Return False
        End If

        objWX.SetService(G_objService)
        strAccessToken = objWX.WXSysAccessToken(1)

        '发送货转信息
        strDetailURI = "https://www.wms-portal.example/WeiXin/WX_WMS/WMS_MsgPush.html?PushType=WMS.OutSaleOverPush&SvcID=" & lKeyID
        ' The from-side query requires CheckFlag=1, OutSaleID equal to the key, SysType bit 4 and
        ' WMSStatus bit 64 (Power(2,6)), with Fun_ConvertConst also given 6. ObjFather needs the
        ' from-customer's AffiliatedNo to exist as an MTObject, and employees are found through
        ' objects affiliated to it. OutPreMainID is grouped, so a transfer tied to several pre-out
        ' records yields one message per record and recipient, each with that record's quantity.
        strSQL = "Select CustomerFromNo,ObjFromCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,OutSaleCode,ObjFromCustomer.ObjectNameC As CustomerFromName,ObjToCustomer.ObjectNameC As CustomerToName,ObjWareHouse.ObjectNameC As WareHouseName," +
                vbCrLf + "WXMTUser.OpenID,ObjWareHouse.Address,STUFF((Select ','+OutPreItemCargoName From  WMSOutPreItem Where OutPreMainID = WMSOutPreMain.OutPreMainID Group By OutPreItemCargoName for xml path('')),1,1,'') As CargoName,OutPreMainQuantity," +
                vbCrLf + "dbo.Fun_ConvertConst(8000805," & 6 & ") As PushStatus" +
                vbCrLf + "From WMSOutPreMain " +
                vbCrLf + "Inner Join WMSOPOutSale On  WMSOPOutSale.OutPreMainID=WMSOutPreMain.OutPreMainID" +
                vbCrLf + "Inner Join MTObject As ObjFromCustomer On CustomerFromNo = ObjFromCustomer.ObjectNo" +
                vbCrLf + "Inner Join MTObject As ObjToCustomer On CustomerToNo = ObjToCustomer.ObjectNo" +
                vbCrLf + "Inner Join MTObject As ObjWareHouse On WareHouseToNo = ObjWareHouse.ObjectNo" +
                vbCrLf + "Inner Join MTObject As ObjFather On ObjFromCustomer.AffiliatedNo =ObjFather.ObjectNo" +
                vbCrLf + "Inner Join MTObject As OjbEmp On OjbEmp.AffiliatedNo = ObjFather.ObjectNo" +
                vbCrLf + "Inner Join MTEmployee On MTEmployee.MTCustomerNo = OjbEmp.ObjectNo" +
                vbCrLf + "inner join WXMTUser on WXMTUser.StaffNo=MTEmployee.EmployeeNo" +
                vbCrLf + "Where WMSOPOutSale.CheckFlag=1 And WMSOPOutSale.OutSaleID=" & lKeyID &
                vbCrLf + "And (SysType & Power(2,2))!=0 And (WMSStatus & Power(2," & 6 & "))!=0 " +
                vbCrLf + "Group By CustomerFromNo,ObjFromCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,WMSOutPreMain.OutPreMainID,OutSaleCode,ObjFromCustomer.ObjectNameC,ObjToCustomer.ObjectNameC,ObjWareHouse.ObjectNameC,WXMTUser.OpenID,ObjWareHouse.Address,OutPreMainQuantity"
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not objRec.EOF
            Try
                bolIsToCustomer = False
                ' Sends when MTCustomerNo equals the from-customer's AffiliatedNo or
                ' CustomerFromNo itself.
                If G_objService.SB_MyTrim(objRec.Fields("CustomerFromNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then bolIsToCustomer = True
                Else
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                        bolIsToCustomer = True
                    Else
                        If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("CustomerFromNo").Value) Then bolIsToCustomer = True
                    End If
                End If
                If bolIsToCustomer Then
                    ReDim strMsgItem(3)
                    strMsgItem(0) = "仓储业务-货转"
                    ' OutSaleCode fills slot 1 and also opens the body.
                    strMsgItem(1) = G_objService.SB_MyTrim(objRec.Fields("OutSaleCode").Value)
                    strMsgItem(2) = G_objService.SB_MyTrim(objRec.Fields("PushStatus").Value)

                    sbMsgItem = New StringBuilder
                    sbMsgItem.AppendLine("货转单号：" & G_objService.SB_MyTrim(objRec.Fields("OutSaleCode").Value))
                    sbMsgItem.AppendLine("客户号：" & G_objService.SB_MyTrim(objRec.Fields("CustomerFromNo").Value))
                    sbMsgItem.AppendLine("品名：" & G_objService.SB_MyTrim(objRec.Fields("CargoName").Value))
                    ' The quantity comes from the linked pre-out record of this row, formatted
                    ' like the other pushes.
                    sbMsgItem.AppendLine("本次货转：" & G_objService.SB_MyVal(objRec.Fields("OutPreMainQuantity").Value).ToString("#,##0.00") & " KG")
                    sbMsgItem.AppendLine("转出：" & G_objService.SB_MyTrim(objRec.Fields("CustomerFromName").Value))
                    sbMsgItem.AppendLine("转入：" & G_objService.SB_MyTrim(objRec.Fields("CustomerToName").Value))
                    sbMsgItem.AppendLine("存货仓库：" & G_objService.SB_MyTrim(objRec.Fields("WareHouseName").Value) & "(" & G_objService.SB_MyTrim(objRec.Fields("Address").Value) & ")")
                    strMsgItem(3) = sbMsgItem.ToString

                    ' The detail link already ends with lKeyID, so every recipient in both passes
                    ' gets the same link.
                    If Not objWX.WXSendTempletMsg(0, strMsgTemplateID, G_objService.SB_MyTrim(objRec.Fields("OpenID").Value),
                                              strDetailURI, strMsgItem) Then
                        G_objService.Sys_WriteDebug("WX Templet Msg Error", objWX.ErrorMessage)
                    End If
                End If
            Catch ex As Exception
                G_objService.Sys_WriteDebug("WX Templet Msg", ex.Message)
            End Try

            objRec.MoveNext()
        Loop

        ' The to-side query matches the from-side one, except that ObjFather is reached through
        ' ObjToCustomer.AffiliatedNo and CustomerToNo is selected. The code filter then compares
        ' against the receiving customer.
        strSQL = "Select CustomerToNo,ObjToCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,OutSaleCode,ObjFromCustomer.ObjectNameC As CustomerFromName,ObjToCustomer.ObjectNameC As CustomerToName,ObjWareHouse.ObjectNameC As WareHouseName," +
                vbCrLf + "WXMTUser.OpenID,ObjWareHouse.Address,STUFF((Select ','+OutPreItemCargoName From  WMSOutPreItem Where OutPreMainID = WMSOutPreMain.OutPreMainID Group By OutPreItemCargoName for xml path('')),1,1,'') As CargoName,OutPreMainQuantity," +
                vbCrLf + "dbo.Fun_ConvertConst(8000805," & 6 & ") As PushStatus" +
                vbCrLf + "From WMSOutPreMain " +
                vbCrLf + "Inner Join WMSOPOutSale On  WMSOPOutSale.OutPreMainID=WMSOutPreMain.OutPreMainID" +
                vbCrLf + "Inner Join MTObject As ObjFromCustomer On CustomerFromNo = ObjFromCustomer.ObjectNo" +
                vbCrLf + "Inner Join MTObject As ObjToCustomer On CustomerToNo = ObjToCustomer.ObjectNo" +
                vbCrLf + "Inner Join MTObject As ObjWareHouse On WareHouseToNo = ObjWareHouse.ObjectNo" +
                vbCrLf + "Inner Join MTObject As ObjFather On ObjToCustomer.AffiliatedNo =ObjFather.ObjectNo" +
                vbCrLf + "Inner Join MTObject As OjbEmp On OjbEmp.AffiliatedNo = ObjFather.ObjectNo" +
                vbCrLf + "Inner Join MTEmployee On MTEmployee.MTCustomerNo = OjbEmp.ObjectNo" +
                vbCrLf + "inner join WXMTUser on WXMTUser.StaffNo=MTEmployee.EmployeeNo" +
                vbCrLf + "Where WMSOPOutSale.CheckFlag=1 And WMSOPOutSale.OutSaleID=" & lKeyID &
                vbCrLf + "And (SysType & Power(2,2))!=0 And (WMSStatus & Power(2," & 6 & "))!=0 " +
                vbCrLf + "Group By CustomerToNo,ObjToCustomer.AffiliatedNo,MTEmployee.MTCustomerNo,WMSOutPreMain.OutPreMainID,OutSaleCode,ObjFromCustomer.ObjectNameC,ObjToCustomer.ObjectNameC,ObjWareHouse.ObjectNameC,WXMTUser.OpenID,ObjWareHouse.Address,OutPreMainQuantity"
        ' objRec now points at the second result; the first recordset was read to EOF.
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not objRec.EOF
            Try
                bolIsToCustomer = False
                ' Sends when MTCustomerNo equals the receiving customer's AffiliatedNo or
                ' CustomerToNo itself.
                If G_objService.SB_MyTrim(objRec.Fields("CustomerToNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then bolIsToCustomer = True
                Else
                    If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("AffiliatedNo").Value) Then
                        bolIsToCustomer = True
                    Else
                        If G_objService.SB_MyTrim(objRec.Fields("MTCustomerNo").Value) = G_objService.SB_MyTrim(objRec.Fields("CustomerToNo").Value) Then bolIsToCustomer = True
                    End If
                End If
                If bolIsToCustomer Then
                    ReDim strMsgItem(3)
                    strMsgItem(0) = "仓储业务-货转"
                    strMsgItem(1) = G_objService.SB_MyTrim(objRec.Fields("OutSaleCode").Value)
                    strMsgItem(2) = G_objService.SB_MyTrim(objRec.Fields("PushStatus").Value)

                    sbMsgItem = New StringBuilder
                    sbMsgItem.AppendLine("货转单号：" & G_objService.SB_MyTrim(objRec.Fields("OutSaleCode").Value))
                    ' The only body line that differs from the first pass.
                    sbMsgItem.AppendLine("客户号：" & G_objService.SB_MyTrim(objRec.Fields("CustomerToNo").Value))
                    sbMsgItem.AppendLine("品名：" & G_objService.SB_MyTrim(objRec.Fields("CargoName").Value))
                    sbMsgItem.AppendLine("本次货转：" & G_objService.SB_MyVal(objRec.Fields("OutPreMainQuantity").Value).ToString("#,##0.00") & " KG")
                    sbMsgItem.AppendLine("转出：" & G_objService.SB_MyTrim(objRec.Fields("CustomerFromName").Value))
                    sbMsgItem.AppendLine("转入：" & G_objService.SB_MyTrim(objRec.Fields("CustomerToName").Value))
                    sbMsgItem.AppendLine("存货仓库：" & G_objService.SB_MyTrim(objRec.Fields("WareHouseName").Value) & "(" & G_objService.SB_MyTrim(objRec.Fields("Address").Value) & ")")
                    strMsgItem(3) = sbMsgItem.ToString

                    If Not objWX.WXSendTempletMsg(0, strMsgTemplateID, G_objService.SB_MyTrim(objRec.Fields("OpenID").Value),
                                              strDetailURI, strMsgItem) Then
                        G_objService.Sys_WriteDebug("WX Templet Msg Error", objWX.ErrorMessage)
                    End If
                End If
            Catch ex As Exception
                G_objService.Sys_WriteDebug("WX Templet Msg", ex.Message)
            End Try

            objRec.MoveNext()
        Loop

        ' True once both passes finish, however many sends failed or matched.
        Return True
    End Function

End Class
