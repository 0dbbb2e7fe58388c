' Request handlers on a service page share one pattern: read inputs from the parameter XML through
' GetOtherPara, act on the database through business objects or SQL run by G_objService, and
' report back through GetXmlRetBase and AddOneElem into the return XML. Several handlers take a
' comma-separated ID list and walk it with SB_SeperateGetCount and SB_SeperateGetItem, handling
' each item on its own. The outbound handler runs a fixed chain of checks on an order header and
' every order line before it hands the order to MakeToOutMain. Some handlers leave their failure
' text in m_strErrorMsg instead of the return XML.
Imports CalvoBex.G_Module
Imports CalvoBex
Imports WelraVio
Imports AlleVel
Imports Fennoza.AWSysPrevlige
Imports RenveTor
Imports ADODB
Imports AWSvcMain
Imports Fennoza.AWWMSMain
Imports DorneZo
Imports AWTruckMain
Imports SelriLio
Imports BelneTo

Partial Public Class SvcSysOperate
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Turns a confirmed pre-outbound order into an outbound record. It succeeds only if the header
    ''' and every line pass the checks, in order. The first failing check sets m_strErrorMsg and
    ''' returns False. On success the return XML gets a success base plus a MainID element holding
    ''' the new OutMainID.
    ''' </summary>
    Private Function WMSOutPreMainToOutMain(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim OutPreMainID As Integer
        OutPreMainID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        ' Parameter 1 is the order ID. A value of zero or less returns False with no message and
        ' no return XML.
        If OutPreMainID <= 0 Then
            WMSOutPreMainToOutMain = False
        Else
            Dim oWMSOutPreItem As WMSOutPreItem
            Dim oWMSOutPreMain As WMSOutPreMain
            Dim LotNo As String
            Dim PackageQty As Decimal
            Dim ItemQty As Decimal
            Dim ReadyPkgQty As Decimal
            Dim ReadyItemQty As Decimal

            oWMSOutPreItem = New WMSOutPreItem
            oWMSOutPreMain = New WMSOutPreMain
            Dim dtOut As ADODB.Recordset
            Dim sqlstr As String
            Dim rtSelect As ADODB.Recordset
            oWMSOutPreMain.SetService(G_objService)
            oWMSOutPreItem.SetService(G_objService)
            ' The line rows are queried before the header is loaded, but they are read only after
            ' the header checks pass.
            sqlstr = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & OutPreMainID
            dtOut = G_objService.DB_ExecSelectSQL(sqlstr, False)
            oWMSOutPreMain.LoadFromDB(OutPreMainID)
            ' The header checks run first: the confirmation flag, then the warehouse number, then
            ' the order type. Only after them does the code check for an empty line set.
            If oWMSOutPreMain.PreConfirmFlag = 0 Then
                Me.m_strErrorMsg = "该订单没有发货确认，不能出库！"
                WMSOutPreMainToOutMain = False
                Exit Function
            End If

            If oWMSOutPreMain.WareHouseNo = "" Then
                Me.m_strErrorMsg = "该订单仓库信息不完整，不能出库！"
                WMSOutPreMainToOutMain = False
                Exit Function
            End If

            ' Type 4 orders are refused here, and the message asks the user to reload the data.
            If oWMSOutPreMain.OutPreMainType = 4 Then
                Me.m_strErrorMsg = "该订单类型为移库出库，请重新检索数据，再出库！"
                WMSOutPreMainToOutMain = False
                Exit Function
            End If


            ' An order with no lines is refused, so MakeToOutMain is never reached for an empty
            ' order.
            If dtOut.EOF = True Then
                Me.m_strErrorMsg = "该订单没有货物，不能出库！"
                WMSOutPreMainToOutMain = False
                Exit Function
            End If
            ' Every line must have its ready item quantity exactly equal to its ordered item
            ' quantity. For example, ordered 10 with 8 ready fails as not fully allocated, and 12
            ' ready fails as over-allocated.
            Do While dtOut.EOF = False
                PackageQty = G_objService.SB_MyTrim(dtOut.Fields("OutPrePackageQty").Value)
                ItemQty = G_objService.SB_MyTrim(dtOut.Fields("OutPreItemQty").Value)
                ReadyPkgQty = G_objService.SB_MyTrim(dtOut.Fields("ReadyPkgQty").Value)
                ReadyItemQty = G_objService.SB_MyTrim(dtOut.Fields("ReadyItemQty").Value)
                LotNo = G_objService.SB_MyTrim(dtOut.Fields("OutPreItemCargoNo").Value)
                If ItemQty > ReadyItemQty Then
                    Me.m_strErrorMsg = "此订单还没有完全配完货，不能转为出库记录！"
                    WMSOutPreMainToOutMain = False
                    Exit Function
                End If
                If ItemQty < ReadyItemQty Then
                    Me.m_strErrorMsg = "配货数大于订单数，请修改后出库！"
                    WMSOutPreMainToOutMain = False
                    Exit Function
                End If
                ' A line whose cargo number trims to empty blocks the whole order.
                If LotNo = "" Then
                    Me.m_strErrorMsg = "货物名为空不能出库！"
                    WMSOutPreMainToOutMain = False
                    Exit Function
                End If

                ' Counts the WMSInItemDtl rows linked to this line's OutPreItemID.
                rtSelect = G_objService.DB_ExecSelectSQL("Select count(*)  from WMSInItemDtl Where  WMSInItemDtl.OutPreItemID='" & G_objService.SB_MyTrim(dtOut.Fields("OutPreItemID").Value) & "'", False)

                If Not rtSelect.EOF Then
                    ' The count must be zero or equal the item quantity. For example, a quantity
                    ' of 5 passes with 0 or 5 linked rows and fails with 3.
                    If rtSelect.Fields(0).Value <> ItemQty And rtSelect.Fields(0).Value <> 0 Then
                        Me.m_strErrorMsg = "货物明细PCS与条形码个数不一致,请新增或者删除条形码"
                        WMSOutPreMainToOutMain = False
                        Exit Function
                    End If
                End If

                dtOut.MoveNext()
            Loop

            ' The conversion itself happens inside MakeToOutMain. OutMainID is read from the same
            ' header object afterwards, and on failure that object's ErrorMessage is passed up.
            If oWMSOutPreMain.MakeToOutMain(OutPreMainID) = True Then
                Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                AddOneElem(oXMLRet, oRootRet, "MainID", oWMSOutPreMain.OutMainID)
                WMSOutPreMainToOutMain = True
                Exit Function
            Else
                Me.m_strErrorMsg = oWMSOutPreMain.ErrorMessage
                WMSOutPreMainToOutMain = False
            End If


        End If
    End Function

    Private Function WMSOutPreItemToOutItem(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function

    ''' <summary>
    ''' Calls CheckTotal for each line of the given order, passing its OutPreItemID. The results of
    ''' CheckTotal are not inspected. After the loop it always reports success, even for an order
    ''' with no lines. An ID of zero or less returns False without writing the return XML.
    ''' </summary>
    Private Function WMSOutPreItemCaculate(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim OutPreMainID As Integer
        OutPreMainID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        If OutPreMainID <= 0 Then
            Return False
        End If
        Dim oWMSOutPreItem As WMSOutPreItem
        oWMSOutPreItem = New WMSOutPreItem
        oWMSOutPreItem.SetService(G_objService)
        Dim rtSel As ADODB.Recordset

        rtSel = G_objService.DB_ExecSelectSQL("Select OutPreItemID From WMSOutPreItem Where OutPreMainID=" & OutPreMainID.ToString, False)
        Do While rtSel.EOF = False
            Call oWMSOutPreItem.CheckTotal(rtSel.Fields("OutPreItemID").Value)
            rtSel.MoveNext()
        Loop
        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
        Return True
    End Function

    Private Function CWInMainOutALL(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function

    Private Function CWInItemOutALL(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function

    Private Function CWOutItemDel(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function WMSInventoryMakeByWareHouse(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function WMSInventoryMakeByPallet(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function WMSStkFeeMake(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim intYear As Integer
        intYear = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim oWMSOPStkFeeMake As New WMSOPStkFeeMake
        Call oWMSOPStkFeeMake.SetService(G_objService)
    End Function

    Private Function WMSInventoryOver(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function FinVoucherAddFee(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function FinVoucherMkFromAcc(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function

    Private Function FinVoucherOver(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function FinVoucherFeeOver(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    Private Function EncryptID(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
    End Function
    ''' <summary>
    ''' Sets EditFlag on SysPrtFile rows. Parameter 1 is a comma list of IDs and parameter 2 is the
    ''' flag value. IDs of zero or less are skipped. For example, "3,0,7" with flag 1 builds two
    ''' UPDATE statements, for 3 and 7.
    ''' </summary>
    Private Function TempletEditFlag(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim SysPrtFileID As Integer
        Dim EditFlag As Integer
        Dim strAdd As String = ""
        Dim strFileID As String = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        EditFlag = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))
        Dim i As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strFileID, ",")
            SysPrtFileID = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strFileID, i, ","))
            If SysPrtFileID > 0 Then
                ' The statements are joined with newlines so that DB_ExecUpdateSQL runs the whole
                ' batch in one call.
                strAdd = strAdd & "Update SysPrtFile Set EditFlag=" & EditFlag.ToString & " Where SysPrtFileID=" & SysPrtFileID.ToString & vbNewLine
            End If
        Next
        ' If no usable ID was found, the "please select data" failure is written. The result is
        ' never assigned on that path or on a database failure, so the caller gets False.
        If strAdd.Length > 0 Then

            Dim blnUpdate As Boolean
            blnUpdate = G_objService.DB_ExecUpdateSQL(strAdd, False)

            If blnUpdate = True Then
                Call GetXmlRetBase(oXMLRet, oRootRet, True, "添加成功!")
                Return True
            Else
                ' On a database failure, the service's ErrorMessage goes into the return XML.
                Call GetXmlRetBase(oXMLRet, oRootRet, False, G_objService.ErrorMessage)
                Exit Function
            End If
        End If
        Call GetXmlRetBase(oXMLRet, oRootRet, False, "请选择数据!")
    End Function
    ''' <summary>
    ''' Moves each MySaleBase record in the comma list of parameter 1 to the type given in parameter
    ''' 2. IDs that fail to load are skipped, and type values outside the listed cases leave the
    ''' record untouched. GetXmlRetBase is called once for each record processed. The function
    ''' returns True whatever happened to the individual records.
    ''' </summary>
    Function SaleBaseType(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim blnSub As Boolean = False
        Dim i As Long
        Dim intSaleBaseType As Long
        Dim rtSelect As ADODB.Recordset

        Dim oMySaleBase As New MySaleBase
        oMySaleBase.SetService(G_objService)
        Dim strRealArr As String = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))

        intSaleBaseType = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 2))

        For i = 1 To G_objService.SB_SeperateGetCount(strRealArr, ",")
            If oMySaleBase.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strRealArr, i, ","))) = True Then
                Select Case intSaleBaseType
                    Case 0
                        ' Types 0, 1, 100 and 200 are allowed only when the record's SalesNo
                        ' matches the LG_GetParaStr(101) value (ignoring case) or when
                        ' G_IsSysAdmin holds. Types 2 to 6 have no such check.
                        If LCase(G_objService.LG_GetParaStr(101)) = LCase(oMySaleBase.SalesNo) Or G_IsSysAdmin(G_objService) Then
                            oMySaleBase.SaleBaseType = 0
                            oMySaleBase.SaveToDB()
                            Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                        Else
                            Call GetXmlRetBase(oXMLRet, oRootRet, False, "必须本人进行此操作!")
                        End If
                    Case 1
                        ' Counts the records already at type 1 whose SalesNo equals the
                        ' LG_GetParaStr(101) value, not the record's own SalesNo. The count is
                        ' queried again for every record in the list.
                        rtSelect = G_objService.DB_ExecSelectSQL("Select Count(*) From MySaleBase Where SaleBaseType=1 And SalesNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "'", False)
                        ' The limit is the system value read with key 9999, and the comparison is
                        ' strict. For example, with a limit of 20 and 20 existing records, the
                        ' next one is refused with a message quoting the limit.
                        If G_objService.SB_MyVal(rtSelect.Fields(0).Value) < G_objService.SB_MyVal(G_objService.DB_GetSystemValue(9999)) Then
                            If LCase(G_objService.LG_GetParaStr(101)) = LCase(oMySaleBase.SalesNo) Or G_IsSysAdmin(G_objService) Then
                                oMySaleBase.SaleBaseType = 1
                                oMySaleBase.CheckDate = Now()
                                oMySaleBase.CheckFlag = 1
                                oMySaleBase.CheckPersonNo = G_objService.LG_GetParaStr(101)
                                ' ExceedDate is set one calendar year after the CheckDate just
                                ' assigned.
                                oMySaleBase.ExceedDate = DateAdd(DateInterval.Year, 1, oMySaleBase.CheckDate)
                                oMySaleBase.SaveToDB()
                                Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                            Else
                                Call GetXmlRetBase(oXMLRet, oRootRet, False, "必须本人进行此操作!")
                            End If

                        Else
                            Call GetXmlRetBase(oXMLRet, oRootRet, False, "你所拥有的优先权客户不能超过" & G_objService.DB_GetSystemValue(9999) & "个!")

                        End If
                    ' Type 2 stamps the SaleOver date, flag and person in addition to the type.
                    Case 2
                        oMySaleBase.SaleBaseType = 2
                        oMySaleBase.SaleOverDate = Now()
                        oMySaleBase.SaleOverFlag = 1
                        oMySaleBase.SaleOverPersonNo = G_objService.LG_GetParaStr(101)
                        oMySaleBase.SaveToDB()
                        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                    Case 3
                        oMySaleBase.SaleBaseType = 3
                        oMySaleBase.SaveToDB()
                        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                    Case 4
                        oMySaleBase.SaleBaseType = 4
                        oMySaleBase.SaveToDB()
                        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                    Case 5
                        oMySaleBase.SaleBaseType = 5
                        oMySaleBase.SaveToDB()
                        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                    Case 6
                        oMySaleBase.SaleBaseType = 6
                        oMySaleBase.SaveToDB()
                        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                    Case 100
                        If LCase(G_objService.LG_GetParaStr(101)) = LCase(oMySaleBase.SalesNo) Or G_IsSysAdmin(G_objService) Then
                            oMySaleBase.SaleBaseType = 100
                            oMySaleBase.SaveToDB()
                            Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                        Else
                            Call GetXmlRetBase(oXMLRet, oRootRet, False, "必须本人进行此操作!")
                        End If
                    ' Type 200 also clears SalesNo, which removes the record from every later
                    ' ownership match.
                    Case 200
                        If LCase(G_objService.LG_GetParaStr(101)) = LCase(oMySaleBase.SalesNo) Or G_IsSysAdmin(G_objService) Then
                            oMySaleBase.SaleBaseType = 200
                            oMySaleBase.SalesNo = ""
                            oMySaleBase.SaveToDB()
                            Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
                        Else
                            Call GetXmlRetBase(oXMLRet, oRootRet, False, "必须本人进行此操作!")
                        End If

                End Select
            End If
        Next
        SaleBaseType = True
    End Function
    '拜访完
    Function VisitOver(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim blnSub As Boolean = False
        Dim i As Long

        ' For each MySaleDiary ID in the comma list, the code sets SaleStatus and OverFlag to 1
        ' and stamps the current time and the LG_GetParaStr(101) value. No return XML is written,
        ' and the result is always True.
        Dim oMySaleBase As New MySaleDiary
        oMySaleBase.SetService(G_objService)
        Dim strRealArr As String = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))


        For i = 1 To G_objService.SB_SeperateGetCount(strRealArr, ",")
            If oMySaleBase.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strRealArr, i, ","))) = True Then
                oMySaleBase.SaleStatus = 1
                oMySaleBase.OverDate = Now()
                oMySaleBase.OverFlag = 1
                oMySaleBase.OverPersonNo = G_objService.LG_GetParaStr(101)
                oMySaleBase.SaveToDB()
            End If
        Next
        VisitOver = True
    End Function
    ''' <summary>
    ''' Combines the cargo names of all house bills under one MBL ID into two return elements,
    ''' SumCargoNameC and SumCargoName. SvcHBill is joined to SvcOrderCargoName and SvcOrderQuantity
    ''' through their ID columns, and rows are filtered by OrderBillID.
    ''' </summary>
    Private Function MBLCombineHBLCargoName(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim MBLMainID As Integer
        Dim rt As ADODB.Recordset
        Dim SumCargoNameC As String
        Dim CargoName As String
        Dim CargoMark As String
        MBLMainID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))

        ' Only a non-positive ID gets an explicit error message. The later failure paths return
        ' False with no return XML.
        If MBLMainID <= 0 Then
            Call GetXmlRetBase(oXMLRet, oRootRet, False, "MBL Error!")
            MBLCombineHBLCargoName = False
            Exit Function
        End If
        SumCargoNameC = ""
        CargoName = ""
        CargoMark = ""
        rt = G_objService.DB_ExecSelectSQL("Select CargoNameC,CargoName,Mark From SvcHBill,SvcOrderCargoName,SvcOrderQuantity Where SvcHBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcHBill.OrderBillID=" & MBLMainID.ToString, False)
        If rt.EOF = True Then
            MBLCombineHBLCargoName = False
            Exit Function
        End If
        ' Each value is appended after its separator, so every result starts with one. For
        ' example, rows "A" and "B" give " A B" for SumCargoNameC and CRLF A CRLF B for
        ' SumCargoName.
        Do While rt.EOF = False
            SumCargoNameC = SumCargoNameC & " " & G_objService.SB_MyTrim(rt.Fields("CargoNameC").Value)
            CargoName = CargoName & Chr(13) & Chr(10) & G_objService.SB_MyTrim(rt.Fields("CargoName").Value)
            CargoMark = CargoMark & Chr(13) & Chr(10) & G_objService.SB_MyTrim(rt.Fields("Mark").Value)
            rt.MoveNext()
        Loop


        ' Trimming before the length checks means that rows whose texts are all empty leave only
        ' separators, and the call fails.
        If SumCargoNameC.Trim().Length > 0 Then
            If CargoName.Trim().Length > 0 Then
                Call AddOneElem(oXMLRet, oRootRet, "SumCargoNameC", SumCargoNameC)
                Call AddOneElem(oXMLRet, oRootRet, "SumCargoName", CargoName)
            Else
                MBLCombineHBLCargoName = False
                Exit Function
            End If
        Else
            MBLCombineHBLCargoName = False
            Exit Function
        End If
        Call GetXmlRetBase(oXMLRet, oRootRet, True, "Successfully!")
        MBLCombineHBLCargoName = True

    End Function
    ''' <summary>
    ''' Sets CertFlag to 1 on each SysPrvHardWare ID in the comma list that loads. One object is
    ''' reused across the items. IDs that do not load are skipped, and success is reported either
    ''' way.
    ''' </summary>
    Private Function PrvHardWareCheck(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim HardWareArr As String
        Dim i As Integer
        Dim intItemID As Integer
        Dim oSysPrvHardWare As New SysPrvHardWare
        oSysPrvHardWare.SetService(G_objService)
        HardWareArr = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        For i = 1 To G_objService.SB_SeperateGetCount(HardWareArr, ",")

            intItemID = G_objService.SB_SeperateGetItem(HardWareArr, i, ",")
            If oSysPrvHardWare.LoadFromDB(intItemID) = True Then
                oSysPrvHardWare.CertFlag = 1
                oSysPrvHardWare.SaveToDB()
            End If

        Next
        PrvHardWareCheck = True
        Call GetXmlRetBase(oXMLRet, oRootRet, True, "成功!")
        PrvHardWareCheck = True
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes each SysPrvAllDetail ID in the comma list. GetXmlRetBase is called once per item
    ''' with the current m_strErrorMsg text. The result is never assigned, so callers get False and
    ''' must read the outcome from the return XML.
    ''' </summary>
    Private Function PrveUserGrpDelOther(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim i As Integer
        Dim DtlIDArr As String
        Dim intItemID As Integer
        Dim oSysPrvControlItem As New SysPrvAllDetail
        DtlIDArr = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        For i = 1 To G_objService.SB_SeperateGetCount(DtlIDArr, ",")
            intItemID = G_objService.SB_SeperateGetItem(DtlIDArr, i, ",")
            oSysPrvControlItem.SetService(G_objService)
            If oSysPrvControlItem.Delete(intItemID) = True Then
                Call GetXmlRetBase(oXMLRet, oRootRet, True, Me.m_strErrorMsg)
            Else
                Call GetXmlRetBase(oXMLRet, oRootRet, False, Me.m_strErrorMsg)
            End If

        Next
        Exit Function
    End Function
    ''' <summary>
    ''' Adds each ID in the comma list of parameter 2 to the privilege given in parameter 1, through
    ''' a fresh SysPrvAllDetail object per item. An empty list writes nothing to the return XML.
    ''' </summary>
    Private Function PrveUserGrpAddOther(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim PreviligeID As Integer
        PreviligeID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))

        Dim intItemID As Integer
        Dim GrpIDArr As String
        Dim i As Integer
        Dim oSysPrvAllDetail As SysPrvAllDetail
        GrpIDArr = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        If GrpIDArr <> "" Then

            For i = 1 To G_objService.SB_SeperateGetCount(GrpIDArr, ",")
                oSysPrvAllDetail = New SysPrvAllDetail
                oSysPrvAllDetail.SetService(G_objService)
                intItemID = G_objService.SB_SeperateGetItem(GrpIDArr, i, ",")

                If oSysPrvAllDetail.AddToPrvAllDetail(intItemID, PreviligeID) = True Then
                    Call GetXmlRetBase(oXMLRet, oRootRet, True, Me.m_strErrorMsg)
                Else
                    ' A failure copies the object's ErrorMessage into m_strErrorMsg, and that text
                    ' then also travels with any later successful items in the same call.
                    Me.m_strErrorMsg = oSysPrvAllDetail.ErrorMessage
                    Call GetXmlRetBase(oXMLRet, oRootRet, False, Me.m_strErrorMsg)
                End If
            Next

        End If
        Exit Function
    End Function

    ''' <summary>
    ''' Copies the chosen SysPrvControlItem rows into SysPrvControl for the privilege in parameter
    ''' 1. Each copy gets LockType 11 and the row's FormListIndex, ControlName and ControlDesc.
    ''' Single quotes are doubled in the copied text.
    ''' </summary>
    Private Function PrveUserGrpAddControl(ByRef oXMLPara As System.Xml.XmlDocument, ByRef oRootPara As System.Xml.XmlElement, ByRef oXMLRet As System.Xml.XmlDocument, ByRef oRootRet As System.Xml.XmlElement) As Boolean
        Dim PreviligeID As Integer
        PreviligeID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))

        Dim GrpIDArr As String

        GrpIDArr = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        Dim blnAdd As Boolean = True

        Dim strSQLAdd As String = ""
        Dim strGrpID As String = ""
        Dim i As Integer
        Dim rtSelect As ADODB.Recordset
        If GrpIDArr <> "" Then
            For i = 1 To G_objService.SB_SeperateGetCount(GrpIDArr, ",")
                ' Builds a string such as " OR PrvControlItemID=3 OR PrvControlItemID=7". Each
                ' item passes through SB_MyVal and CInt first, so only integers reach the SQL.
                strGrpID = strGrpID & " OR PrvControlItemID=" & CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(GrpIDArr, i, ",")))
            Next
            ' Taking Right with the length minus 3 drops the leading " OR", which leaves a valid
            ' OR chain inside the parentheses.
            strSQLAdd = "Select * from SysPrvControlItem Where (" & Microsoft.VisualBasic.Right(strGrpID, strGrpID.Length - 3) & ")"
            rtSelect = G_objService.DB_ExecSelectSQL(strSQLAdd, False)
            strSQLAdd = ""
            Do While rtSelect.EOF = False
                ' The INSERT statements are joined with newlines and sent in one DB_ExecUpdateSQL
                ' batch.
                strSQLAdd = strSQLAdd & "Insert Into SysPrvControl(PreviligeID,FormListIndex,ControlName,LockType,ControlDesc) Values(" & PreviligeID & "," & G_objService.SB_MyTrim(rtSelect.Fields("FormListIndex").Value) & ",'" & Replace(G_objService.SB_MyTrim(rtSelect.Fields("ControlName").Value), "'", "''") & "',11,'" & Replace(G_objService.SB_MyTrim(rtSelect.Fields("ControlDesc").Value), "'", "''") & "')" & vbNewLine
                rtSelect.MoveNext()
            Loop

            ' If no control items match, nothing is executed and blnAdd stays True, so success is
            ' reported with no rows added.
            If strSQLAdd.Length > 0 Then
                blnAdd = G_objService.DB_ExecUpdateSQL(strSQLAdd, False)
            End If
            If blnAdd = True Then
                Call GetXmlRetBase(oXMLRet, oRootRet, True, G_objService.ErrorMessage)


            Else
                Call GetXmlRetBase(oXMLRet, oRootRet, False, G_objService.ErrorMessage)
            End If
        End If
        Exit Function
    End Function
    
End Class
