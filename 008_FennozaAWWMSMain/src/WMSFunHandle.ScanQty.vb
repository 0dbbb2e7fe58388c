' Handles scan requests from handheld devices against warehouse documents: outbound picking
' quantities for a pre-out order, lookup of an inbound pallet bill by barcode, and recording goods
' arriving against an inbound bill. Each handler reads a SysHandleRecv and fills the SysHandleSend
' through SubMakeRetData, returning the same success flag. The two scan handlers follow one
' pipeline: merge the scanned barcodes into a string grid, map each to a material number, validate
' every row, and only then write quantities through the WMSOutPreItem or WMSInPreItem objects.
' Both render their result as HTML through SubGetHTMLRet from the strTagRow and strTagConent
' arrays.
Option Explicit On

Imports System.Linq
Imports System
Imports ADODB
Imports CalvoBex
Imports LanleTec
Imports AWTruckBase
Imports AWFinMain
Imports AWSvcMain

''' <summary>
''' WMS 业务处理，不适合放到 AWSysScript 中的业务处理 为保证可以执行效率，将在此分部类中实现
''' </summary>
''' <remarks></remarks>
Partial Public Class WMSFunHandle
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' 处理出库单扫描出库数量
    ''' </summary>
    ''' <param name="oDataRecv"></param>
    ''' <param name="oDataRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HandleB2CScanQty(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, _
                    ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        ' strTagRow and strTagConent each have 11 slots (0 to 10) for SubGetHTMLRet. Rows carry
        ' the success summary and content slot 0 carries the error list. vSingleLine stores
        ' numbers as text, so they are read back through SB_MyVal.
        Dim strTagRow(10) As String, strTagConent(10) As String, vSingleLine(,) As String
        Dim iLineIndex As Integer = 0, iCargoIndex As Integer = 0
        Dim strTagTitle As String = ""
        ' Each slot is set to an empty string before any row text is appended or the arrays are
        ' rendered.
        For iLineIndex = 0 To strTagConent.GetLength(0) - 1
            strTagRow(iLineIndex) = ""
            strTagConent(iLineIndex) = ""
        Next

        ' Grid columns: 0 barcode, 1 scanned count, 2 material number, 3 WMSOutPreItem ID (-1 when
        ' not found), 4 quantity still to ship. There is room for 101 rows, and iOutIndex counts
        ' the rows in use.
        ReDim vSingleLine(100, 4)
        Dim iOutIndex As Integer
        iOutIndex = 0

        ' Any value below 1 is rejected before anything is read or written.
        Dim iOutPreID As Integer = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If iOutPreID < 1 Then
            Me.SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If
        If oDataRecv.BarCode1Array.Length < 1 Then
            Me.SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If

        Dim strCargoNo As String = ""
        ' ScanCount selects the mode. Zero means each barcode entry is one piece and repeats are
        ' merged. A nonzero value means exactly one barcode shipped in that quantity.
        Dim dblQty As Decimal = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If dblQty = 0 Then
            ' Example: entries "ab", "AB", "cd" give rows ("AB", 2) and ("CD", 1) with iOutIndex
            ' 2. Matching is on upper-cased text, and empty entries are skipped.
            For iLineIndex = 0 To oDataRecv.BarCode1Array.Length - 1
                Dim bFind As Boolean = False
                strCargoNo = oDataRecv.BarCode1Array(iLineIndex).ToUpper
                If strCargoNo.Length > 0 Then
                    ' When a match is found, Exit For leaves iCargoIndex on the matching row,
                    ' which the Else branch below then increments.
                    For iCargoIndex = 0 To iOutIndex - 1
                        If vSingleLine(iCargoIndex, 0) = strCargoNo Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If bFind = False Then
                        vSingleLine(iOutIndex, 0) = strCargoNo
                        vSingleLine(iOutIndex, 1) = 1
                        iOutIndex = iOutIndex + 1
                    Else
                        vSingleLine(iCargoIndex, 1) = G_objService.SB_MyVal(vSingleLine(iCargoIndex, 1)) + 1
                    End If
                End If
            Next
        Else
            If oDataRecv.BarCode1Array.Length <> 1 Then
                Me.SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            iOutIndex = 1
            ' In quantity mode the barcode is kept exactly as sent, without upper-casing.
            vSingleLine(0, 0) = oDataRecv.BarCode1Array(0)
            vSingleLine(0, 1) = dblQty
        End If
        ' This can only fail in piece mode, when every barcode entry was empty.
        If iOutIndex < 1 Then
            Me.SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If
        Dim strSql As String = ""

        '所有的条形码转化为物料编号
        Dim rsTemp As Recordset
        For iLineIndex = 0 To iOutIndex - 1
            strCargoNo = vSingleLine(iLineIndex, 0)
            ' Each row is resolved independently. Only the first WMSOutPreItem row matching the
            ' order and material number is read.
            vSingleLine(iLineIndex, 2) = modWMSConvert.SubCvtBarCodeToMaterialNo(G_objService, strCargoNo)

            rsTemp = G_objService.DB_ExecSelectSQL("Select OutPreItemID,OutPreItemQty,OutPreItemOutQty From WMSOutPreItem Where OutPreMainID=" & _
                                                                 iOutPreID & " And OutPreItemCargoNo='" & Replace(vSingleLine(iLineIndex, 2), "'", "''") & "'", False)
            If rsTemp.EOF Then
                vSingleLine(iLineIndex, 3) = -1
                vSingleLine(iLineIndex, 4) = 0
            Else
                vSingleLine(iLineIndex, 3) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
                ' The remaining quantity is ordered minus already shipped. For example, 10 ordered
                ' and 3 shipped gives 7.
                vSingleLine(iLineIndex, 4) = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)
            End If
        Next

        ' strErrorMsg is a class member and is reset here. Every row is checked, so all problems
        ' are reported together, joined by <BR>, and nothing is saved if any problem exists.
        strErrorMsg = ""
        '判断料号是否有对应
        For iLineIndex = 0 To iOutIndex - 1
            If vSingleLine(iLineIndex, 2).Length = 0 Then
                strErrorMsg = strErrorMsg & "条码" & vSingleLine(iLineIndex, 0) & "未匹配到对应商品!<BR>"
            End If

            If G_objService.SB_MyVal(vSingleLine(iLineIndex, 3)) < 1 Then
                strErrorMsg = strErrorMsg & "条码" & vSingleLine(iLineIndex, 0) & "未找到对应的出库商品!<BR>"
            End If

            ' Example: scanning 8 against 7 remaining adds an error for that barcode.
            If G_objService.SB_MyVal(vSingleLine(iLineIndex, 1)) > G_objService.SB_MyVal(vSingleLine(iLineIndex, 4)) Then
                strErrorMsg = strErrorMsg & "条码" & vSingleLine(iLineIndex, 0) & "扫描数量" & G_objService.SB_MyVal(vSingleLine(iLineIndex, 1)) & "不能大于出库数量" & G_objService.SB_MyVal(vSingleLine(iLineIndex, 4)) & "!<BR>"
            End If
        Next

        If strErrorMsg.Length > 0 Then
            strTagConent(0) = strErrorMsg
            Me.SubMakeRetData(oDataRet, False, "扫描商品错误!", "", Me.SubGetHTMLRet(strTagTitle, strTagRow, strTagConent), "", -1)
            Return False
        End If
        Dim objMat As New MTMaterial
        objMat.SetService(G_objService)
        ' A single WMSOutPreItem object is reused and reloaded for each row written.
        Dim objOutItem As New WMSOutPreItem 'WMSOutPreItem
        objOutItem.SetService(G_objService)
        Dim iItemID As Integer
        iItemID = -1
        ' The validation above required an item ID of 1 or more on every row, so every row is
        ' saved here.
        If dblQty = 0 Then
            Dim dblTotQty As Decimal = 0

            For iLineIndex = 0 To iOutIndex - 1
                iItemID = G_objService.SB_MyVal(vSingleLine(iLineIndex, 3))
                If iItemID >= 1 Then
                    objOutItem.LoadFromDB(iItemID)
                    objOutItem.OutPreItemOutQty = objOutItem.OutPreItemOutQty + G_objService.SB_MyVal(vSingleLine(iLineIndex, 1))
                    objOutItem.SaveToDB()
                End If
                dblTotQty = dblTotQty + G_objService.SB_MyVal(vSingleLine(iLineIndex, 1))
                ' The remaining quantity is read after the save. For example, 10 ordered with 3
                ' already shipped and 2 scanned now reports 5 left.
                strTagRow(1) = strTagRow(1) & "条码" & vSingleLine(iLineIndex, 0) & "出库" & vSingleLine(iLineIndex, 1) & "件，剩余" & (objOutItem.OutPreItemQty - objOutItem.OutPreItemOutQty) & "件<BR>"

            Next
        Else

            ' Quantity mode always has exactly one row, at index 0.
            iItemID = G_objService.SB_MyVal(vSingleLine(0, 3))
            objOutItem.LoadFromDB(iItemID)
            objOutItem.OutPreItemOutQty = objOutItem.OutPreItemOutQty + G_objService.SB_MyVal(vSingleLine(0, 1))
            objOutItem.SaveToDB()
            strTagRow(1) = "商品条码: " & oDataRecv.BarCode1Array(0)
            strTagRow(2) = "应出数量: " & objOutItem.OutPreItemQty
            ' This shows the raw ScanCount text as received.
            strTagRow(3) = "本次扫描: " & oDataRecv.ScanCount
            strTagRow(4) = "未出数量: " & (objOutItem.OutPreItemQty - objOutItem.OutPreItemOutQty)
            ' Only when the scanned item is now fully shipped does the reply list the order's
            ' other unfinished items.
            If (objOutItem.OutPreItemQty - objOutItem.OutPreItemOutQty) = 0 Then
                Dim iLpt As Integer
                iLpt = 0
                ' The LEFT JOIN keeps order lines that have no MTMaterial record. Their name and
                ' brand then come from null fields passed through SB_MyTrim.
                strSql = "Select OutPreItemID,OutPreItemQty,OutPreItemOutQty,MaterialNameC,LableName " & _
                 "From WMSOutPreItem LEFT JOIN MTMaterial ON WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo " & _
                 "Where (OutPreItemQty-OutPreItemOutQty)>0 And WMSOutPreItem.OutPreMainID=" & iOutPreID


                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If rsTemp.EOF Then
                    strTagRow(5) = "拣货结果: 此订单已经全部拣货完成!"
                Else
                    ' At most five items are written, into slots 5 to 9. The loop still walks
                    ' every row, with iLpt counting them all.
                    Do While rsTemp.EOF = False
                        If iLpt < 5 Then strTagRow(5 + iLpt) = _
                            "未拣货货物" & iLpt + 1 & ": " & _
                            G_objService.SB_MyTrim(rsTemp.Fields("MaterialNameC").Value) & _
                            " (" & G_objService.SB_MyTrim(G_objService.SB_MyVal(rsTemp.Fields("OutPreItemQty").Value) - _
                            G_objService.SB_MyVal(rsTemp.Fields("OutPreItemOutQty").Value)) & _
                            ") 品牌：" & G_objService.SB_MyTrim(rsTemp.Fields("LableName").Value)
                        rsTemp.MoveNext()
                        iLpt = iLpt + 1
                    Loop

                End If
            End If
        End If
        ' Success carries the HTML summary built in whichever mode ran.
        Me.SubMakeRetData(oDataRet, True, "", "", Me.SubGetHTMLRet(strTagTitle, strTagRow, strTagConent), "", -1)
        Return True

    End Function


    ''' <summary>
    ''' 处理入库托单查询
    ''' </summary>
    ''' <param name="oDataRecv"></param>
    ''' <param name="oDataRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function HandleQryOBLIn(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, _
                    ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim rsTemp As Recordset
        Dim iItemID As Integer
        ' The first barcode is cut to its first 12 characters, or kept whole if shorter. It is
        ' matched against either SubOrderBillCode or MBarCode, and the first matching bill is
        ' used.
        If oDataRecv.BarCode1Array.Length > 0 Then
            rsTemp = G_objService.DB_ExecSelectSQL("Select OrderBillID,DRCode,OverFlag From SvcOrderBill Where SubOrderBillCode='" & _
                                             Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "' OR MBarCode='" & Replace(Left(oDataRecv.BarCode1Array(0), 12), "'", "''") & "'", False)
            If rsTemp.EOF = False Then
                ' The receiving page is only opened when OverFlag is below 1. Otherwise the reply
                ' reports the bill as completed.
                If rsTemp.Fields("OverFlag").Value < 1 Then
                    iItemID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)

                    Dim strUID As String = oDataRecv.MakeGetAttPara("UID")
                    ' The page URL carries the bill ID as MainKey and passes the request's UID
                    ' through unchanged.
                    oDataRet.URLShow = oDataRecv.BaseURL & "/WMSHandle/HD_WMS_OBLInRec.aspx?" & _
                           "MainKey=" & iItemID.ToString & _
                           "&UID=" + strUID & _
                           ""

                    oDataRet.ReturnID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
                    oDataRet.RetCode = G_objService.SB_MyTrim(rsTemp.Fields("DRCode").Value)
                    oDataRet.ErrorMessage = "OK!"
                    oDataRet.IsOK = True
                Else
                    Me.SubMakeRetData(oDataRet, False, "条形码为" & oDataRecv.BarCode1Array(0) & "入库托单已完成!", "", "", "", -1)
                End If
            Else
                Me.SubMakeRetData(oDataRet, False, "未找到条形码为" & oDataRecv.BarCode1Array(0) & "的入库托单!", "", "", "", -1)
            End If
        Else
            Me.SubMakeRetData(oDataRet, False, "条码不能为空!", "", "", "", -1)
            oDataRet.IsOK = False
        End If
        ' The return value mirrors IsOK, which every branch above sets.
        Return oDataRet.IsOK
    End Function

    ''' <summary>
    ''' 处理发生组织单据商品到货检查
    ''' </summary>
    ''' <param name="oDataRecv"></param>
    ''' <param name="oDataRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HandleMakeOBLInMatCheck(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, _
                    ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        ' This is the same grid layout as the outbound handler, but with four columns: 0 barcode,
        ' 1 count, 2 material number, 3 line ID from SubCvtCargoNoToInPreItemID.
        Dim strTagRow(10) As String, strTagConent(10) As String, vSingleLine(,) As String
        Dim iLineIndex As Integer = 0, iCargoIndex As Integer = 0
        Dim strTagTitle As String = ""
        For iLineIndex = 0 To strTagConent.GetLength(0) - 1
            strTagRow(iLineIndex) = ""
            strTagConent(iLineIndex) = ""
        Next

        ReDim vSingleLine(100, 3)
        Dim iOutIndex As Integer
        iOutIndex = 0

        Dim iPreUID As Integer = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OrderBillID"))
        If iPreUID < 1 Then
            Me.SubMakeRetData(oDataRet, False, "OrderBillID不能为空!", "", "", "", -1)
            Return False
        End If
        If oDataRecv.BarCode1Array.Length < 1 Then
            Me.SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If

        Dim strCargoNo As String = ""
        Dim dblQty As Decimal = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' The same two modes apply: per-piece merging when ScanCount is zero, or one barcode with
        ' an explicit quantity otherwise.
        If dblQty = 0 Then
            For iLineIndex = 0 To oDataRecv.BarCode1Array.Length - 1
                Dim bFind As Boolean = False
                strCargoNo = oDataRecv.BarCode1Array(iLineIndex).ToUpper
                If strCargoNo.Length > 0 Then
                    For iCargoIndex = 0 To iOutIndex - 1
                        If vSingleLine(iCargoIndex, 0) = strCargoNo Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If bFind = False Then
                        vSingleLine(iOutIndex, 0) = strCargoNo
                        vSingleLine(iOutIndex, 1) = 1
                        iOutIndex = iOutIndex + 1
                    Else
                        vSingleLine(iCargoIndex, 1) = G_objService.SB_MyVal(vSingleLine(iCargoIndex, 1)) + 1
                    End If
                End If
            Next
        Else
            If oDataRecv.BarCode1Array.Length <> 1 Then
                Me.SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            iOutIndex = 1
            vSingleLine(0, 0) = oDataRecv.BarCode1Array(0)
            vSingleLine(0, 1) = dblQty
        End If
        If iOutIndex < 1 Then
            Me.SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If

        '所有的条形码转化为物料编号
        For iLineIndex = 0 To iOutIndex - 1
            strCargoNo = vSingleLine(iLineIndex, 0)
            vSingleLine(iLineIndex, 2) = modWMSConvert.SubCvtBarCodeToMaterialNo(G_objService, strCargoNo)
            ' Column 3 is looked up per material within this bill. The save loop treats values of
            ' 1 or more as existing lines.
            vSingleLine(iLineIndex, 3) = SubCvtCargoNoToInPreItemID(G_objService, iPreUID, vSingleLine(iLineIndex, 2))
        Next

        ' Only barcodes with no material mapping are rejected. Unlike outbound, there is no
        ' quantity ceiling, and missing bill lines are created rather than refused.
        strErrorMsg = ""
        '判断料号是否有对应
        For iLineIndex = 0 To iOutIndex - 1
            If vSingleLine(iLineIndex, 2).Length = 0 Then
                strErrorMsg = strErrorMsg & "条码" & vSingleLine(iLineIndex, 0) & "未匹配到对应商品!<BR>"
            End If
        Next

        If strErrorMsg.Length > 0 Then
            strTagConent(0) = strErrorMsg
            Me.SubMakeRetData(oDataRet, False, "扫描商品错误!", "", Me.SubGetHTMLRet(strTagTitle, strTagRow, strTagConent), "", -1)
            Return False
        End If

        Dim strTmpProduceDate As String = ""
        Dim iPkgNum As Integer, dtTmpProduceDate As DateTime
        ' ScanWT carries a package count, and zero or a negative value becomes 1.
        iPkgNum = G_objService.SB_MyVal(oDataRecv.ScanWT)
        If iPkgNum <= 0 Then iPkgNum = 1
        dtTmpProduceDate = "1900-01-01"
        ' ScanVOL carries an expiry date as yyyymmdd. A value of 1 or less means none was given
        ' and the default is kept. Any other value must be exactly 8 characters and numerically
        ' above 20000101. It is then sliced into year, month and day and rejoined with dashes
        ' before DB_MyDate converts it.
        If G_objService.SB_MyVal(oDataRecv.ScanVOL) > 1 Then
            If oDataRecv.ScanVOL.Length = 8 And G_objService.SB_MyVal(oDataRecv.ScanVOL) > 20000101 Then
                strTmpProduceDate = oDataRecv.ScanVOL
                Dim strYY As String = strTmpProduceDate.Substring(0, 4)
                Dim strMM As String = strTmpProduceDate.Substring(4, 2)
                Dim strDD As String = strTmpProduceDate.Substring(6, 2)
                strTmpProduceDate = strYY & "-" & strMM & "-" & strDD
                dtTmpProduceDate = G_objService.DB_MyDate(strTmpProduceDate)
                ' A conversion result earlier than this threshold is treated as an unreadable
                ' date, and the request stops before any save.
                If dtTmpProduceDate < "1910-01-01" Then
                    Me.SubMakeRetData(oDataRet, False, "保质日期错误,格式yyyymmdd", "", "", "", -1)
                    Return False
                End If
            Else

                Me.SubMakeRetData(oDataRet, False, "保质日期必须为8位,格式yyyymmdd", "", "", "", -1)
                Return False
            End If


        End If

        Dim objMat As New MTMaterial
        objMat.SetService(G_objService)
        Dim objInItem As New WMSInPreItem
        objInItem.SetService(G_objService)
        Dim dblTotQty As Decimal = 0
        Dim iItemID As Integer
        iItemID = -1
        For iLineIndex = 0 To iOutIndex - 1
            iItemID = G_objService.SB_MyVal(vSingleLine(iLineIndex, 3))
            ' Rows whose ID is 1 or above update the existing line. All others create a new line on
            ' this bill.
            If iItemID >= 1 Then
                objInItem.LoadFromDB(iItemID)
                objInItem.ReadyItemQty += G_objService.SB_MyVal(vSingleLine(iLineIndex, 1))
                ' Package count, amount and expiry are only touched in piece mode; quantity mode
                ' only adds to ReadyItemQty. When system value 21081 is positive, amount becomes
                ' unit price times ready quantity (price 2.5 and quantity 4 give 10). Otherwise
                ' the package count grows by iPkgNum once per barcode row, whatever that row's
                ' count.
                If dblQty = 0 Then
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21081)) > 0 Then objInItem.InPreItemAmount = objInItem.InPreItemPri * objInItem.ReadyItemQty Else objInItem.ReadyItemPkgQty += iPkgNum
                    objInItem.ExpiryDate = dtTmpProduceDate
                End If
                objInItem.SaveToDB()
            Else
                ' ClearData resets the reused object, so fields loaded for an earlier row are not
                ' carried into the new line. The bill ID and cargo number are assigned before
                ' MakeDefFromMaterial runs.
                objInItem.ClearData(False)
                objInItem.OrderBillID = iPreUID
                objInItem.InPreItemCargoNo = G_objService.SB_MyTrim(vSingleLine(iLineIndex, 2))
                objInItem.MakeDefFromMaterial()
                objMat.LoadFromDB(objInItem.InPreItemCargoNo)
                objInItem.InPreItemCargoName = objMat.MaterialNameC
                objInItem.InPreItemStyleNo = objMat.CargoStyleNo
                objInItem.InPreItemCodeNo = objMat.CargoCodeNo
                objInItem.InPreItemType = 1
                objInItem.ReadyItemQty = G_objService.SB_MyVal(vSingleLine(iLineIndex, 1))
                If dblQty = 0 Then
                    ' A new line follows the same amount-or-package rule. The package count is
                    ' added to whatever value the object holds after ClearData and
                    ' MakeDefFromMaterial.
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21081)) > 0 Then objInItem.InPreItemAmount = objInItem.InPreItemPri * objInItem.ReadyItemQty Else objInItem.ReadyItemPkgQty += iPkgNum

                    objInItem.ExpiryDate = dtTmpProduceDate
                End If
                objInItem.SaveToDB()
            End If
            dblTotQty = dblTotQty + G_objService.SB_MyVal(vSingleLine(iLineIndex, 1))
            ' Each barcode row adds one line to the summary, showing its merged count.
            strTagRow(1) = strTagRow(1) & "条码" & vSingleLine(iLineIndex, 0) & "入库" & vSingleLine(iLineIndex, 1) & "件<BR>"

        Next


        ' Success is reported only after every row has been saved.
        Me.SubMakeRetData(oDataRet, True, "", "", Me.SubGetHTMLRet(strTagTitle, strTagRow, strTagConent), "", -1)
        Return True
    End Function

End Class
