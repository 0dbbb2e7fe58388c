' Fills an XML print node with numbered, labelled fields for transport and CRM documents. Each
' record is read either with a hand-built SQL query through G_objService or by loading a SelveLio
' business object by key. Each Get* function takes the shared XmlDocument and node, looks up one
' record and passes every value to GetXMLOneField with a slot number and a label, so the output
' layout rests on those slot numbers. Values come from row 0 only, and when a query returns no
' rows the matching slots are not written. A table of incident event names lets chkstr turn a bit
' mask into text, and getdate formats a date while blanking a sentinel value.
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports CalvoBex
Imports LanleTec


''' <summary>
''' AcdEvent, declared just below, is indexed by bit position: entry k is the name used when bit k
''' (value 2^k) is set in the mask that chkstr decodes.
''' </summary>
Module modSvcObl

#Region "运力"
    '订单备注.事件名称;
    Public AcdEvent() As String = New String() {"短缺", "破损", "窜货", "拆托", "混装", "错发(送)", "窜货", "外包装不符", "车况不符", "提货迟到", "冒签回单", "回单迟到1天", "回单迟到2天", "回单迟到3天及以上", "送货迟到1天", "送货迟到2天", "送货迟到3天及以上", "环保", "泄露", "人伤", "交通事故", "仓库问题", "在途信息不符", "未满足客户指标", "司机押运员行为不符合要求"}

#End Region

#Region "项函数"

    ''' <summary>
    ''' Writes slots 0 to 23 for one transport item whose TrkTransItemID is lMainKey; Index and
    ''' strAttachSQL are not read here.
    ''' </summary>
    Public Function GetTMSTransItem(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean

        '获取数据
        Dim strSql As String = ""
        Dim odsData As DataTable = Nothing
        strSql = ""

        ' The SQL text is built line by line with CRLF and tab separators, and the blank entries
        ' only add whitespace between the column groups.
        strSql += vbCrLf + "Select"
        strSql += vbCrLf + vbTab + "TrkCarBill.CarBillFlowNo"
        strSql += vbCrLf + vbTab + ",CustomerNo.ObjectNameC"
        strSql += vbCrLf + vbTab + ",SvcOrderCustomer.FixArriveDate"
        strSql += vbCrLf + vbTab + ",SvcOrderBill.OrderBillCode"
        strSql += vbCrLf + vbTab + ",ConsigneeNo.AddressName"
        strSql += vbCrLf + vbTab + ",FixConsigneeNo.ObjectNameC as FixConsigneeNo"
        strSql += vbCrLf + vbTab + ",ConsigneeNo.OtherNote"
        strSql += vbCrLf + vbTab + ",SvcOrderCustomer.CustomerCode"
        strSql += vbCrLf + vbTab + ",SvcOrderShipper.Consignee"
        strSql += vbCrLf + vbTab + ",SvcOrderShipper.ActConsigneeNo"
        strSql += vbCrLf + vbTab + ",SvcOrderShipper.ConsigneeTel"
        strSql += vbCrLf + vbTab + ""
        strSql += vbCrLf + vbTab + ",MTMaterial.MaterialNameC"
        strSql += vbCrLf + vbTab + ",TrkCargoItem.UnNo"
        strSql += vbCrLf + vbTab + ",TrkTransItem.TransItemQty"
        strSql += vbCrLf + vbTab + ",TrkTransItem.TransItemWT"
        strSql += vbCrLf + vbTab + ",TrkTransItem.TransItemVol"
        strSql += vbCrLf + vbTab + ",WMSMTPackage.MinCount"
        strSql += vbCrLf + vbTab + ""
        strSql += vbCrLf + vbTab + ",TrkCargoItem.CargoItemCodeNo"
        strSql += vbCrLf + vbTab + ",DriverNo.EmployeeNameC"
        strSql += vbCrLf + vbTab + ",TrkCarBill.DriverNo"
        strSql += vbCrLf + vbTab + ",TrkCarBill.DriverMobile"
        strSql += vbCrLf + vbTab + ",TrkCarBill.ReceiptCode"
        strSql += vbCrLf + vbTab + ",TrkCarBill.CarCode"
        strSql += vbCrLf + vbTab + ",TrkCarBill.carbillCode"
        strSql += vbCrLf + vbTab + ",TrkCarBill.CarPreDepartDate"
        strSql += vbCrLf + vbTab + ",SvcOrderNode.OrderNode4Date"
        strSql += vbCrLf + vbTab + ",TrkCarBill.CarBillNote"
        strSql += vbCrLf + "From "
        strSql += vbCrLf + vbTab + "TrkCarBill "
        ' Every Inner Join must find a match (car bill, trans bill, cargo item, order, customer,
        ' shipper, carrier object, material, package, customer object), or the query returns no
        ' row and no slot is written.
        strSql += vbCrLf + vbTab + "Inner Join TrkTransBill on TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
        strSql += vbCrLf + vbTab + "Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
        strSql += vbCrLf + vbTab + "Inner Join TrkCargoItem On TrkTransItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
        strSql += vbCrLf + vbTab + "Inner Join SvcOrderBill On TrkCargoItem.OrderBillID = SvcOrderBill.OrderBillID"
        strSql += vbCrLf + vbTab + "Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
        strSql += vbCrLf + vbTab + "Inner Join SvcOrderShipper On SvcOrderBill.OrderShipperID = SvcOrderShipper.OrderShipperID"
        ' The consignee address, driver, order node and fixed consignee are Left Joins, so a
        ' missing link only leaves those columns null. An order node with several rows gives
        ' several result rows, and only the first is used.
        strSql += vbCrLf + vbTab + "Left Join TsObjAddress As ConsigneeNo On SvcOrderShipper.ConsigneeNo = ConsigneeNo.ObjAddressID"
        strSql += vbCrLf + vbTab + "Inner Join MTObject On TrkCarBill.TruckCarrierNo = MTObject.ObjectNo"
        strSql += vbCrLf + vbTab + "Inner Join MTMaterial On TrkCargoItem.TrkCargoNo = MTMaterial.MaterialNo"
        strSql += vbCrLf + vbTab + "Inner Join WMSMTPackage On MTMaterial.WMSPackageID = WMSMTPackage.WMSPackageID"
        strSql += vbCrLf + vbTab + "Inner Join MTObject As CustomerNo On SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo"
        strSql += vbCrLf + vbTab + "Left Join MTEmployee As DriverNo On TrkCarBill.DriverNo = DriverNo.EmployeeNo"
        strSql += vbCrLf + vbTab + "Left join SvcOrderNode ON TrkCarBill.TrkCarBillID = SvcOrderNode.TrkCarBillID"
        strSql += vbCrLf + vbTab + " Left Join MTObject As FixConsigneeNo On SvcOrderCustomer.FixConsigneeNo = FixConsigneeNo.ObjectNo"
        strSql += vbCrLf + "Where"
        ' lMainKey is an Integer, so it is concatenated as plain digits with no quoting.
        strSql += vbCrLf + vbTab + "TrkTransItem.TrkTransItemID=" & lMainKey

        odsData = G_objService.DB_ExecSelectSQLTable(strSql, False)

        If odsData Is Nothing = False Then
            If odsData.Rows.Count > 0 Then
                ' Text columns pass through SB_MyTrim, while quantity, volume and package count
                ' pass through SB_MyVal. The date goes through DB_MyDate, and the fifth argument
                ' moves with that choice (2, 3 and 4 respectively).
                Call GetXMLOneField(oXML, oNode, 0, -1, 2, -1, "运单流水号-送货车号", G_objService.SB_MyTrim(odsData.Rows(0).Item("CarBillFlowNo")), "", "")
                Call GetXMLOneField(oXML, oNode, 1, -1, 2, -1, "委托客户", G_objService.SB_MyTrim(odsData.Rows(0).Item("ObjectNameC")), "", "")
                Call GetXMLOneField(oXML, oNode, 2, -1, 4, -1, "订单送货时间", G_objService.DB_MyDate(odsData.Rows(0).Item("FixArriveDate").ToString), "", "")
                Call GetXMLOneField(oXML, oNode, 3, -1, 2, -1, "订单流水号", G_objService.SB_MyTrim(odsData.Rows(0).Item("OrderBillCode")), "", "")
                Call GetXMLOneField(oXML, oNode, 4, -1, 2, -1, "收货单位", G_objService.SB_MyTrim(odsData.Rows(0).Item("FixConsigneeNo")), "", "")
                Call GetXMLOneField(oXML, oNode, 5, -1, 2, -1, "客户合同号-客户订单号", G_objService.SB_MyTrim(odsData.Rows(0).Item("CustomerCode")), "", "")
                ' The column fed to each slot is fixed by these calls, not by matching names. For
                ' example, slot 6 takes Consignee and slot 7 takes ActConsigneeNo.
                Call GetXMLOneField(oXML, oNode, 6, -1, 2, -1, "收货详细地址", G_objService.SB_MyTrim(odsData.Rows(0).Item("Consignee")), "", "")
                Call GetXMLOneField(oXML, oNode, 7, -1, 2, -1, "收货联系人", G_objService.SB_MyTrim(odsData.Rows(0).Item("ActConsigneeNo")), "", "")
                Call GetXMLOneField(oXML, oNode, 8, -1, 2, -1, "联系人电话", G_objService.SB_MyTrim(odsData.Rows(0).Item("ConsigneeTel")), "", "")
                Call GetXMLOneField(oXML, oNode, 9, -1, 2, -1, "货物品名", G_objService.SB_MyTrim(odsData.Rows(0).Item("MaterialNameC")), "", "")
                Call GetXMLOneField(oXML, oNode, 10, -1, 2, -1, "厂商-品牌", G_objService.SB_MyTrim(odsData.Rows(0).Item("UnNo")), "", "")
                Call GetXMLOneField(oXML, oNode, 11, -1, 3, -1, "件数", G_objService.SB_MyVal(odsData.Rows(0).Item("TransItemQty")), "", "")
                Call GetXMLOneField(oXML, oNode, 12, -1, 2, -1, "重量", G_objService.SB_MyTrim(odsData.Rows(0).Item("TransItemWT")), "", "")
                Call GetXMLOneField(oXML, oNode, 13, -1, 3, -1, "体积", G_objService.SB_MyVal(odsData.Rows(0).Item("TransItemVol")), "", "")
                ' The package count gets the text " KG/件" appended, so a MinCount of 25 gives "25
                ' KG/件".
                Call GetXMLOneField(oXML, oNode, 14, -1, 3, -1, "规格", G_objService.SB_MyVal(odsData.Rows(0).Item("MinCount")) & " KG/件", "", "")
                Call GetXMLOneField(oXML, oNode, 15, -1, 2, -1, "车皮号", G_objService.SB_MyTrim(odsData.Rows(0).Item("CargoItemCodeNo")), "", "")
                Call GetXMLOneField(oXML, oNode, 16, -1, 2, -1, "司机姓名", G_objService.SB_MyTrim(odsData.Rows(0).Item("EmployeeNameC")), "", "")
                Call GetXMLOneField(oXML, oNode, 17, -1, 2, -1, "司机电话", G_objService.SB_MyTrim(odsData.Rows(0).Item("DriverMobile")), "", "")
                Call GetXMLOneField(oXML, oNode, 18, -1, 2, -1, "证件号", G_objService.SB_MyTrim(odsData.Rows(0).Item("ReceiptCode")), "", "")
                Call GetXMLOneField(oXML, oNode, 19, -1, 2, -1, "车牌号", G_objService.SB_MyTrim(odsData.Rows(0).Item("CarCode")), "", "")
                Call GetXMLOneField(oXML, oNode, 20, -1, 2, -1, "运单编号", G_objService.SB_MyTrim(odsData.Rows(0).Item("carbillCode")), "", "")
                ' CarPreDepartDate is formatted directly as yyyy-MM-dd instead of going through
                ' DB_MyDate, unlike slot 2.
                Call GetXMLOneField(oXML, oNode, 21, -1, 2, -1, "运单送货时间", Format(odsData.Rows(0).Item("CarPreDepartDate"), "yyyy-MM-dd"), "", "")
                Call GetXMLOneField(oXML, oNode, 22, -1, 2, -1, "运单备注", G_objService.SB_MyTrim(odsData.Rows(0).Item("CarBillNote")), "", "")
                ' Slot 23 gets a fixed caption only when carbillCode trims to a non-empty string;
                ' otherwise it gets an empty string.
                Call GetXMLOneField(oXML, oNode, 23, -1, 2, -1, "二维码显示字样", IIf(G_objService.SB_MyTrim(odsData.Rows(0).Item("carbillCode")) <> "", "示例品牌", ""), "", "")
            End If
        End If

    End Function

    ''' <summary>
    ''' Decodes bit mask z into names by recursing from bit n down to bit 0, appending AcdEvent(k)
    ''' and a backslash for each set bit. Higher bits come first. Example: z=5, n=2 takes bit 2
    ''' (5-4=1), skips bit 1, then takes bit 0, giving str &amp; "窜货\短缺\". Bits above n are expected
    ''' to be clear.
    ''' </summary>
    Function chkstr(ByVal z As Integer, ByVal n As Integer, ByVal str As String) As String
        ' The recursion ends once every set bit has been subtracted, returning the accumulated
        ' text unchanged.
        If z = 0 Then
            chkstr = str
            Exit Function
        End If

        ' Bit n is set exactly when the remainder is at least 2^n, because all higher bits have
        ' already been removed.
        If z >= 2 ^ n Then
            chkstr = chkstr(CInt(z - 2 ^ n), n - 1, str + AcdEvent(n) + "\")
            Exit Function
        Else
            ' When bit n is clear, z is passed on unchanged and only the bit position drops.
            chkstr = chkstr(z, n - 1, str)
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Formats a date as "yyyy-MM-dd " (note the trailing space) for display.
    ''' </summary>
    Public Function getdate(ByVal times As DateTime) As String
        ' The string "1900-01-01" is converted implicitly and compared as a date. That value is
        ' treated as "no date" and yields an empty string.
        If times = "1900-01-01" Then
            getdate = ""
        Else
            Dim str = Format(times, "yyyy-MM-dd ")
            getdate = str
        End If
    End Function

    ''' <summary>
    ''' Loads the quote whose key is lMainKey and writes slots 1 to 9. Slot 2 depends on a second
    ''' lookup of the quote's CRMBase record.
    ''' </summary>
    Public Function GetCRMQuote(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean

        ' SetService must run before LoadFromDB so the object can use G_objService.
        Dim ocrm As New SelveLio.CRMQuote()
        Dim ods2 As DataTable
        ocrm.SetService(G_objService)
        ocrm.LoadFromDB(lMainKey)
        '报价名称
        Dim sql As String = "select *from CRMBase where CRMBaseNo='" & Replace(ocrm.CRMBaseNo, "'", "''") & "'"
        ' CRMBaseNo is embedded with single quotes doubled, so a quote inside the code stays
        ' inside the SQL literal. If no CRMBase row matches, slot 2 is left unwritten.
        ods2 = G_objService.DB_ExecSelectSQLTable(sql, False)
        If ods2.Rows.Count > 0 Then
            Call GetXMLOneField(oXML, oNode, 2, -1, 2, -1, "报价抬头", ods2.Rows(0).Item("CRMBaseNameC") & "报价单", "", "")
        End If
        Call GetXMLOneField(oXML, oNode, 1, -1, 2, -1, "报价编号", ocrm.QuotedPriceCode, "", "")
        Call GetXMLOneField(oXML, oNode, 3, -1, 2, -1, "报价时间", ocrm.QuotedPriceDate, "", "")

        ' In slots 4, 7, 8 and 9 the fifth argument is 0 or 1 and the sixth is a number other than
        ' -1, paired with a raw code value instead of the display text used elsewhere.
        Call GetXMLOneField(oXML, oNode, 4, -1, 0, 3017, "报价单类型", ocrm.QuotationType, "", "")

        Call GetXMLOneField(oXML, oNode, 5, -1, 2, -1, "报价内容", ocrm.QuotedPriceContent, "", "")
        Call GetXMLOneField(oXML, oNode, 7, -1, 1, 9, "港口", ocrm.PortNo, "", "")
        Call GetXMLOneField(oXML, oNode, 8, -1, 1, 23, "报价抬头", ocrm.SiteNo, "", "")
        Call GetXMLOneField(oXML, oNode, 9, -1, 1, 4, "销售员", ocrm.SalesContactsNo, "", "")
        ' Slot 6 receives the literal prefix joined to the raw QuotationType value. A type of 2,
        ' for example, gives "报价类型内容2".
        Dim pp As String = "报价类型内容" & ocrm.QuotationType
        Call GetXMLOneField(oXML, oNode, 6, -1, 2, -1, "报价类型内容", pp, "", "")


    End Function

    ''' <summary>
    ''' Writes agreement slots 1 to 19. The agreement number is taken from strAttachSQL instead of
    ''' strMainKey, and slots 7 to 16 are filled only for agreement types 8 and 9.
    ''' </summary>
    Public Function GetCRMAgreement(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal strMainKey As String, Optional ByVal strAttachSQL As String = "") As Boolean
        ' The agreement number is the text between the first and last single quote. For example,
        ' "CRMAgreementNo='A001'" gives i=16 and j=21, so Mid returns "A001".
        Dim i As Integer = InStr(strAttachSQL, "'")
        Dim j As Integer = InStrRev(strAttachSQL, "'")
        Dim time As String
        Dim strSql As String = ""
        Dim odsData As DataTable = Nothing
        ' With no quote in strAttachSQL, i and j are both 0, the length passed to Mid is -1, and
        ' Mid raises an error.
        Dim str As String = Mid(strAttachSQL, i + 1, j - i - 1)
        strSql = ""

        ' The quotes of the agreement are sorted by LastDate descending, so row 0 carries the
        ' client, consignee employee and site of the latest quote.
        strSql += vbCrLf + "Select"
        strSql += vbCrLf + " MTSite.SiteNameC,MTEmployee.EmployeeNameC,CRMBase.CRMBaseNameC "
        strSql += vbCrLf + " from  CRMAgreement"
        strSql += vbCrLf + " left join CRMQuote on CRMAgreement.CRMAgreementNo=CRMQuote.CRMAgreementNo "
        strSql += vbCrLf + " left join MTSite on CRMQuote.SiteNo=MTSite.SiteNo "
        strSql += vbCrLf + "  left join MTEmployee on CRMQuote.Consignee=MTEmployee.EmployeeNo "
        strSql += vbCrLf + "  left join CRMBase on CRMAgreement.CRMBaseNo=CRMBase.CRMBaseNo "
        strSql += vbCrLf + " Where"
        strSql += vbCrLf + vbTab + "CRMAgreement.CRMAgreementNo='" + Replace(str, "'", "''") + "'"
        strSql += vbCrLf + vbTab + "order by CRMQuote.LastDate desc "

        odsData = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If odsData Is Nothing = False Then
            If odsData.Rows.Count > 0 Then
                Call GetXMLOneField(oXML, oNode, 17, -1, 2, -1, "所属客户", G_objService.SB_MyTrim(odsData.Rows(0).Item("CRMBaseNameC")), "", "")
                Call GetXMLOneField(oXML, oNode, 18, -1, 2, -1, "收货人", G_objService.SB_MyTrim(odsData.Rows(0).Item("EmployeeNameC")), "", "")
                Call GetXMLOneField(oXML, oNode, 19, -1, 2, -1, "站点", G_objService.SB_MyTrim(odsData.Rows(0).Item("SiteNameC")), "", "")


            End If
        End If

        ' The agreement object is loaded by the same extracted number, after slots 17 to 19 have
        ' been written.
        Dim crmag As New SelveLio.CRMAgreement()
        crmag.SetService(G_objService)
        crmag.LoadFromDB(str)

        Call GetXMLOneField(oXML, oNode, 1, -1, 1, 2000, "委托方", crmag.CRMBaseNo, "", "")
        Call GetXMLOneField(oXML, oNode, 2, -1, 2, -1, "地址", crmag.Address, "", "")
        Call GetXMLOneField(oXML, oNode, 3, -1, 4, -1, "日期", Now, "", "")
        Call GetXMLOneField(oXML, oNode, 4, -1, 2, -1, "编号", crmag.CRMAgreementNo, "", "")
        ' Slot 5 writes the current date as year 年, two-digit month 月 and two-digit day 日. Slot 3
        ' passes Now itself.
        time = Format((Now), "yyyy") & "年" & Format(Now(), "MM") & "月" & Format(Now(), "dd") & "日"
        Call GetXMLOneField(oXML, oNode, 5, -1, 2, -1, "日期年月日", time, "", "")

        ' strSql and odsData are reused for this second query. It lists the content of quotes that
        ' have at least one CRMQuoteItem row, and slot 6 takes the first row returned.
        strSql = ""

        strSql += vbCrLf + "Select"
        strSql += vbCrLf + " CRMQuote.QuotedPriceContent "
        strSql += vbCrLf + " from "
        strSql += vbCrLf + " CRMQuoteItem "
        strSql += vbCrLf + " inner join CRMQuote on CRMQuote.QuotedPriceID=CRMQuoteItem.QuotedPriceID "
        strSql += vbCrLf + " inner join CRMAgreement on CRMAgreement.CRMAgreementNo=CRMQuote.CRMAgreementNo "
        strSql += vbCrLf + "Where"
        strSql += vbCrLf + vbTab + "CRMAgreement.CRMAgreementNo='" + Replace(str, "'", "''") + "'"

        odsData = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If odsData Is Nothing = False Then
            If odsData.Rows.Count > 0 Then

                Call GetXMLOneField(oXML, oNode, 6, -1, 2, -1, "说明", G_objService.SB_MyTrim(odsData.Rows(0).Item("QuotedPriceContent")), "", "")
            End If
        End If
        ' Type 8 places the fixed own-party details in slots 7 to 11 and the client in slots 12 to
        ' 16. Type 9 swaps the two blocks, and other types leave slots 7 to 16 unwritten.
        If crmag.CRMAgreementType = 8 Then

            Call GetXMLOneField(oXML, oNode, 7, -1, 2, -1, "甲方(章)", "样例货运有限公司", "", "")
            Call GetXMLOneField(oXML, oNode, 8, -1, 2, -1, "地址", "示例市示例区示例路1号000-00000000", "", "")
            Call GetXMLOneField(oXML, oNode, 9, -1, 2, -1, "传真", "000-00000001", "", "")
            Call GetXMLOneField(oXML, oNode, 10, -1, 2, -1, "开户行", "交通银行股份有限公司上海市分行营业部", "", "")
            Call GetXMLOneField(oXML, oNode, 11, -1, 2, -1, "账号", "0000 0000 0000 0000 00000", "", "")

            ' The client's name, EMail3 (written under the address-phone label) and bank fields
            ' come from the MTObject row linked to the agreement's CRMBase. The fax slot is
            ' written empty.
            Dim ReceiveRequests As DataTable = G_objService.DB_ExecSelectSQLTable("select MTObject.EMail3,MTObject.ObjectNameC,MTObject.RMBBankCode,MTObject.RMBBankName from  CRMBase inner join MTObject on CRMBase.ObjectNo=MTObject.ObjectNo  where  CRMBaseNo='" + Replace(crmag.CRMBaseNo, "'", "''") + "'", False)

            If ReceiveRequests.Rows.Count > 0 Then
                Call GetXMLOneField(oXML, oNode, 12, -1, 2, -1, "乙方名称", ReceiveRequests.Rows(0).Item("ObjectNameC"), "", "")
                Call GetXMLOneField(oXML, oNode, 13, -1, 2, -1, "地址电话", ReceiveRequests.Rows(0).Item("EMail3"), "", "")
                Call GetXMLOneField(oXML, oNode, 14, -1, 2, -1, "传真", "", "", "")
                Call GetXMLOneField(oXML, oNode, 15, -1, 2, -1, "开户行", ReceiveRequests.Rows(0).Item("RMBBankName"), "", "")
                Call GetXMLOneField(oXML, oNode, 16, -1, 2, -1, "账号", ReceiveRequests.Rows(0).Item("RMBBankCode"), "", "")

            End If


        ElseIf crmag.CRMAgreementType = 9 Then
            ' This is the same client lookup as for type 8, but written to the party-A slots 7 to
            ' 11.
            Dim ReceiveRequests As DataTable = G_objService.DB_ExecSelectSQLTable("select MTObject.EMail3,MTObject.ObjectNameC,MTObject.RMBBankCode,MTObject.RMBBankName from  CRMBase inner join MTObject on CRMBase.ObjectNo=MTObject.ObjectNo  where  CRMBaseNo='" + Replace(crmag.CRMBaseNo, "'", "''") + "'", False)
            If ReceiveRequests.Rows.Count > 0 Then

                Call GetXMLOneField(oXML, oNode, 7, -1, 2, -1, "甲方名称", ReceiveRequests.Rows(0).Item("ObjectNameC"), "", "")
                Call GetXMLOneField(oXML, oNode, 8, -1, 2, -1, "地址电话", ReceiveRequests.Rows(0).Item("EMail3"), "", "")
                Call GetXMLOneField(oXML, oNode, 9, -1, 2, -1, "传真", "", "", "")
                Call GetXMLOneField(oXML, oNode, 10, -1, 2, -1, "开户行", ReceiveRequests.Rows(0).Item("RMBBankName"), "", "")
                Call GetXMLOneField(oXML, oNode, 11, -1, 2, -1, "账号", ReceiveRequests.Rows(0).Item("RMBBankCode"), "", "")
            End If
            ' The fixed party-B block is written even when the client lookup finds no row.
            Call GetXMLOneField(oXML, oNode, 12, -1, 2, -1, "乙方（章）", "样例货运有限公司", "", "")
            Call GetXMLOneField(oXML, oNode, 13, -1, 2, -1, "地址", "示例市示例区示例路1号000-00000000", "", "")
            Call GetXMLOneField(oXML, oNode, 14, -1, 2, -1, "传真", "000-00000001", "", "")
            Call GetXMLOneField(oXML, oNode, 15, -1, 2, -1, "开户行", "交通银行股份有限公司上海市分行营业部", "", "")
            Call GetXMLOneField(oXML, oNode, 16, -1, 2, -1, "账号", "0000 0000 0000 0000 00000", "", "")


        End If


    End Function

    ''' <summary>
    ''' Loads the mail record with key lMainKey and writes the customer code, order note and mail
    ''' content into slots 1 to 3.
    ''' </summary>
    Public Function GetCRMByMail(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean

        Dim rcm As New SelveLio.CRMByMail()

        rcm.SetService(G_objService)
        rcm.LoadFromDB(lMainKey)

        ' The customer is passed as the raw CustomerNo with fifth argument 1 and code 7, while the
        ' note and content go in as plain text.
        Call GetXMLOneField(oXML, oNode, 1, -1, 1, 7, "委托方", rcm.CustomerNo, "", "")
        Call GetXMLOneField(oXML, oNode, 2, -1, 2, -1, "备注", rcm.OrderBillNote, "", "")

        Call GetXMLOneField(oXML, oNode, 3, -1, 2, -1, "内容", rcm.MailContent, "", "")
    End Function

#End Region

End Module
