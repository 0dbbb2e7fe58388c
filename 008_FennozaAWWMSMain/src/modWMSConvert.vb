' Translates scanned codes and quantities into the keys and counts that the warehouse screens use,
' with each function running one select through the shared SysServer object. The barcode and
' number lookups return the matching row's ID or text. When nothing matches, they return -1 with a
' message in strErrorMsg, or an empty string. The two quantity helpers read the inbound item row.
' One turns a piece count into whole packages, and the other turns it into a proportional,
' possibly fractional, package figure.
Imports ADODB

Module modWMSConvert
    ''' <summary>
    ''' Returns the PalletID for a pallet barcode, or -1 with strErrorMsg set when the barcode is
    ''' empty or unknown. strAttSQL is pasted in right after the barcode condition and before the
    ''' ORDER BY, so it must begin with its own operator such as And.
    ''' </summary>
    Public Function SubCvtPalletBarCodeToID(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String, ByVal strAttSQL As String, ByRef strErrorMsg As String) As Integer
        Dim objRecordset As Recordset
        If strBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return -1
        End If
        ' Ordering by PalletID descending means the highest ID wins when one barcode appears on
        ' several pallets. Doubling single quotes keeps a quote in the barcode inside the string
        ' literal.
        objRecordset = G_objService.DB_ExecSelectSQL("Select PalletID From WMSPallet Where PalletBarCode='" & Replace(strBarCode, "'", "''") & "'" & strAttSQL & " Order By PalletID DESC", False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyVal(objRecordset.Fields("PalletID").Value)
        Else
            strErrorMsg = "未找到托盘条码为" & strBarCode & "的托盘!"
            Return -1
        End If
    End Function

    Public Function SubCvtBarCodeToMaterialNo(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String) As String
        Dim objRecordset As Recordset
        objRecordset = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where MaterialBarCode='" & Replace(strBarCode, "'", "''") & "'", False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyTrim(objRecordset.Fields("MaterialNo").Value)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Rounds a piece count up to whole packages. The package size comes from dPcsPerPkg, else from
    ''' the inbound item's InQtyPerPackage, else 1. Example: 25 pieces at 12 per package leave
    ''' remainder 1, so Int(2.08)+1 gives 3, while 24 pieces give exactly 2. A zero or negative
    ''' piece count returns 0.
    ''' </summary>
    Public Function SubCvtPcsToPkg(ByVal G_objService As CalvoBex.SysServer, ByVal dPcsQty As Decimal, ByVal dPcsPerPkg As Decimal, ByVal lInItemID As Integer) As Integer
        Dim objRecordset As Recordset
        Dim fTemp As Single
        If dPcsQty <= 0 Then Return 0
        If dPcsPerPkg <= 0 Then
            If lInItemID > 0 Then
                objRecordset = G_objService.DB_ExecSelectSQL("Select InQtyPerPackage from WMSInItem Where InItemID=" & lInItemID, False)
                If Not (objRecordset.EOF) Then
                    dPcsPerPkg = G_objService.SB_MyVal(objRecordset.Fields("InQtyPerPackage").Value)
                End If
            End If
        End If
        If dPcsPerPkg <= 0 Then
            dPcsPerPkg = 1
        End If
        If dPcsQty <= 0 Then Return 1
        fTemp = dPcsQty Mod dPcsPerPkg
        If fTemp > 0 Then
            Return Int(dPcsQty / dPcsPerPkg) + 1
        Else
            Return dPcsQty / dPcsPerPkg
        End If
    End Function

    ''' <summary>
    ''' Scales pieces by the inbound item's own package-to-piece ratio, so the result can be
    ''' fractional. Example: with InItemQty 100 and InPackageQty 10, 25 pieces give 10*25/100 = 2.5.
    ''' A missing item ID, a missing row or a zero InItemQty gives 0.
    ''' </summary>
    Public Function SubCvtPcsToPkgPercent(ByVal G_objService As CalvoBex.SysServer, ByVal dPcsQty As Decimal, ByVal lInItemID As Integer) As Decimal
        Dim dTotalPcsQty As Decimal, dTotalPkgQty As Decimal
        Dim objRecordset As Recordset
        If dPcsQty <= 0 Then Return 0
        dTotalPcsQty = 0
        dTotalPkgQty = 0
        If lInItemID > 0 Then
            objRecordset = G_objService.DB_ExecSelectSQL("Select InItemQty,InPackageQty from WMSInItem Where InItemID=" & lInItemID, False)
            If Not (objRecordset.EOF) Then
                dTotalPcsQty = G_objService.SB_MyVal(objRecordset.Fields("InItemQty").Value)
                dTotalPkgQty = G_objService.SB_MyVal(objRecordset.Fields("InPackageQty").Value)
            End If
            If dTotalPcsQty > 0 Then
                Return dTotalPkgQty * dPcsQty / dTotalPcsQty
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Same lookup as the pallet version, but against outbound pallets by box barcode, taking the
    ''' highest OutPalletID. Here a space is placed before strAttSQL.
    ''' </summary>
    Public Function SubCvtOutPalletBoxBarCodeToID(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String, ByVal strAttSQL As String, ByRef strErrorMsg As String) As Integer
        Dim objRecordset As Recordset
        If strBarCode.Length = 0 Then
            strErrorMsg = "托盘条码不能为空!"
            Return -1
        End If
        objRecordset = G_objService.DB_ExecSelectSQL("Select OutPalletID From WMSOutPallet Where OutPalletBoxBarCode='" & Replace(strBarCode, "'", "''") & "' " & strAttSQL & " Order By OutPalletID DESC", False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyVal(objRecordset.Fields("OutPalletID").Value)
        Else
            strErrorMsg = "未找到托盘条码为" & strBarCode & "的托盘!"
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the trimmed ObjectNameC for an object number, or an empty string when no MTObject
    ''' row has that ObjectNo.
    ''' </summary>
    Public Function SubCvtObjectNoToObjectNameC(ByVal G_objService As CalvoBex.SysServer, ByVal strBarCode As String) As String
        Dim objRecordset As Recordset
        objRecordset = G_objService.DB_ExecSelectSQL("Select ObjectNameC From MTObject Where ObjectNo='" & Replace(strBarCode, "'", "''") & "'", False)
        If Not (objRecordset.EOF) Then
            Return G_objService.SB_MyTrim(objRecordset.Fields("ObjectNameC").Value)
        Else
            Return ""
        End If
    End Function

End Module
