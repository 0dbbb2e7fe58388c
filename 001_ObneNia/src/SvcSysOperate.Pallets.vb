Imports System
Imports System.Xml
Imports System.Xml.XPath
Imports AWTruckBase
Imports WelraVio
Imports Fennoza.SysInterface
Imports Fennoza.AWWeiXin
Imports AWTruckMain.AWTruck
Imports ObneNia.AWCon
Imports ADODB
Imports AWFinMain.AWFin
Imports AlraVio.AlraVio
Imports Fennoza.AWSysScript
Imports CalvoBex.BaseInputClass_asmx
Imports Newtonsoft.Json
Imports AWWMSMain.WMSMain


Partial Public Class SvcSysOperate
    Inherits WelraVio.SysPageBase
    '还入
    Private Function InItemToPallet(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim bRet As Boolean = False

        Dim objInMain As Fennoza.AWWMSMain.WMSInMain
        objInMain = New Fennoza.AWWMSMain.WMSInMain
        objInMain.SetService(G_objService)

        ' The inbound main ID comes from the first request parameter through SB_MyVal. When
        ' LoadFromDB finds no such record, the method reports False.
        Dim lInMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))

        If objInMain.LoadFromDB(lInMainID) = False Then
            bRet = False
        Else
            '把入库单下所有箱子放入入库单下所在的托盘
        End If

        Return bRet
    End Function

    '更改库位状态
    Private Function ChangeLCStatus(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Request entry point for placing an inbound order's pallets. The first parameter is taken
        ' as the inbound main ID, and all location and pallet updates are done by
        ' ChangeInMainLCStatus, whose own return value is not consulted here.
        Dim bRet As Boolean = False
        Dim objMTLC As Fennoza.AWWMSMain.MTLocation
        objMTLC = New Fennoza.AWWMSMain.MTLocation
        Dim lInMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        ChangeInMainLCStatus(lInMainID)

        bRet = True
        'LCStatus库位状态（0-空，1-放托盘，2-放机器，3-作业中，4-维修）
        bRet = True
        Return bRet
    End Function
    '每个托盘更改状态，IN入库主单ID
    Public Function ChangeInMainLCStatus(ByVal lInMainID As Integer) As Boolean
        ' Places every uncleared pallet of one inbound main record onto the location named on its
        ' row. A location already holding a pallet (LCStatus 1) stops the whole run with
        ' m_strErrorMsg set. Otherwise the location remembers its previous pallet in PrePalletID,
        ' takes this pallet and becomes status 1, and then the pallet is marked cleared with the
        ' time and person.
        Dim objMTLC As Fennoza.AWWMSMain.MTLocation
        objMTLC = New Fennoza.AWWMSMain.MTLocation
        objMTLC.SetService(G_objService)
        Dim objWMSPallet As Fennoza.AWWMSMain.WMSPallet
        objWMSPallet = New Fennoza.AWWMSMain.WMSPallet
        objWMSPallet.SetService(G_objService)
        ' Only rows with ClearFlag 0 are selected, so pallets already placed by an earlier call or
        ' by SelectChangeLCStatus are skipped. lInMainID is an Integer, so concatenating it cannot
        ' break the statement's quoting.
        Dim bRet As Boolean = True
        Dim SQL As String = " Select * From WMSPallet  where InMainID=" & CStr(lInMainID) & " and ClearFlag=0"
        Dim objRst As Recordset
        objRst = G_objService.DB_ExecSelectSQL(SQL)
        ' The recordset is read once, up front, and is not re-queried after each pallet is saved.
        Do While objRst.EOF = False
            '获取raw的库位编号，并转入Location
            If objMTLC.LoadFromDB(G_objService.SB_MyTrim(objRst("LocationNo").Value)) = True Then
                '根据库位查找托盘
                If (objMTLC.LCStatus = 1) Then
                    ' Exit Do ends the loop before this pallet is cleared, and nothing here undoes
                    ' pallets handled in earlier iterations. Example: for pallets A, B and C where
                    ' B's location is occupied, A ends up placed and cleared while B and C are
                    ' untouched.
                    m_strErrorMsg = "'" & objMTLC.LocationNo & "'此库位已被占用，请重新选择库位"
                    bRet = False

                    Exit Do
                Else

                    ' PrePalletID must be copied before PalletID is overwritten on the next line,
                    ' or the previous occupant's ID would be lost.
                    objMTLC.PrePalletID = objMTLC.PalletID '库位上原来上个托盘
                    '更新库位，原来盘绑定的库位上，若有
                    objMTLC.PalletID = G_objService.SB_MyVal(objRst("PalletID").Value) '原来库位绑定的托盘ID
                    objMTLC.LCStatus = 1  '放托盘
                    objMTLC.SaveToDB()
                End If
            End If
            '一个盘就清一次，会多次处理。外面做了处理就不用管了
            If objWMSPallet.LoadFromDB(G_objService.SB_MyVal(objRst("PalletID").Value)) = True Then
                ' The pallet is reloaded from the database, so its current ClearFlag decides, not
                ' the value in the recordset. When the location lookup above failed, the pallet
                ' still reaches this step and is cleared.
                If objWMSPallet.ClearFlag = 0 Then
                    objWMSPallet.ClearFlag = 1
                    objWMSPallet.ClearDate = Now
                    ' The value from LG_GetParaStr(101) is stamped as the clearing person; every
                    ' other stamping step in this class uses the same call.
                    objWMSPallet.ClearPersonNo = G_objService.LG_GetParaStr(101)
                    objWMSPallet.SaveToDB()
                End If
            End If
            objRst.MoveNext()
        Loop

        Return bRet
    End Function

    ''' <summary>
    ''' Same placement as ChangeInMainLCStatus, but for an explicit comma-separated list of pallet
    ''' IDs in the first parameter, using each pallet's own LocationNo. An empty list returns False;
    ''' any non-empty list returns True, including when an occupied location ended the loop early.
    ''' </summary>
    Private Function SelectChangeLCStatus(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lCurr As Integer = 0
        Dim bRet As Boolean = False
        Dim strPalletIDs As String
        Dim objWMSPallet As Fennoza.AWWMSMain.WMSPallet
        Dim objMTLC As Fennoza.AWWMSMain.MTLocation
        objWMSPallet = New Fennoza.AWWMSMain.WMSPallet
        objMTLC = New Fennoza.AWWMSMain.MTLocation
        objMTLC.SetService(G_objService)
        objWMSPallet.SetService(G_objService)
        strPalletIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim lCount As Integer
        If strPalletIDs = "" Then
        Else
            lCount = G_objService.SB_SeperateGetCount(strPalletIDs, ",")
            For lCurr = 1 To lCount
                ' SB_SeperateGetItem is called with positions 1 through lCount, so "12,15" loads
                ' pallet 12 and then pallet 15. The single WMSPallet and MTLocation objects are
                ' reused and reloaded on each pass.
                If objWMSPallet.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPalletIDs, lCurr, ","))) = True Then
                    '向MTLocation更新库位
                    If objMTLC.LoadFromDB(objWMSPallet.LocationNo) = True Then
                        If (objMTLC.LCStatus = 1) Then
                            ' Exit For leaves the current pallet uncleared and skips the remaining
                            ' IDs; m_strErrorMsg holds the occupied location number.
                            m_strErrorMsg = "'" & objMTLC.LocationNo & "'此库位已被占用，请重新选择库位"
                            Exit For
                        Else
                            objMTLC.PrePalletID = objMTLC.PalletID '库位上原来上个托盘
                            objMTLC.PalletID = objWMSPallet.PalletID
                            objMTLC.LCStatus = 1  '放托盘
                            objMTLC.SaveToDB()

                        End If
                    End If
                    ' Pallets whose location number does not load still reach this step and are
                    ' marked cleared, without any location being updated.
                    If objWMSPallet.ClearFlag = 0 Then
                        objWMSPallet.ClearFlag = 1
                        objWMSPallet.ClearDate = Now
                        objWMSPallet.ClearPersonNo = G_objService.LG_GetParaStr(101)
                        objWMSPallet.SaveToDB()
                    End If
                End If
            Next
            bRet = True
            bRet = True
        End If
        Return bRet
    End Function

    '取消更改库位状态
    Private Function CancelLCStatus(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Reverses SelectChangeLCStatus for a comma-separated list of pallet IDs. Each pallet's
        ' location is set to LCStatus 0, and the pallet's clear flag, date and person are reset to
        ' their unset values. An empty list returns False.
        Dim lCurr As Integer = 0
        Dim bRet As Boolean = False
        Dim bRet2 As Boolean = False
        Dim strPalletIDs As String
        Dim objWMSPallet As Fennoza.AWWMSMain.WMSPallet
        Dim objMTLC As Fennoza.AWWMSMain.MTLocation
        objWMSPallet = New Fennoza.AWWMSMain.WMSPallet
        objMTLC = New Fennoza.AWWMSMain.MTLocation
        objMTLC.SetService(G_objService)
        objWMSPallet.SetService(G_objService)
        strPalletIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim lCount As Integer
        If strPalletIDs = "" Then
        Else
            lCount = G_objService.SB_SeperateGetCount(strPalletIDs, ",")
            For lCurr = 1 To lCount
                If objWMSPallet.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPalletIDs, lCurr, ","))) = True Then
                    '向MTLocation更新库位
                    If objMTLC.LoadFromDB(objWMSPallet.LocationNo) = True Then
                        ' The location's PalletID and PrePalletID are left as they are; only the
                        ' status returns to empty.
                        objMTLC.LCStatus = 0
                        objMTLC.SaveToDB()
                    End If

                    ' This reset runs whatever the pallet's current ClearFlag is, so cancelling a
                    ' pallet that was never placed still rewrites it with the sentinel date and a
                    ' blank person.
                    objWMSPallet.ClearFlag = 0
                    objWMSPallet.ClearDate = CDate("1900-01-01")
                    objWMSPallet.ClearPersonNo = ""
                    objWMSPallet.SaveToDB()

                End If
            Next
            bRet = True
            bRet = True
        End If
        Return bRet
    End Function
    ''' <summary>
    ''' Reads a comma-separated pallet ID list and an expiry date from parameters 1 and 2 and counts
    ''' the IDs. It returns False for an empty list and True otherwise.
    ''' </summary>
    Private Function OverFee(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lCurr As Integer = 0
        Dim bRet As Boolean = False
        Dim bRet2 As Boolean = False
        Dim strPalletIDs As String
        Dim dtFlo, dtExpDate As DateTime

        strPalletIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        ' CDate throws if the second parameter is not a recognizable date, and this happens before
        ' the empty-list check below.
        dtExpDate = CDate(G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2)))
        Dim lCount As Integer
        If strPalletIDs = "" Then
        Else
            lCount = G_objService.SB_SeperateGetCount(strPalletIDs, ",")
            For lCurr = 1 To lCount


            Next
            bRet = True
            bRet = True
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Attaches scanned inbound item detail records, given as comma-separated IDs in parameter 2,
    ''' to the pallet ID in parameter 1, and raises that pallet's stocked count. An empty list
    ''' returns False.
    ''' </summary>
    Private Function PalletBarCodeAdd(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lCurr As Integer
        Dim lPalletID As Integer

        Dim rstTemp1 As Recordset
        Dim objWMSInItemDtl As Fennoza.AWWMSMain.WMSInItemDtl
        Dim objWMSPalletDtl As Fennoza.AWWMSMain.WMSPalletDtl
        Dim strBarCodeIDs As String
        Dim lInItemDtlID As Integer
        Dim lCount As Integer
        Dim lAttached As Integer = 0
        objWMSInItemDtl = New Fennoza.AWWMSMain.WMSInItemDtl
        objWMSPalletDtl = New Fennoza.AWWMSMain.WMSPalletDtl
        lPalletID = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        strBarCodeIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 2))
        If strBarCodeIDs = "" Then
        Else
            '找到所有的已还入的条码放入纪录中
            rstTemp1 = G_objService.DB_ExecSelectSQL("Select Top 1 * from WMSPalletDtl where PalletID='" & lPalletID & "'")
            ' Only the first WMSPalletDtl row found for the pallet is used, so every barcode goes
            ' onto that one detail line. When the pallet has no detail row, nothing is changed,
            ' but True is still returned.
            If rstTemp1.EOF = False Then
                '更新纪录表
                lCount = G_objService.SB_SeperateGetCount(strBarCodeIDs, ",")
                ' The count is evaluated again in the loop header; lCount holds the same number.
                For lCurr = 1 To G_objService.SB_SeperateGetCount(strBarCodeIDs, ",")
                    objWMSInItemDtl.SetService(G_objService)
                    If (objWMSInItemDtl.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strBarCodeIDs, lCurr, ",")))) = True Then
                        objWMSInItemDtl.PalletID = lPalletID
                        ' The item detail records both the pallet and the specific pallet detail
                        ' row. PalletBarCodeRemove later reads that detail ID to know which count
                        ' to lower.
                        objWMSInItemDtl.PalletDtlID = rstTemp1.Fields("PalletDtlID").Value
                        objWMSInItemDtl.SaveToDB()
                        lAttached += 1
                    End If
                Next lCurr
                '更新托盘下的数量
                objWMSPalletDtl.SetService(G_objService)
                If objWMSPalletDtl.LoadFromDB(G_objService.SB_MyVal(rstTemp1("PalletDtlID").Value)) = True Then
                    ' The increase is the number of items that loaded.
                    ' Example: "101,102,103" raises PalletInCount by 2 if item 103 does not
                    ' exist.
                    objWMSPalletDtl.PalletInCount += lAttached
                    objWMSPalletDtl.SaveToDB()
                End If
            End If

            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Detaches the item detail records listed in parameter 1 from whatever pallet they are on,
    ''' setting both PalletID and PalletDtlID to -1. It lowers each detached item's own pallet
    ''' detail PalletInCount by one.
    ''' </summary>
    Private Function PalletBarCodeRemove(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Dim lCurr As Integer
        Dim strBarCodeIDs As String
        Dim rstTemp1 As Recordset
        Dim objWMSInItemDtl As Fennoza.AWWMSMain.WMSInItemDtl
        Dim objWMSPalletDtl As Fennoza.AWWMSMain.WMSPalletDtl
        Dim lNewPalletID As Integer
        Dim lInItemDtlID As Integer
        Dim lCount As Integer
        Dim lPalletDtlID As Integer = -1

        objWMSInItemDtl = New Fennoza.AWWMSMain.WMSInItemDtl
        objWMSPalletDtl = New Fennoza.AWWMSMain.WMSPalletDtl
        '从StkInDtl1获取strBarCodeIDs
        strBarCodeIDs = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        For lCurr = 1 To G_objService.SB_SeperateGetCount(strBarCodeIDs, ",")
            objWMSInItemDtl.SetService(G_objService)
            If (objWMSInItemDtl.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strBarCodeIDs, lCurr, ",")))) = True Then
                ' lPalletDtlID takes the detail of each item that loads, and that detail is
                ' lowered by one for the item.
                lPalletDtlID = objWMSInItemDtl.PalletDtlID
                objWMSInItemDtl.PalletID = -1
                objWMSInItemDtl.PalletDtlID = -1
                objWMSInItemDtl.SaveToDB()
                '同时更新PalletDtl的库存数
                objWMSPalletDtl.SetService(G_objService)
                If objWMSPalletDtl.LoadFromDB(lPalletDtlID) = True Then
                    ' Example: removing "101,102" from a detail holding 10 leaves PalletInCount at 8. No
                    ' lower bound is applied to the result.
                    objWMSPalletDtl.PalletInCount = objWMSPalletDtl.PalletInCount - 1
                    objWMSPalletDtl.SaveToDB()
                End If
            End If
        Next lCurr
        Return True
    End Function
    '冻结
    Private Function FreezePallet(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Freezes each pallet in the comma-separated ID list of parameter 1. An unlocked pallet
        ' (PltLockType 0) gets lock type 1 with the time and person. Only if that save succeeds is
        ' its location set to status 5 and every one of its detail rows given FreezeFlag 1.
        Dim lCurr As Integer
        Dim lPalletID As Integer

        Dim rst As Recordset
        Dim objLCPallet As Fennoza.AWWMSMain.WMSPallet
        Dim objWMSPalletDtl As Fennoza.AWWMSMain.WMSPalletDtl
        Dim strPallets As String
        Dim lInItemDtlID As Integer
        Dim lCount As Integer
        objLCPallet = New Fennoza.AWWMSMain.WMSPallet
        objWMSPalletDtl = New Fennoza.AWWMSMain.WMSPalletDtl
        '冻结每个托盘号
        strPallets = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        For lCurr = 1 To G_objService.SB_SeperateGetCount(strPallets, ",")
            objLCPallet.SetService(G_objService)
            If (objLCPallet.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPallets, lCurr, ",")))) = True Then
                ' Pallets already carrying any nonzero lock type are skipped entirely, so their
                ' detail rows and location are not touched again.
                If objLCPallet.PltLockType = 0 Then
                    objLCPallet.PltLockType = 1
                    objLCPallet.PltLockDate = Now
                    objLCPallet.PltLockPersonNo = G_objService.LG_GetParaStr(101)

                    ' A failed save skips both the location change and the detail freeze. In the
                    ' update, the location number has its single quotes doubled so it stays inside
                    ' one SQL string literal.
                    If objLCPallet.SaveToDB = True Then
                        '修改MTLocation的库位状态为5冻结
                        G_objService.DB_ExecSelectSQL("update MTLocation set LCStatus=5 Where LocationNo='" & Replace(objLCPallet.LocationNo, "'", "''") & "' ")
                        ' The detail query is keyed by the numeric PalletID just saved. One
                        ' WMSPalletDtl object is reused and reloaded for each row.
                        rst = G_objService.DB_ExecSelectSQL("Select PalletDtlID from WMSPalletDtl Where PalletID=" & objLCPallet.PalletID)
                        Do While rst.EOF = False
                            objWMSPalletDtl.SetService(G_objService)
                            If objWMSPalletDtl.LoadFromDB(rst.Fields("PalletDtlID").Value) = True Then
                                objWMSPalletDtl.FreezeFlag = 1
                                objWMSPalletDtl.FreezeDate = Now
                                objWMSPalletDtl.FreezePersonNo = G_objService.LG_GetParaStr(101)
                                objWMSPalletDtl.SaveToDB()
                            End If
                            rst.MoveNext()
                        Loop

                    End If
                End If
            End If
        Next
        Return True
    End Function

    '取消冻结
    Private Function CancelFreezePallet(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Reverses FreezePallet for a list of pallet IDs. Any nonzero lock type is reset to 0 with
        ' the sentinel date and a blank person, and after a successful save the location and all
        ' of the pallet's detail rows are unfrozen.
        Dim lCurr As Integer
        Dim lPalletID As Integer

        Dim rst As Recordset
        Dim objLCPallet As Fennoza.AWWMSMain.WMSPallet
        Dim objWMSPalletDtl As Fennoza.AWWMSMain.WMSPalletDtl
        Dim strPallets As String
        Dim lInItemDtlID As Integer
        Dim lCount As Integer
        objLCPallet = New Fennoza.AWWMSMain.WMSPallet
        objWMSPalletDtl = New Fennoza.AWWMSMain.WMSPalletDtl
        '取消冻结每个托盘号
        strPallets = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        For lCurr = 1 To G_objService.SB_SeperateGetCount(strPallets, ",")
            objLCPallet.SetService(G_objService)
            If (objLCPallet.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPallets, lCurr, ",")))) = True Then
                If objLCPallet.PltLockType <> 0 Then
                    objLCPallet.PltLockType = 0
                    objLCPallet.PltLockDate = CDate("1900-01-01")
                    objLCPallet.PltLockPersonNo = ""

                    ' The location goes to LCStatus 1 when the pallet is still placed there
                    ' (ClearFlag set), otherwise to 0, the empty status, since FreezePallet
                    ' overwrote the earlier status with 5 without keeping it.
                    If objLCPallet.SaveToDB = True Then
                        '修改MTLocation的库位状态为0或1
                        G_objService.DB_ExecSelectSQL("update MTLocation set LCStatus=" & If(objLCPallet.ClearFlag <> 0, "1", "0") & " Where LocationNo='" & Replace(objLCPallet.LocationNo, "'", "''") & "' ")
                        rst = G_objService.DB_ExecSelectSQL("Select PalletDtlID from WMSPalletDtl Where PalletID=" & objLCPallet.PalletID)
                        Do While rst.EOF = False
                            objWMSPalletDtl.SetService(G_objService)
                            If objWMSPalletDtl.LoadFromDB(rst.Fields("PalletDtlID").Value) = True Then
                                ' Every detail row of the pallet is unfrozen here with no per-row
                                ' check, including rows already unfrozen one by one through
                                ' CancelFreezePalletDtl.
                                objWMSPalletDtl.FreezeFlag = 0
                                objWMSPalletDtl.FreezeDate = CDate("1900-01-01")
                                objWMSPalletDtl.FreezePersonNo = ""
                                objWMSPalletDtl.SaveToDB()
                            End If
                            rst.MoveNext()
                        Loop

                    End If
                End If
            End If
        Next
        Return True
    End Function
    '取消冻结，单个品项，同上托盘号
    Private Function CancelFreezePalletDtl(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Unfreezes individual pallet detail rows: each listed ID is loaded as a WMSPalletDtl ID,
        ' and rows already at FreezeFlag 0 are not saved. The pallet's lock type and its location
        ' status are not changed, so a pallet frozen by FreezePallet stays locked even when all
        ' its rows are unfrozen this way.
        Dim lCurr As Integer
        Dim lPalletID As Integer

        Dim objWMSPalletDtl As Fennoza.AWWMSMain.WMSPalletDtl
        Dim strPallets As String
        Dim lCount As Integer
        objWMSPalletDtl = New Fennoza.AWWMSMain.WMSPalletDtl
        '取消冻结每个品项
        strPallets = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        For lCurr = 1 To G_objService.SB_SeperateGetCount(strPallets, ",")
            objWMSPalletDtl.SetService(G_objService)
            If (objWMSPalletDtl.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPallets, lCurr, ",")))) = True Then
                If objWMSPalletDtl.FreezeFlag <> 0 Then
                    objWMSPalletDtl.FreezeFlag = 0
                    objWMSPalletDtl.FreezeDate = CDate("1900-01-01")
                    objWMSPalletDtl.FreezePersonNo = ""
                    objWMSPalletDtl.SaveToDB()
                End If

            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns False without reading the request.
    ''' </summary>
    Private Function MKInMain(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Return False
    End Function
    '库位管理选择库位
    Public Function GetLocationNos(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Stores the trimmed location number list from parameter 1 in session state under
        ' strLocationNos, so it lasts across requests of the same session. An empty value leaves
        ' any earlier stored list in place.
        Dim bRet As Boolean = False

        Dim strLocationNos As String

        strLocationNos = G_objService.SB_MyTrim(GetOtherPara(oXMLPara, oRootPara, 1))
        If Len(strLocationNos) > 0 Then
            '记录选择的库位编号
            Me.Session.Item("strLocationNos") = strLocationNos
            bRet = True
        Else
            bRet = False
        End If
        Return bRet
    End Function

    ''' <summary>
    ''' Returns False without reading the request.
    ''' </summary>
    Private Function PingAdd(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Picks the rate that converts an amount in currency lCurrencyType. Type 0 uses 1, and an
    ''' account rate other than 0 or 1 is used as given. Otherwise the newest TsExchRate row whose
    ''' CurrTo equals the type supplies the rate, with 1 as the fallback when no row exists.
    ''' Example: type 2 with dAccExchRate 1 reads the latest stored rate for 2, while dAccExchRate
    ''' 6.9 returns 6.9 without querying.
    ''' </summary>
    Private Function GetExchRate(ByVal lCurrencyType As Integer, ByVal dAccExchRate As Decimal, ByVal lOrderBillID As Integer) As Decimal
        '外币原币用汇率变为人民币数字
        If lCurrencyType = 0 Then
            Return 1
        End If

        ' A rate of exactly 1 is treated like 0, as not supplied, so it leads to the table lookup,
        ' which may return a different rate.
        If dAccExchRate <> 1 And dAccExchRate <> 0 Then
            Return dAccExchRate
        End If

        Dim rstTemp1 As Recordset
        ' Top 1 with Order By ExchDate Desc takes the most recent rate. The integer type is
        ' inserted as digits, so no quoting is needed.
        rstTemp1 = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrencyType.ToString & " Order By ExchDate Desc")

        If rstTemp1.EOF = False Then
            Return G_objService.SB_MyVal(rstTemp1.Fields("ExchRate").Value)
        Else
            Return 1
        End If

    End Function
    '申请入
    Private Function MMSApplyIn(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Marks one inbound request as applied by setting PreCommitFlag to 1 and stamping the
        ' person and current time directly in MMSInPreMain. IDs of 0 or below return False before
        ' any SQL runs.
        Dim lInPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim bRet As Boolean = False
        Dim objInPreMain As Fennoza.AWWMSMain.MMSInPreMain
        Dim rst As ADODB.Recordset

        Dim strSQL1 As String
        If lInPreMainID <= 0 Then Return False
        objInPreMain = New Fennoza.AWWMSMain.MMSInPreMain
        objInPreMain.SetService(G_objService)


        ' The update is keyed only by InPreMainID, with no condition on the current flag, so
        ' calling it again re-stamps the person and time. The person value has its single quotes
        ' doubled, and the SB_GetTimeNow result is placed inside a quoted literal.
        strSQL1 = "Update MMSInPreMain Set PreCommitFlag=1,PreCommitPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',PreCommitDate='" & G_objService.SB_GetTimeNow() & "' Where InPreMainID=" & lInPreMainID.ToString()
        G_objService.DB_ExecUpdateSQL(strSQL1)

        If objInPreMain.LoadFromDB(lInPreMainID) = True AndAlso objInPreMain.PreCommitFlag > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    '确认入
    Private Function MMSSureIn(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Same pattern as MMSApplyIn, but it sets PreConfirmFlag, PreConfirmPersonNo and
        ' PreConfirmDate. Nothing here requires the request to have been applied first.
        Dim lInPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim bRet As Boolean = False
        Dim objInPreMain As Fennoza.AWWMSMain.MMSInPreMain
        Dim rst As ADODB.Recordset

        Dim strSQL1 As String
        If lInPreMainID <= 0 Then Return False
        objInPreMain = New Fennoza.AWWMSMain.MMSInPreMain
        objInPreMain.SetService(G_objService)


        strSQL1 = "Update MMSInPreMain Set PreConfirmFlag=1,PreConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',PreConfirmDate='" & G_objService.SB_GetTimeNow() & "' Where InPreMainID=" & lInPreMainID.ToString()
        G_objService.DB_ExecUpdateSQL(strSQL1)

        If objInPreMain.LoadFromDB(lInPreMainID) = True AndAlso objInPreMain.PreConfirmFlag > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    '申请出
    Private Function MMSApplyOut(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Outbound counterpart of MMSApplyIn: the same commit flag, person and time stamp is
        ' written to MMSOutPreMain, keyed by OutPreMainID, with IDs of 0 or below rejected first.
        Dim lOutPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim bRet As Boolean = False
        Dim objOutPreMain As Fennoza.AWWMSMain.MMSOutPreMain
        Dim rst As ADODB.Recordset

        Dim strSQL1 As String
        If lOutPreMainID <= 0 Then Return False
        objOutPreMain = New Fennoza.AWWMSMain.MMSOutPreMain
        objOutPreMain.SetService(G_objService)


        strSQL1 = "Update MMSOutPreMain Set PreCommitFlag=1,PreCommitPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',PreCommitDate='" & G_objService.SB_GetTimeNow() & "' Where OutPreMainID=" & lOutPreMainID.ToString()
        G_objService.DB_ExecUpdateSQL(strSQL1)

        If objOutPreMain.LoadFromDB(lOutPreMainID) = True AndAlso objOutPreMain.PreCommitFlag > 0 Then
            Return True
        Else
            Return False
        End If


    End Function


    '确认出
    Private Function MMSSureOut(ByRef oXMLPara As XmlDocument, ByRef oRootPara As XmlElement, ByRef oXMLRet As XmlDocument, ByRef oRootRet As XmlElement) As Boolean
        ' Outbound counterpart of MMSSureIn, writing the confirmation flag, person and time to
        ' MMSOutPreMain for one OutPreMainID. Like the other three methods of this kind, it
        ' updates by ID alone, so the apply and confirm steps may run in either order.
        Dim lOutPreMainID As Integer = G_objService.SB_MyVal(GetOtherPara(oXMLPara, oRootPara, 1))
        Dim bRet As Boolean = False
        Dim objOutPreMain As Fennoza.AWWMSMain.MMSOutPreMain
        Dim rst As ADODB.Recordset

        Dim strSQL1 As String
        If lOutPreMainID <= 0 Then Return False
        objOutPreMain = New Fennoza.AWWMSMain.MMSOutPreMain
        objOutPreMain.SetService(G_objService)


        strSQL1 = "Update MMSOutPreMain Set PreConfirmFlag=1,PreConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "',PreConfirmDate='" & G_objService.SB_GetTimeNow() & "' Where OutPreMainID=" & lOutPreMainID.ToString()
        G_objService.DB_ExecUpdateSQL(strSQL1)

        If objOutPreMain.LoadFromDB(lOutPreMainID) = True AndAlso objOutPreMain.PreConfirmFlag > 0 Then
            Return True
        Else
            Return False
        End If


    End Function

End Class
