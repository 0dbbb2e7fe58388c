' Handles two scanner requests for a warehouse: checking a picked pallet against an outbound
' allocation, and receiving scanned goods onto a pallet for an inbound order. Each handler checks
' the request fields and reads tables through G_objService. It writes changes through entity
' objects such as WMSOutPreItemDtl, WMSInItem and WMSPallet, and answers through SubMakeRetData.
' Each returns False at the first failed check. The private SubCvt helpers turn a cargo number
' plus a parent order ID into a child row ID, returning -1 when nothing matches.
Imports System.math
Imports adodb.recordset
Imports CalvoBex
Imports System.Data.SqlClient
Imports SysPrtTemplet.SysHandle
Imports SysPrtTemplet
Imports SysPrtTemplet.Prod.A4
Imports Syspwr.AWTruck.Lib.DispCarg
Imports Fennoza.AWWMSMain.modWMSConvert
Imports AWTruckMain.AWTruckFunHandle
Imports AWSvcMain
Imports AWFinMain.AWFinFunHandle
Imports LanleTec.AWFMSFunHandle

Partial Public Class WMSFunHandle
    Inherits SysBaseCargo
    ''' <summary>
    ''' Needs the pallet barcode in BarCode1Array(0), a positive ScanCount and the OutPreMainID
    ''' attribute. Only unchecked detail rows (PreChkFlag=0) of type 0 for that order and pallet
    ''' take part. If the scanned count matches their total, each of those rows is marked as
    ''' checked.
    ''' </summary>
    Public Function HandleOPChkPallet(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim strTitle(10) As String, strData(10) As String
        Dim strValue As String = ""
        Dim nTemp As Integer = 0, lValue As Integer, lPalletID As Integer, lOutPreMainID As Integer
        Dim dbValue As Decimal
        Dim objOutPreItemDtl As WMSOutPreItemDtl
        Dim rsPtr As adodb.Recordset
        Dim sMainSql As String, strSql As String

        For nTemp = 0 To strTitle.GetLength(0) - 1
            strTitle(nTemp) = ""
            strData(nTemp) = ""
        Next
        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "托盘条码不能为空!", "", "", "", -1)
            Return False
        End If

        ' ScanCount is the number of pieces the operator counted, so a zero or negative value is
        ' rejected before any lookup.
        dbValue = G_objService.SB_MyVal(oDataRecv.ScanCount)
        If dbValue <= 0 Then
            SubMakeRetData(oDataRet, False, "配货数量不能为空!", "", "", "", -1)
            Return False
        End If

        lOutPreMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("OutPreMainID"))
        If lOutPreMainID < 1 Then
            SubMakeRetData(oDataRet, False, "OutPreMainID不能为空!", "", "", "", -1)
            Return False
        End If

        ' Single quotes are doubled so the barcode can sit inside the SQL literal. Only the first
        ' barcode is used.
        rsPtr = G_objService.DB_ExecSelectSQL("Select * From WMSPallet where  PalletBarCode='" & Replace(oDataRecv.BarCode1Array(0), "'", "''") & "' ", False)
        If rsPtr.EOF Then
            SubMakeRetData(oDataRet, False, "未找到条码为" & oDataRecv.BarCode1Array(0) & "的托盘信息！", "", "", "", -1)
            Return False
        End If
        lPalletID = G_objService.SB_MyVal(rsPtr.Fields("PalletID").Value)

        Dim sNewBar As String = ""
        objOutPreItemDtl = New WMSOutPreItemDtl : objOutPreItemDtl.SetService(G_objService)

        ' AllocQty is the total still waiting to be checked for this order on this pallet.
        ' PalletInCount is what the pallet took in minus pieces already shipped, which is what is
        ' left on it.
        sMainSql = "Select SUM(PreItemDtlQty) AS AllocQty,SUM(PalletInCount)-SUM(OutPcsQty) As PalletInCount From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        sMainSql &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        strSql = sMainSql & " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & lOutPreMainID & " and WMSPalletDtl.PalletID=" & lPalletID
        rsPtr = G_objService.DB_ExecSelectSQL(strSql, False)
        ' An aggregate with no GROUP BY still returns one row, with NULL sums when nothing
        ' matches. The IsDBNull test is therefore what detects a pallet with no allocation.
        If Not rsPtr.EOF AndAlso Not IsDBNull(rsPtr.Fields("AllocQty").Value) Then

            ' Example: allocated 20 and scanned 20. If 20 are left on the pallet, the whole pallet
            ' leaves and keeps its own barcode. If 50 are left, it is a partial pallet, and the
            ' picked goods need a new pallet barcode from BarCode2Array(0).
            If G_objService.SB_MyVal(rsPtr.Fields("AllocQty").Value) <> dbValue Then
                SubMakeRetData(oDataRet, False, "验货PCS不等于配货PCS!", "", "", "", -1)
                Return False
            ElseIf G_objService.SB_MyVal(rsPtr.Fields("AllocQty").Value) = G_objService.SB_MyVal(rsPtr.Fields("PalletInCount").Value) Then
                sNewBar = oDataRecv.BarCode1Array(0)
            Else
                If oDataRecv.BarCode2Array.Length > 0 Then
                    sNewBar = oDataRecv.BarCode2Array(0)
                Else
                    SubMakeRetData(oDataRet, False, "零拖请扫新托盘码!", "", "", "", -1)
                    Return False
                End If
            End If
        Else
            SubMakeRetData(oDataRet, False, "未找到托盘配货信息!", "", "", "", -1)
            Return False
        End If


        ' Uses the same filters as the sum query, so the rows marked are exactly the rows whose
        ' total was compared.
        strSql = "Select OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSPalletDtl"
        strSql &= " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID"
        strSql &= " And PreItemType=0 And WMSOutPreItemDtl.PreChkFlag=0 And WMSOutPreItem.OutPreMainID =" & lOutPreMainID & " and WMSPalletDtl.PalletID=" & lPalletID
        rsPtr = G_objService.DB_ExecSelectSQL(strSql, False)
        Do While Not rsPtr.EOF
            ' One WMSOutPreItemDtl object is reloaded for each row. PreChkQty takes the allocated
            ' quantity, which equals the scanned total because the check above passed.
            If objOutPreItemDtl.LoadFromDB(rsPtr.Fields("OutPreItemDtlID").Value) Then
                objOutPreItemDtl.PreChkFlag = 1
                objOutPreItemDtl.PreChkDate = Now
                objOutPreItemDtl.PreChkPersonNo = G_objService.LG_GetParaStr(101)
                objOutPreItemDtl.PreChkQty = objOutPreItemDtl.PreItemDtlQty
                objOutPreItemDtl.SaveToDB()
                ' The container code is written by a direct UPDATE after SaveToDB. It is the
                ' pallet's own barcode for a full pallet, or the new barcode for a partial one.
                G_objService.DB_ExecUpdateSQL(" Update  WMSOutPreItemDtl  Set PreContainerCode='" & Replace(sNewBar, "'", "''") & "' WHERE WMSOutPreItemDtl.OutPreItemDtlID=" & objOutPreItemDtl.OutPreItemDtlID, False)
            End If
            rsPtr.MoveNext()
        Loop

        SubMakeRetData(oDataRet, True, "OK!", "", "", "", -1)
        Return True
    End Function

    ''' <summary>
    ''' Receives goods for inbound order InMainID onto the pallet whose barcode is BarCode2Array(0).
    ''' The columns of strArrayData are: 0 scanned barcode, 1 piece count, 2 material number, 3
    ''' inbound item ID. Rows run from index 0 to 100.
    ''' </summary>
    Private Function HandleOPScanMatBarCode(ByVal oDataRecv As SysPrtTemplet.SysHandle.SysHandleRecv, ByVal oDataRet As SysPrtTemplet.SysHandle.SysHandleSend) As Boolean
        Dim strArrayData(100, 3) As String
        Dim I As Integer, J As Integer, K As Integer, nScanCount As Integer, lPalletID As Integer, dbScanSum As Decimal
        Dim nInMainID As Integer

        Dim strTitle(10) As String, strData(10) As String
        Dim strValue As String = ""
        Dim nTemp As Integer = 0
        Dim objInItem As WMSInItem
        For nTemp = 0 To strTitle.GetLength(0) - 1
            strTitle(nTemp) = ""
            strData(nTemp) = ""
        Next
        nScanCount = 0
        'H0019 inmainid
        nInMainID = G_objService.SB_MyVal(oDataRecv.MakeGetAttPara("InMainID"))
        If nInMainID < 1 Then
            SubMakeRetData(oDataRet, False, "InMainID不能为空!", "", "", "", -1)
            Return False
        End If

        If oDataRecv.BarCode1Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "商品条码不能为空!", "", "", "", -1)
            Return False
        End If
        If oDataRecv.BarCode2Array.Length < 1 Then
            SubMakeRetData(oDataRet, False, "箱子条码不能为空!", "", "", "", -1)
            Return False
        End If
        Dim strMaterialNo As String = ""
        dbScanSum = G_objService.SB_MyVal(oDataRecv.ScanCount)
        ' With ScanCount zero, each barcode counts as one piece. Barcodes are upper-cased, blanks
        ' are skipped and repeats are merged. Example: a, A, b gives A with 2 and B with 1.
        If dbScanSum = 0 Then
            Dim bFind As Boolean
            For I = 0 To oDataRecv.BarCode1Array.Length - 1
                bFind = False
                strMaterialNo = oDataRecv.BarCode1Array(I).ToUpper
                If strMaterialNo.Length > 0 Then
                    For J = 0 To nScanCount - 1
                        If strArrayData(J, 0) = strMaterialNo Then
                            bFind = True
                            Exit For
                        End If
                    Next
                    If Not bFind Then
                        strArrayData(nScanCount, 0) = strMaterialNo
                        strArrayData(nScanCount, 1) = 1
                        nScanCount = nScanCount + 1
                    Else
                        ' J still points at the matching row because Exit For left the inner loop
                        ' there.
                        strArrayData(J, 1) = G_objService.SB_MyVal(strArrayData(J, 1)) + 1
                    End If
                End If
            Next
        Else
            ' With a nonzero ScanCount there must be exactly one barcode, and ScanCount is its
            ' quantity. This barcode is not upper-cased.
            If oDataRecv.BarCode1Array.Length <> 1 Then
                SubMakeRetData(oDataRet, False, "商品条码只能一种!", "", "", "", -1)
                Return False
            End If
            nScanCount = 1
            strArrayData(0, 0) = oDataRecv.BarCode1Array(0)
            strArrayData(0, 1) = CStr(dbScanSum)
        End If
        ' Reached when every scanned barcode was blank.
        If nScanCount < 1 Then
            SubMakeRetData(oDataRet, False, "扫描商品合计数量错误!", "", "", "", -1)
            Return False
        End If
        For I = 0 To nScanCount - 1
            strMaterialNo = strArrayData(I, 0)
            ' A barcode with no material gives an empty material number, and
            ' SubCvtCargoNoToInItemID then returns -1 for it.
            strArrayData(I, 2) = SubCvtBarCodeToMaterialNo(G_objService, strMaterialNo)
            strArrayData(I, 3) = SubCvtCargoNoToInItemID(G_objService, nInMainID, strArrayData(I, 2))

        Next
        ' All unmatched barcodes are collected into one message before returning, so nothing is
        ' written if any of them fails.
        strErrorMsg = ""
        For I = 0 To nScanCount - 1
            If strArrayData(I, 2).Length = 0 Then
                strErrorMsg += "条码" & strArrayData(I, 0) & "未匹配到对应商品!<BR>"
            End If
        Next
        If strErrorMsg.Length > 0 Then
            strData(0) = strErrorMsg
            SubMakeRetData(oDataRet, False, "扫描商品错误!", "", SubGetHTMLRet(strValue, strTitle, strData), "", -1)
            Return False
        End If

        For I = 0 To nScanCount - 1
            'H0019 明细改成入库单主键，用规格编号就不需要写入货位了
            If G_objService.SB_MyVal(strArrayData(I, 3)) < 1 Then
                objInItem = New WMSInItem
                objInItem.SetService(G_objService)
                objInItem.InItemCargoNo = strArrayData(I, 2)
                objInItem.MakeDefFromMaterial()
                objInItem.InItemQty = G_objService.SB_MyVal(strArrayData(I, 1))
                objInItem.InMainID = nInMainID
                objInItem.SaveToDB()
                strArrayData(I, 3) = SubCvtCargoNoToInItemID(G_objService, nInMainID, strArrayData(I, 2))
            End If
        Next

        '最后装托
        Dim objPallet As WMSPallet : objPallet = New WMSPallet : objPallet.SetService(G_objService)
        Dim sPalBar As String, bMakeFirst As Integer : bMakeFirst = 0
        sPalBar = oDataRecv.BarCode2Array(0).ToUpper
        ' For a barcode not yet known, MakePallet with -1 creates the pallet using row 0, and
        ' bMakeFirst=1 makes the loop start at row 1. Example: three rows on a new pallet put row
        ' 0 in at creation and rows 1–2 in the loop. A known pallet gets every row in the loop.
        lPalletID = SubCvtPalletBarCodeToID(G_objService, sPalBar, "", "")
        If lPalletID < 1 Then
            '新装托
            If objPallet.MakePallet(-1, G_objService.SB_MyVal(strArrayData(0, 3)), sPalBar, G_objService.SB_MyVal(strArrayData(0, 1)), 1, "", 0, oDataRecv.UID, "", 0, "") Then
                lPalletID = objPallet.PalletID
                bMakeFirst = 1 '标识装过第一个了
            End If
        End If
        If lPalletID < 1 Then
            SubMakeRetData(oDataRet, False, strArrayData(0, 0) & "装托错误!" & objPallet.ErrorMessage, "", "", "", -1)
            Return False
        End If
        '装托
        For I = bMakeFirst To nScanCount - 1
            ' If a row fails here, the rows already loaded before it stay on the pallet.
            If Not objPallet.MakePallet(lPalletID, G_objService.SB_MyVal(strArrayData(I, 3)), sPalBar, G_objService.SB_MyVal(strArrayData(I, 1)), 1, "", 0, oDataRecv.UID, "", 0, "") Then
                SubMakeRetData(oDataRet, False, strArrayData(I, 0) & "装托错误!" & objPallet.ErrorMessage, "", "", "", -1)
                Return False
            End If
        Next


        ' Builds the reply: strTitle(0) holds the total pieces and strTitle(1) has one line per
        ' barcode.
        Dim dInRealSum As Decimal : dInRealSum = 0
        For I = 0 To nScanCount - 1
            dInRealSum = dInRealSum + G_objService.SB_MyVal(strArrayData(I, 1))
            strTitle(1) = strTitle(1) & "条码" & strArrayData(I, 0) & "入库" & strArrayData(I, 1) & "件<BR>"
        Next
        strTitle(0) = "共入库" & CStr(dInRealSum) & "件"

        SubMakeRetData(oDataRet, True, "", "", SubGetHTMLRet(strValue, strTitle, strData), "", -1)
        Return True

    End Function


    '取下面的收货明细ID，没有则返回第一个
    Private Function SubCvtCargoNoToInItemID(ByVal G_objService As CalvoBex.SysServer, ByVal lInMainID As Integer, ByVal strMaterialNo As String) As Integer
        Dim strSql As String, rsTmp As ADODB.Recordset
        If strMaterialNo.Length = 0 Then Return -1
        strSql = "Select InItemID,InItemQty,dbo.Fun_WMSQtyInItemPallet(WMSInItem.InItemID) AS PalletQty From WMSInItem Where (InMainID=" & lInMainID & ") And InItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        rsTmp = New adodb.Recordset
        G_objService.DB_GetRecordSet(rsTmp, strSql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        If rsTmp.EOF Then Return -1
        Do While Not rsTmp.EOF
            If G_objService.SB_MyVal(rsTmp.Fields("InItemQty").Value) > G_objService.SB_MyVal(rsTmp.Fields("PalletQty").Value) Then Return G_objService.SB_MyVal(rsTmp.Fields("InItemID").Value)
            rsTmp.MoveNext()
        Loop
        ' A static cursor is opened so the recordset can rewind here once every line is full.
        rsTmp.MoveFirst()
        Return G_objService.SB_MyVal(rsTmp.Fields("InItemID").Value)
    End Function

    ''' <summary>
    ''' Returns the first WMSOutPreItem of the outbound order with this cargo number, or -1 for an
    ''' empty material number or no match.
    ''' </summary>
    Private Function SubCvtCargoNoToOutPreItemID(ByVal G_objService As CalvoBex.SysServer, ByVal lOutPreMainID As Integer, ByVal strMaterialNo As String) As Integer
        Dim strSql As String, rsTmp As ADODB.Recordset
        If strMaterialNo.Length = 0 Then Return -1
        strSql = "Select OutPreItemID From WMSOutPreItem Where OutPreMainID=" & lOutPreMainID & " And OutPreItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        rsTmp = G_objService.DB_ExecSelectSQL(strSql, False)
        If rsTmp.EOF Then Return -1
        Return G_objService.SB_MyVal(rsTmp.Fields("OutPreItemID").Value)
    End Function

    ''' <summary>
    ''' Works the same way for WMSInPreItem, keyed by OrderBillID instead of a main ID.
    ''' </summary>
    Private Function SubCvtCargoNoToInPreItemID(ByVal G_objService As CalvoBex.SysServer, ByVal lOrderBillID As Integer, ByVal strMaterialNo As String) As Integer
        Dim strSql As String, rsTmp As ADODB.Recordset
        If strMaterialNo.Length = 0 Then Return -1
        strSql = "Select InPreItemID From WMSInPreItem Where OrderBillID=" & lOrderBillID & " And InPreItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        rsTmp = G_objService.DB_ExecSelectSQL(strSql, False)
        If rsTmp.EOF Then Return -1
        Return G_objService.SB_MyVal(rsTmp.Fields("InPreItemID").Value)
    End Function

End Class
