' Answers yes/no questions about pallets and stock batches before warehouse operations, and holds
' two helpers that read a package ID or update an inbound total. The allocation checks look for
' outbound pre-entry details whose order has no OutMainID yet. The pallet-level check runs the
' detail-level check on each pallet detail that still holds stock. The freeze checks, location and
' barcode rules, package lookup and inbound out-quantity total each use their own query or system
' setting, independent of one another.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex

Module modWMSCheck
	
	
	''' <summary>
	''' True when at least one outbound pre-entry detail points at this pallet detail and its order
	''' header has an OutMainID below zero. Details whose order already has a positive outbound main
	''' ID do not count.
	''' </summary>
	Public Function SubIsAllocatePalletDtl(ByVal G_objService As CalvoBex.SysServer, ByVal lPltDtlID As Integer) As Boolean
		'--------------------------------------------------------------------------------
		'功能描述：确定出库预录明细是否在未打印的出库预录单中
		'参数说明：G_objService as CalvoBex.syservernuyService, ByVal lPltDtlID as Integer
		'--------------------------------------------------------------------------------
		
		Dim rsTemp As ADODB.Recordset
		
		Dim strMySQL As String
		
		strMySQL = "Select WMSOutPreItemDtl.OutPreItemDtlID From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain" 
		strMySQL = strMySQL & " Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID"
		strMySQL = strMySQL & " And WMSOutPreMain.OutMainID<0 And (WMSOutPreItemDtl.PrePalletDtlID=" & CStr(lPltDtlID) & ")"
		
		rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)
		If rsTemp.EOF = True Then
			SubIsAllocatePalletDtl = False
		Else
			SubIsAllocatePalletDtl = True
		End If
	End Function
	
	''' <summary>
	''' Only details with stock left, meaning PalletInCount above OutPcsQty, are checked, and the
	''' first allocated one returns True at once. A pallet with no such details returns False.
	''' </summary>
	Public Function SubIsAllocatePallet(ByVal G_objService As CalvoBex.SysServer, ByVal lPalletID As Integer) As Boolean
		'--------------------------------------------------------------------------------
		'功能描述：确定出库预录的托盘是否在未打印的出库预录单中
		'参数说明：G_objService as CalvoBex.syservernuyService, ByVal lPalletID as Integer
		'--------------------------------------------------------------------------------
		
		Dim rsTemp As ADODB.Recordset
		
		Dim strMySQL As String
		
		strMySQL = "Select PalletDtlID From WMSPalletDtl Where (PalletID=" & CStr(lPalletID) & ") And ((PalletInCount-OutPcsQty)>0)"
		rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)
		Do While rsTemp.EOF = False
			If SubIsAllocatePalletDtl(G_objService, rsTemp.Fields("PalletDtlID").Value) = True Then
				SubIsAllocatePallet = True
				Exit Function
			Else
				rsTemp.MoveNext()
			End If
		Loop
		
		SubIsAllocatePallet = False
	End Function
	
	''' <summary>
	''' A detail counts as frozen only if FreezeFlag is nonzero and it still has stock, so a frozen
	''' detail that is fully shipped returns False.
	''' </summary>
	Public Function SubIsFreezePalletDtl(ByVal G_objService As CalvoBex.SysServer, ByVal lPltDtlID As Integer) As Boolean
		'--------------------------------------------------------------------------------
		'功能描述：确定托盘明细是否被冻结
		'参数说明：G_objService as CalvoBex.syservernuyService, ByVal lPltDtlID as Integer
		'--------------------------------------------------------------------------------
		
		Dim rsTemp As ADODB.Recordset
		Dim strMySQL As String
		
		strMySQL = "Select PalletDtlID From WMSPalletDtl Where FreezeFlag!=0 And ((PalletInCount-OutPcsQty)>0) And PalletDtlID=" & lPltDtlID
		rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)
		If rsTemp.EOF = True Then
			SubIsFreezePalletDtl = False
		Else
			SubIsFreezePalletDtl = True
		End If
	End Function
	
	
	''' <summary>
	''' Runs the same test as SubIsFreezePalletDtl on every detail of the pallet in one query, and
	''' one matching detail is enough for True.
	''' </summary>
	Public Function SubIsFreezePallet(ByVal G_objService As CalvoBex.SysServer, ByVal lPalletID As Integer) As Boolean
		'--------------------------------------------------------------------------------
		'功能描述：确定托盘是否有被冻结的明细
		'参数说明：G_objService as CalvoBex.syservernuyService, ByVal lPalletID as Integer
		'--------------------------------------------------------------------------------
		
		Dim rsTemp As ADODB.Recordset
		
		Dim strMySQL As String
		
		strMySQL = "Select PalletDtlID From WMSPalletDtl Where (PalletID=" & CStr(lPalletID) & ") And ((PalletInCount-OutPcsQty)>0) And FreezeFlag!=0"
		rsTemp = G_objService.DB_ExecSelectSQL(strMySQL, False)
		If rsTemp.EOF = True Then
			SubIsFreezePallet = False
		Else
			SubIsFreezePallet = True
		End If
	End Function
	
	
	
	''' <summary>
	''' The location must exist; otherwise strErrorMsg names it and the result is False. Only when
	''' system value 21004 equals 1 does the pallet's SubCheckLocation decide, and that check fills
	''' strErrorMsg. In every other case an existing location is accepted.
	''' </summary>
	Public Function SubIsCanMoveToLocation(ByVal G_objService As CalvoBex.SysServer, _
                                           ByVal strLocationNo As String, ByRef strErrorMsg As String, Optional ByVal lPalletID As Integer = -1) As Boolean
        '--------------------------------------------------------------------------------
        '功能描述：测试库存批次是否允许移入库位
        '参数说明：G_objService as CalvoBex.syservernuyService , ByVal lPalletID as Integer,ByVal strLocationNo as string,byref strErrorMsg as string
        '--------------------------------------------------------------------------------
        Dim objMTLocation As MTLocation
        objMTLocation = New MTLocation

        Dim objWMSPallet As WMSPallet
        objWMSPallet = New WMSPallet

        objMTLocation.SetService(G_objService)
        objWMSPallet.SetService(G_objService)

        If objMTLocation.LoadFromDB(strLocationNo) = True Then

            ' The load result is ignored, and the pallet is only used by the area check below.
            Call objWMSPallet.LoadFromDB(lPalletID)

            'MODI 20080506
            'Add 立体库管理的区域审计
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21004)) = 1 Then

                If objWMSPallet.SubCheckLocation(strLocationNo, strErrorMsg) = False Then
                    G_objService.Sys_WriteDebug("是否立体库ok", G_objService.DB_GetSystemValue(21004))
                    Return False
                End If

            End If
            Return True
        Else
            strErrorMsg = "库位" & strLocationNo & "未找到，请检查!"
            Return False

        End If
    End Function

    ''' <summary>
    ''' Checks that the barcode starts with the prefix in system value 21002, ignoring case. For
    ''' example, prefix PL accepts pl0001 but rejects barcode P, because Left returns just P. An
    ''' empty prefix setting rejects every barcode with a message that names the setting.
    ''' </summary>
    Public Function SubIsPalletBarCode(ByVal G_objService As CalvoBex.SysServer, ByVal strPalletBarCode As String, ByRef strErrMsg As String) As Boolean
        '--------------------------------------------------------------------------------
        '功能描述：测试库存批次是否允许移动托盘
        '参数说明：G_objService as CalvoBex.syservernuyService , ByVal strPalletBarCode as string,ByRef strErrMsg as string
        '--------------------------------------------------------------------------------
        '
        '指定托盘条形码头

        Dim strPBarCodeHead As String = G_objService.DB_GetSystemValue(21002)

        '判断是否存在指定的PalletID的库存数量
        If strPBarCodeHead.Length = 0 Then
            strErrMsg = "请先设置托盘条码头规则! " & "SystemSet" & ":" & CStr(21002)
            Return False
        End If

        If UCase(Left(strPalletBarCode, strPBarCodeHead.Length)) <> UCase(strPBarCodeHead) Then
            strErrMsg = "托盘条码" & strPalletBarCode & "不符合托盘条码头规则! " & "SystemSet" & ":" & CStr(21002)
            Return False
        End If

        Return True

    End Function

    Public Function WMSGetCargoMinPackageID(ByVal G_objService As CalvoBex.SysServer, ByVal strCargoNo As String) As Integer

        '------------------------------Add-20140624--Begin
        '(1)读取货品的最小单位的包装ID
        '20160328 将FindByMinCount去掉,修改为自己get一个MinCount = 1 的PackageID
        Dim temprs As ADODB.Recordset
        ' Returns the WMSPackageID of a package row with MinCount 1 for the material, or -1 if
        ' there is none. If several rows match, the query has no ORDER BY, so which one comes back
        ' is not fixed.
        temprs = G_objService.DB_ExecSelectSQL("Select WMSPackageID From WMSMTPackage Where MinCount=1 And MaterialNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "'", False)
        If temprs.EOF = False Then
            Return G_objService.SB_MyVal(temprs.Fields("WMSPackageID").Value)
        Else
            Return -1
        End If
        '------------------------------Add-20140624--END
    End Function

    ''' <summary>
    ''' Recomputes InMainOutQty of the inbound order that owns lInItemID as the sum of InItemOutQty
    ''' over all its items. Returns True after the update, or False with no change when the item is
    ''' not found, so the result reports whether the item was found, not the total.
    ''' </summary>
    Public Function WMSGetInMainTol(ByVal G_objService As CalvoBex.SysServer, ByVal lInItemID As Integer) As Boolean
        '-----------------Add ----Begin------20160509-----
        '根据入库单货品ID，获取该入库单的总出库量
        Dim temprs As ADODB.Recordset
        Dim AllOutQty As ADODB.Recordset
        Dim InMainID As Integer

        '首先根据入库货品查询该货品属于哪个入库单
        temprs = G_objService.DB_ExecSelectSQL("Select InMainID From WMSInItem Where InItemID=" & lInItemID, False)
        If temprs.EOF = False Then
            InMainID = G_objService.SB_MyVal(temprs.Fields("InMainID").Value)
            '再根据入库单，计算该入库单所有在库明细的已经出库的数量汇总
            AllOutQty = G_objService.DB_ExecSelectSQL("Select Sum(InItemOutQty) as QtyAll From WMSInItem Where InMainID=" & InMainID, False)
            '把上个出库单的总出库量变化到原入库单中
            G_objService.DB_ExecUpdateSQL("Update WMSInMain Set InMainOutQty=" & G_objService.SB_MyVal(AllOutQty.Fields("QtyAll").Value) & " where InMainID=" & G_objService.SB_MyVal(temprs.Fields("InMainID").Value), False)
            Return True
        Else
            Return False
        End If

        '-----------------Add ----End--------20160509-----
    End Function
End Module
