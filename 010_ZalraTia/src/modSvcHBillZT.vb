' Loads one order through SvcCBPartBill by its key and copies its fields into an XML print node,
' one GetXMLOneField call per field. The loader gets G_objService before LoadFromDB runs. A
' negative key or a failed load returns False before anything is written. On success, the fields
' go to slots numbered 0 to 55 in call order. They are read from the loader's bill, customer,
' order-bill, port, customs, quantity and sea objects, and two weights are also written a second
' time divided by 1000.
Imports AWSvcMain
Imports CalvoBex
Imports AWSysPrevlige
Imports System.Xml
Imports DorneZo
Imports LanleTec


Module modSvcHBillZT


    Public Function GetHBLSeaZT(ByVal oXML As XmlDocument, ByRef oNode As System.Xml.XmlNode, ByVal Index As Integer _
           , ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean

        Dim oAccount As New SvcCBPartBill

        ' Keep SetService ahead of LoadFromDB: this is the only place in the function where the
        ' loader receives G_objService before it loads.
        oAccount.SetService(G_objService)
        ' Only negative keys are stopped here. A key of zero goes on to LoadFromDB, whose result
        ' then decides, and the bad key is written to the debug log with the message.
        If lMainKey < 0 Then
            G_objService.Sys_WriteDebug("示例客户打印ID有误", lMainKey)
            Return False
        End If

        ' A failed load returns before any field is written, so the node gets nothing for this
        ' order.
        If oAccount.LoadFromDB(lMainKey) = False Then
            G_objService.Sys_WriteDebug("示例客户打印", "oHBL.LoadFromDB失败")
            Return False
        End If

        '将订单信息写入到XML中
        Call GetXMLOneField(oXML, oNode, 0, -1, 2, -1, "JOBNO", CType(oAccount.Obj_HBill, SvcHBill).MasterCode, "", "")

        ' Each CType casts a loader property to its concrete type. A property holding another type
        ' throws InvalidCastException, and one that is Nothing throws NullReferenceException on
        ' member access, which stops every field after it.
        Call GetXMLOneField(oXML, oNode, 1, -1, 2, -1, "客户编号", CType(oAccount.Obj_Customer, SvcOrderCustomer).CustomerCode, "", "")

        ' The fifth and sixth arguments follow the kind of value. Every date passes 4 with -1,
        ' every quantity 3 with -1, and plain codes and text 2 with -1. Calls passing 0 or 1
        ' always add a further number such as 4, 7 or 300.
        Call GetXMLOneField(oXML, oNode, 2, -1, 1, 4, "制单人", CType(oAccount.Obj_HBill, SvcHBill).MakingPersonNo, "", "")
        Call GetXMLOneField(oXML, oNode, 3, -1, 4, -1, "制单时间", CType(oAccount.Obj_HBill, SvcHBill).MakingDate, "", "")
        '原transport BL
        Call GetXMLOneField(oXML, oNode, 4, -1, 2, -1, "MB/L", CType(oAccount.Obj_OrderBill, SvcOrderBill).DRCode, "", "")

        ' HB/L takes CusBLCode from the bill, while MB/L just above comes from DRCode on
        ' Obj_OrderBill.
        Call GetXMLOneField(oXML, oNode, 5, -1, 2, -1, "HB/L", CType(oAccount.Obj_HBill, SvcHBill).CusBLCode, "", "")
        Call GetXMLOneField(oXML, oNode, 6, -1, 0, 75, "口岸", CType(oAccount.Obj_HBill, SvcHBill).HbillPort, "", "")

        '落货港
        Call GetXMLOneField(oXML, oNode, 7, -1, 1, 7, "靠泊港区", CType(oAccount.Obj_Port, SvcOrderPort).PortRegionNo, "", "")
        '单项类型
        Call GetXMLOneField(oXML, oNode, 8, -1, 0, 7000207, "单项类型", CType(oAccount.Obj_HBill, SvcHBill).ImExType, "", "")

        '成交方式
        Call GetXMLOneField(oXML, oNode, 9, -1, 0, 1026, "成交方式", CType(oAccount.Obj_HBill, SvcHBill).HPayWayNo, "", "")

        '预抵日期(预计到达时间)
        Call GetXMLOneField(oXML, oNode, 10, -1, 4, -1, "ETA", CType(oAccount.Obj_HBill, SvcHBill).ETADate, "", "")
        '实到日期(实际到达时间,ATA)
        Call GetXMLOneField(oXML, oNode, 11, -1, 4, -1, "ATA", CType(oAccount.Obj_HBill, SvcHBill).ATADate, "", "")
        '*=================================================================================================================
        '存货方
        Call GetXMLOneField(oXML, oNode, 12, -1, 1, 7, "存货方", CType(oAccount.Obj_Customer, SvcOrderCustomer).CustomerNo, "", "")
        '境内收货人
        Call GetXMLOneField(oXML, oNode, 13, -1, 1, 7, "境内收货人", CType(oAccount.Obj_HBill, SvcHBill).HTradeCorpNo, "", "")
        '船公司
        Call GetXMLOneField(oXML, oNode, 14, -1, 1, 7, "船公司", CType(oAccount.Obj_HBill, SvcHBill).ShipCompanyNo, "", "")
        '船公司航次
        Call GetXMLOneField(oXML, oNode, 15, -1, 2, -1, "船名航次", CType(oAccount.Obj_HBill, SvcHBill).VessleName, "", "")
        '消费使用单位
        Call GetXMLOneField(oXML, oNode, 16, -1, 1, 7, "消费使用单位", CType(oAccount.Obj_HBill, SvcHBill).HOwnCorpNo, "", "")
        '合同号
        Call GetXMLOneField(oXML, oNode, 17, -1, 2, -1, "合同号", CType(oAccount.Obj_HBill, SvcHBill).ContractNo, "", "")
        '报关代理
        Call GetXMLOneField(oXML, oNode, 18, -1, 1, 7, "报关代理", CType(oAccount.Obj_Custom, SvcOrderCustom).CustomAgentNo, "", "")
        '代理客户
        Call GetXMLOneField(oXML, oNode, 19, -1, 1, 7, "代理客户", CType(oAccount.Obj_HBill, SvcHBill).HAgentNo, "", "")
        '运输车队
        Call GetXMLOneField(oXML, oNode, 20, -1, 1, 7, "运输车队", CType(oAccount.Obj_HBill, SvcHBill).HTransTeam, "", "")
        '操作仓库
        Call GetXMLOneField(oXML, oNode, 21, -1, 1, 7, "操作仓库", CType(oAccount.Obj_HBill, SvcHBill).WearHouseNo, "", "")

        '境外发货人
        Call GetXMLOneField(oXML, oNode, 22, -1, 1, 7, "境外发货人", CType(oAccount.Obj_HBill, SvcHBill).DestCorpNo, "", "")
        '件数
        Call GetXMLOneField(oXML, oNode, 23, -1, 3, -1, "件数", CType(oAccount.Obj_Quantity, SvcOrderQuantity).QuantityCount, "", "")
        '体积
        Call GetXMLOneField(oXML, oNode, 24, -1, 3, -1, "体积", CType(oAccount.Obj_Quantity, SvcOrderQuantity).VolumnCount, "", "")
        '净重
        Call GetXMLOneField(oXML, oNode, 25, -1, 3, -1, "净重", CType(oAccount.Obj_Quantity, SvcOrderQuantity).NewWtCount, "", "")
        '单价
        Call GetXMLOneField(oXML, oNode, 26, -1, 3, -1, "单价", CType(oAccount.Obj_Quantity, SvcOrderQuantity).UnitPrice, "", "")
        '毛重
        Call GetXMLOneField(oXML, oNode, 27, -1, 3, -1, "毛重", CType(oAccount.Obj_Quantity, SvcOrderQuantity).WeightCount, "", "")
        '金额
        Call GetXMLOneField(oXML, oNode, 28, -1, 3, -1, "金额", CType(oAccount.Obj_Quantity, SvcOrderQuantity).AmountOf, "", "")

        '净重
        Dim dbNewKG As Decimal = CType(oAccount.Obj_Quantity, SvcOrderQuantity).NewWtCount / 1000
        ' The net weight is written twice: raw in slot 25 and divided by 1000 here under the ton
        ' label. For example, a NewWtCount of 2500 gives 2.5.
        Call GetXMLOneField(oXML, oNode, 29, -1, 3, -1, "净重(吨)", dbNewKG, "", "")
        '毛重
        Dim dbWeigheKG As Decimal = CType(oAccount.Obj_Quantity, SvcOrderQuantity).WeightCount / 1000
        ' Gross weight gets the same conversion: a WeightCount of 18000 becomes 18 in slot 30,
        ' next to the raw value in slot 27.
        Call GetXMLOneField(oXML, oNode, 30, -1, 3, -1, "毛重(吨)", dbWeigheKG, "", "")
        '计费重量
        Call GetXMLOneField(oXML, oNode, 31, -1, 3, -1, "计费重量", CType(oAccount.Obj_Quantity, SvcOrderQuantity).FeeWeightCount, "", "")
        '币种
        Call GetXMLOneField(oXML, oNode, 32, -1, 0, 41, "币种", CType(oAccount.Obj_Quantity, SvcOrderQuantity).CurrencyType, "", "")
        '包装种类
        Call GetXMLOneField(oXML, oNode, 33, -1, 1, 8, "包装种类", CType(oAccount.Obj_HBill, SvcHBill).PackageNo, "", "")
        '有无优惠
        Call GetXMLOneField(oXML, oNode, 34, -1, 0, 69, "有无优惠", CType(oAccount.Obj_HBill, SvcHBill).HPreferential, "", "")
        '运输方式
        Call GetXMLOneField(oXML, oNode, 35, -1, 0, 7000208, "运输方式", CType(oAccount.Obj_HBill, SvcHBill).AirSeaType, "", "")
        '监管方式
        Call GetXMLOneField(oXML, oNode, 36, -1, 1, 310, "监管方式", CType(oAccount.Obj_HBill, SvcHBill).HTradeModeNo, "", "")
        '征免性质
        Call GetXMLOneField(oXML, oNode, 37, -1, 1, 308, "征免性质", CType(oAccount.Obj_HBill, SvcHBill).HCutModeNo, "", "")
        '原产地证号
        Call GetXMLOneField(oXML, oNode, 38, -1, 2, -1, "原产地证号", CType(oAccount.Obj_HBill, SvcHBill).HOriginCode, "", "")

        '装货港
        Call GetXMLOneField(oXML, oNode, 39, -1, 1, 9, "始发港", CType(oAccount.Obj_Port, SvcOrderPort).LoadingPortNo, "", "")
        ' Middle and destination ports come from Obj_Port like the loading port and share its
        ' sixth argument, 9.
        Call GetXMLOneField(oXML, oNode, 40, -1, 1, 9, "中转港", CType(oAccount.Obj_Port, SvcOrderPort).MiddlePortNo, "", "")
        Call GetXMLOneField(oXML, oNode, 41, -1, 1, 9, "目的港", CType(oAccount.Obj_Port, SvcOrderPort).DeliveryPortNo, "", "")

        '报关方式
        Call GetXMLOneField(oXML, oNode, 42, -1, 0, 7000019, "报关方式", CType(oAccount.Obj_Custom, SvcOrderCustom).CustomType, "", "")
        '贸易国
        Call GetXMLOneField(oXML, oNode, 43, -1, 1, 300, "贸易国(地区)", CType(oAccount.Obj_HBill, SvcHBill).TradeAreadNo, "", "")
        '起运国
        Call GetXMLOneField(oXML, oNode, 44, -1, 1, 300, "启运国(地区)", CType(oAccount.Obj_HBill, SvcHBill).TradeCountryNo, "", "")
        '签约时间 
        Call GetXMLOneField(oXML, oNode, 45, -1, 4, -1, "签约时间", CType(oAccount.Obj_HBill, SvcHBill).SigningDate, "", "")
        '实际起运时间
        Call GetXMLOneField(oXML, oNode, 46, -1, 4, -1, "ATD", CType(oAccount.Obj_OrderBill, SvcOrderBill).ATDDate, "", "")
        '销售
        Call GetXMLOneField(oXML, oNode, 47, -1, 1, 4, "销售", CType(oAccount.Obj_HBill, SvcHBill).HBLSalesNo, "", "")
        '接单分公司
        Call GetXMLOneField(oXML, oNode, 48, -1, 1, 3, "接单分公司", CType(oAccount.Obj_HBill, SvcHBill).DepartmentNo, "", "")

        '特殊要求
        Call GetXMLOneField(oXML, oNode, 49, -1, 2, -1, "特殊要求", CType(oAccount.Obj_HBill, SvcHBill).SPNote, "", "")
        '客服
        Call GetXMLOneField(oXML, oNode, 50, -1, 1, 4, "客服", CType(oAccount.Obj_HBill, SvcHBill).CusPerNo, "", "")
        '业务部门
        Call GetXMLOneField(oXML, oNode, 51, -1, 1, 19, "业务部门", CType(oAccount.Obj_HBill, SvcHBill).OPSessionNo, "", "")
        '操作
        Call GetXMLOneField(oXML, oNode, 52, -1, 1, 4, "操作", CType(oAccount.Obj_HBill, SvcHBill).HOPNo, "", "")
        '操作分公司
        Call GetXMLOneField(oXML, oNode, 53, -1, 1, 3, "操作分公司", CType(oAccount.Obj_HBill, SvcHBill).OPDepNo, "", "")

        '箱型箱量
        Call GetXMLOneField(oXML, oNode, 54, -1, 2, -1, "箱型箱量", CType(oAccount.Obj_Sea, SvcOrderSea).AllContainerChar, "", "")
        '未运箱量
        Call GetXMLOneField(oXML, oNode, 55, -1, 2, -1, "未运箱量", CType(oAccount.Obj_Sea, SvcOrderSea).NoTrkCTNChar, "", "")

        ' True is returned once all 56 calls have run. Call discards what each GetXMLOneField
        ' returns, so no single field can change this result.
        Return True

    End Function

End Module
