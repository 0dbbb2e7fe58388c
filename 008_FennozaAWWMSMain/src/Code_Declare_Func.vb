' Helper functions for the warehouse code that turn scanned barcodes into database keys and
' package counts, and that answer yes/no questions about pallets, locations and stock. Every
' function takes the SysServer instance first and runs all its SQL through it, so callers must
' pass a service with a working database connection. Failed lookups come back as -1, an empty
' string or False. Only some functions also fill a ByRef error message for the caller to show.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports CalvoBex
Imports Fennoza.AWSvcMain
Imports Fennoza.AWSysPrevlige
Imports Fennoza.RenveTor


#Region " Support Module for support function "

Module modWMSConvert

    '拣货单条码转换ID
    Public Function SubCvtOutPalletBoxBarCodeToID(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String, ByVal strAttSQL As String, ByRef strErrorMsg As String) As Int32
        ' Returns the highest OutPalletID whose box barcode matches, so a reused barcode resolves
        ' to its newest row. strAttSQL is appended after the barcode condition and must start with
        ' a connective such as "And". An empty barcode or no match gives -1 with strErrorMsg set.
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        If strBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return -1
        End If

        strSQL = "Select OutPalletID From WMSOutPallet Where OutPalletBoxBarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "' " & strAttSQL & " Order By OutPalletID DESC"
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = False Then
            Return G_objService.SB_MyVal(objRs.Fields("OutPalletID").Value)
        End If
        strErrorMsg = "未找到托盘条码为" & strBarCode & "的托盘!"
        Return -1
    End Function

    '托盘条码转ID
    Public Function SubCvtPalletBarCodeToID(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String, ByVal strAttSQL As String, ByRef strErrorMsg As String) As Int32
        ' Works like the out-pallet lookup but on WMSPallet. Here strAttSQL is joined straight
        ' after the closing quote with no space, so it must itself begin with a space, as in " And
        ' ...".
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        If strBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return -1
        End If

        strSQL = "Select PalletID From WMSPallet Where PalletBarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "'" & strAttSQL & " Order By PalletID DESC"
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = False Then
            Return G_objService.SB_MyVal(objRs.Fields("PalletID").Value)
        End If
        strErrorMsg = "未找到托盘条码为" & strBarCode & "的托盘!"
        Return -1
    End Function


    '货物条码转换货物代码
    Public Function SubCvtBarCodeToMaterialNo(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String) As String
        ' Returns the trimmed MaterialNo of the first matching MTMaterial row. When nothing
        ' matches it returns an empty string and gives no error message, so callers must test for
        ' the empty result.
        Dim objRs As ADODB.Recordset

        objRs = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where MaterialBarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "'", False)
        If objRs.EOF = False Then
            Return G_objService.SB_MyTrim(objRs.Fields("MaterialNo").Value)
        End If

        Return ""
    End Function

    '转换PCS数到Package数
    Public Function SubCvtPcsToPkg(ByVal G_objService As CalvoBex.SysServer, ByVal dPcsQty As Decimal, ByVal dPcsPerPkg As Decimal, ByVal lInItemID As Integer) As Integer
        ' Pieces per package come from the argument. If that is zero or less and an item ID is
        ' given, they come from WMSInItem.InQtyPerPackage; otherwise they default to 1. A piece
        ' quantity of zero or less returns 0.
        Dim objRs As ADODB.Recordset

        If dPcsQty <= 0 Then Return 0

        If dPcsPerPkg <= 0 AndAlso lInItemID > 0 Then
            objRs = G_objService.DB_ExecSelectSQL("Select InQtyPerPackage from WMSInItem Where InItemID=" & lInItemID, False)
            If objRs.EOF = False Then
                dPcsPerPkg = G_objService.SB_MyVal(objRs.Fields("InQtyPerPackage").Value)
            End If
        End If

        If dPcsPerPkg <= 0 Then
            dPcsPerPkg = 1
        End If

        If dPcsQty <= 0 Then Return 1
        ' A remainder above 0.5 piece rounds up to one more package, and anything smaller is
        ' dropped. For example, 25 pieces at 10 per package leaves 5 and gives 25\10+1 = 3, while
        ' 20.3 pieces leaves 0.3 and gives 2.
        Dim f1 As Single = dPcsQty Mod dPcsPerPkg
        If f1 > 0.5 Then
            Return ((dPcsQty \ dPcsPerPkg) + 1)
        End If
        Return (dPcsQty \ dPcsPerPkg)
    End Function

End Module

'***************************************************************************************
'
'WMS检查函数
'
'***************************************************************************************
Module modWMSCheck

    ''' <summary>
    ''' Finds the item's InMainID, sums InItemOutQty over all items of that header and writes the
    ''' total to WMSInMain.InMainOutQty. The total is rebuilt from scratch on each call, so the
    ''' order in which items changed does not matter. An unknown item ID writes nothing and returns
    ''' False.
    ''' </summary>
    Function WMSGetInMainTol(ByVal G_objService As CalvoBex.SysServer, ByVal lInItemID As Integer) As Boolean
        Dim objRs As ADODB.Recordset
        Dim objRs1 As ADODB.Recordset
        objRs = G_objService.DB_ExecSelectSQL("Select InMainID From WMSInItem Where InItemID=" & lInItemID, False)
        If objRs.EOF = False Then
            objRs1 = G_objService.DB_ExecSelectSQL("Select Sum(InItemOutQty) as QtyAll From WMSInItem Where InMainID=" & G_objService.SB_MyVal(objRs.Fields("InMainID").Value), False)
            G_objService.DB_ExecUpdateSQL("Update WMSInMain Set InMainOutQty=" & G_objService.SB_MyVal(objRs1.Fields("QtyAll").Value) & " where InMainID=" & G_objService.SB_MyVal(objRs.Fields("InMainID").Value), False)
            Return True
        End If

        Return False
    End Function

    '检查条码头
    Function SubIsPalletBarCode(ByVal G_objService As CalvoBex.SysServer, ByVal strPalletBarCode As String, ByRef strErrMsg As String) As Boolean
        ' Compares the start of the barcode with the prefix in system setting 21002, ignoring
        ' case. With prefix "PL", "pl0001" passes and "XP001" fails. An unset prefix returns False
        ' with strErrMsg filled, but a plain mismatch leaves strErrMsg untouched.
        Dim strBarCodeHeader As String

        strBarCodeHeader = G_objService.DB_GetSystemValue(21002)
        If strBarCodeHeader.Length = 0 Then
            strErrMsg = "请先设置托盘条码头规则! SystemSet:21002"
            Return False
        End If

        Return UCase(Left(strPalletBarCode, strBarCodeHeader.Length)) = UCase(strBarCodeHeader)
    End Function


    '是否可以将托盘移动到库位 
    Public Function SubIsCanMoveToLocation(ByVal G_objService As SysServer, ByVal strLocationNo As String, ByRef strErrorMsg As String) As Boolean
        ' The only test made is that the location number loads from the database through
        ' MTLocation.
        Dim objLocation As MTLocation

        objLocation = New MTLocation
        objLocation.SetService(G_objService)

        '在数据库中检查库位是否存在
        If objLocation.LoadFromDB(strLocationNo) = True Then
            Return True
        End If

        strErrorMsg = "库位" & strLocationNo & "未找到，请检查!"
        Return False
    End Function


    '托盘是否已经分配
    Public Function SubIsAllocatePallet(ByVal G_objService As CalvoBex.SysServer, ByVal lPalletID As Int32) As Boolean
        ' Checks only detail rows that still hold stock, where PalletInCount minus OutPcsQty is
        ' above zero, and stops at the first row SubIsAllocatePalletDtl reports as allocated. A
        ' pallet with no such rows returns False.
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select PalletDtlID From WMSPalletDtl Where (PalletID=" & lPalletID & ") And ((PalletInCount-OutPcsQty)>0)"
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        While objRs.EOF = False

            If SubIsAllocatePalletDtl(G_objService, objRs.Fields("PalletDtlID").Value) = True Then
                Return True
            End If
            objRs.MoveNext()
        End While

        Return False
    End Function

    '托盘明细是否已经分配 
    Public Function SubIsAllocatePalletDtl(ByVal G_objService As CalvoBex.SysServer, ByVal lPltDtlID As Int32) As Boolean
        ' Looks for a pre-out item detail whose PrePalletDtlID points at this row, joined up to
        ' its pre-out header. Only headers with an OutMainID below zero count.
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select WMSOutPreItemDtl.OutPreItemDtlID " & _
            "From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain " & _
            "Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID"
        strSQL = strSQL & " And WMSOutPreMain.OutMainID<0 And (WMSOutPreItemDtl.PrePalletDtlID=" & lPltDtlID & ")"
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF Then Return False

        Return True
    End Function

    '托盘是否被冻结
    Public Function SubIsFreezePallet(ByVal G_objService As CalvoBex.SysServer, ByVal lPalletID As Int32) As Boolean
        ' True when any detail row of the pallet still holds stock and has a non-zero FreezeFlag;
        ' fully shipped frozen rows are ignored.
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select PalletDtlID From WMSPalletDtl Where (PalletID=" & lPalletID & ") And ((PalletInCount-OutPcsQty)>0) And FreezeFlag!=0"
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = True Then Return False

        Return True
    End Function

    '托盘明细是否被冻结
    Public Function SubIsFreezePalletDtl(ByVal G_objService As CalvoBex.SysServer, ByVal lPltDtlID As Int32) As Boolean
        ' Applies the same test to one detail row, so a frozen row whose stock is all out reports
        ' False.
        Dim objRs As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select PalletDtlID From WMSPalletDtl Where FreezeFlag!=0 And ((PalletInCount-OutPcsQty)>0) And PalletDtlID=" & lPltDtlID
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = True Then Return False

        Return True
    End Function

    '查找货物的最小包装比例
    Public Function WMSGetCargoMinPackageID(ByVal G_objService As CalvoBex.SysServer, ByVal strCargoNo As String) As Integer
        ' Returns the package row with MinCount=1 for the material, or -1 if there is none. The
        ' query has no ordering, so with several such rows the first one the database returns is
        ' used.
        Dim objRs As ADODB.Recordset

        objRs = G_objService.DB_ExecSelectSQL("Select WMSPackageID From WMSMTPackage Where MinCount=1 And MaterialNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "'", False)
        If objRs.EOF = False Then
            Return G_objService.SB_MyVal(objRs.Fields("WMSPackageID").Value)
        End If

        Return -1
    End Function

End Module
#End Region
