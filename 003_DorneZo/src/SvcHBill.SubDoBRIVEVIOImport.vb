' Converts one imported data row into either a house bill, with its master bill and fees, or a
' standby export record, driven by a column mapping table. The loop copies each mapped column onto
' two objects at once: oObjForIm, which holds the house bill, quantity and port parts, and
' oObjForEx, the standby record. The CNRemarks1 value then picks the path. Any value other than
' "NO" fills in fixed house-bill fields, returns early if a bill with the same BLCode or CusBLCode
' already loads, reuses or creates a master bill, saves the house bill and adds three fees. "NO"
' saves only the standby record. Both objects need SetService before use, and fees need the saved
' HBillID.
Imports LanleTec.ObteTia
Imports CalvoBex.SysConst
Imports CalvoBex.SysCatalogConstants
Imports LanleTec
Imports CalvoBex.DateTime
Imports CalvoBex
Imports CargoWeb.Commons
Imports CalvoBex.Files

Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

#Region "(4)导入DSV的信息至AW并转换为统一的AW工作流的存储方式"
    ''' <summary>
    ''' 处理中
    ''' </summary>
    ''' <param name="oRow">数据行</param>
    ''' <param name="oData">数据表</param>
    ''' <param name="strMyLine">当前行</param>
    ''' <param name="bIsNewFlag">是否新增</param>
    ''' <returns>是否成功</returns>
    ''' <remarks>自定义</remarks>
    Private Function SubDoBRIVEVIOImport(
         ByVal oRow As DataRow,
         ByVal oCol As DataColumnCollection,
         ByVal oData As DataTable,
         ByVal strMyLine As String,
         ByRef bIsNewFlag As Boolean,
         ByRef strErrMsg As String) As Boolean

        Dim bFixBRIVEVIOImport As Boolean = True
        Dim sHouseNo As String
        Dim oObjForEx As SvcExStandBy
        ' -1 means no master bill is known yet. The test iOrderBillID > 0 further down treats -1
        ' and 0 alike, so both lead to a new master bill when the other conditions hold.
        Dim iOrderBillID As Integer = -1 '定义oderbillID
        Dim oObjForIm As SvcCBPartBill
        ' Created here but only given a service and filled in when a new master bill has to be
        ' saved. On the other paths it is never saved.
        Dim oCWHBill As New SvcCBWholeBill
        oObjForIm = New SvcCBPartBill
        oObjForEx = New SvcExStandBy
        sHouseNo = ""

        ' Both objects share G_objService. They must receive it before LoadFromDB or SaveToDB is
        ' called on them below.
        oObjForIm.SetService(G_objService)
        oObjForEx.SetService(G_objService)

        Try
            ' oCol holds the columns of oRow. A column whose Caption matches a BRIVEVIOName in the
            ' mapping table oData is copied to the target named by OfferFieldTable and
            ' OfferField. Unmatched columns are skipped, and only the first matching mapping
            ' row counts.
            For iLoop As Integer = 0 To oCol.Count - 1
                ' The query is deferred, so Count and each FirstOrDefault call run the filter over
                ' oData again. Values are read from oRow through the mapping row's first column,
                ' oRow(mapping(0)), not through oCol(iLoop) directly.
                Dim oFindTableBRIVEVIO As IEnumerable(Of DataRow) = From rowFindTable As DataRow In oData
                                                        Where (rowFindTable.Item("BRIVEVIOName") = oCol(iLoop).Caption)
                                                        Select rowFindTable

                ' A column with no mapping row is skipped. The three OfferFieldTable tests below
                ' are separate Ifs, so a mapping row is routed by whichever target name it
                ' carries.
                If oFindTableBRIVEVIO.Count > 0 Then
                    If oFindTableBRIVEVIO.FirstOrDefault()("OfferFieldTable") = "SvcHBill" Then

                        Dim oPropertyInfoHBill As Type
                        Dim oPropertyInfo As Reflection.PropertyInfo
                        Dim oResuleHBill As Object

                        oPropertyInfoHBill = oObjForIm.Obj_HBill.GetType
                        ' GetProperty returns Nothing when OfferField names no property on
                        ' Obj_HBill. The named special cases below never touch oPropertyInfo,
                        ' except Mode and TradeModeType. In the generic branches a Nothing here
                        ' raises NullReferenceException, which the Catch turns into a False
                        ' result.
                        oPropertyInfo = oPropertyInfoHBill.GetProperty(oFindTableBRIVEVIO.FirstOrDefault()("OfferField"))
                        oResuleHBill = oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))

                        ' The container text sets two fields together. FCL gives FCLFlag 0 and
                        ' Mode 0, LCL gives 1 and 1, and CONSOL gives 1 and 2. Any other text
                        ' leaves both unchanged. The trimmed raw text always goes to
                        ' oObjForEx.Cont.
                        If oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "FCLFlag" Then
                            Select Case oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))
                                Case "FCL"
                                    oObjForIm.Obj_HBill.FCLFlag = 0
                                    oObjForIm.Obj_HBill.Mode = 0
                                Case "LCL"
                                    oObjForIm.Obj_HBill.FCLFlag = 1
                                    oObjForIm.Obj_HBill.Mode = 1
                                Case "CONSOL"
                                    oObjForIm.Obj_HBill.FCLFlag = 1
                                    oObjForIm.Obj_HBill.Mode = 2
                            End Select

                            oObjForEx.Cont = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "Mode" Then
                            ' The cell text is translated through SubGetConst with catalog code
                            ' 7000037 and stored by reflection, so Mode takes whatever value
                            ' SubGetConst returns. The Mode check further down can later force
                            ' FCLFlag to 1 from this value.
                            oPropertyInfo.SetValue(oObjForIm.Obj_HBill, Me.SubGetConst(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)), 7000037), Nothing)
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "TradeModeType" Then
                            ' The standby record keeps the raw trimmed text as INCO. The house
                            ' bill gets the value translated through SubGetConst with code
                            ' 7000014.
                            oObjForEx.INCO = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oPropertyInfo.SetValue(oObjForIm.Obj_HBill, Me.SubGetConst(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)), 7000014), Nothing)
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CargoType" Then
                            ' Only exact "N" or "Y" set CargoType, to 0 or 1. Other values leave
                            ' it unchanged, but HAZ still receives the trimmed text.
                            Select Case oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))
                                Case "N"
                                    oObjForIm.Obj_HBill.CargoType = 0
                                Case "Y"
                                    oObjForIm.Obj_HBill.CargoType = 1
                            End Select

                            oObjForEx.HAZ = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "FullNameShipperNo" Then
                            ' The shipper name is kept as text on both objects, and its number is
                            ' resolved separately through GetObjectNo from the same cell.
                            oObjForEx.ShipperFullName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.FullNameShipperNo = Me.GetObjectNo(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.FullNameShipperName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CustomerNo" Then
                            ' The consignee is handled like the shipper. The text goes to
                            ' ConsigneeFullName and CustomerName, and GetObjectNo supplies
                            ' CustomerNo.
                            oObjForEx.ConsigneeFullName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.CustomerNo = Me.GetObjectNo(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.CustomerName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "ETDDate" Then
                            ' The cell is first made numeric with SB_MyVal and then turned into a
                            ' date by ConvertDate. The same conversion feeds both objects, so they
                            ' hold equal ETD dates. ETA and JOBOperDate below work the same way.
                            oObjForEx.ETD = Me.ConvertDate(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                            oObjForIm.Obj_HBill.ETDDate = Me.ConvertDate(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "ETADate" Then
                            oObjForEx.ETA = Me.ConvertDate(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                            oObjForIm.Obj_HBill.ETADate = Me.ConvertDate(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "PreQty" Then
                            ' Quantity, weight and volume are converted with SB_MyVal. PreWT and
                            ' PreVol later drive WMCount.
                            oObjForIm.Obj_HBill.PreQty = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.Packs = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "PreWT" Then
                            oObjForEx.Wgt = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.PreWT = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "PreVol" Then
                            oObjForEx.VW = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.PreVol = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "Joboperator" Then
                            oObjForEx.JobOperator = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.JobOperator = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "BLCode" Then
                            ' BLCode is the key of the first duplicate lookup further down. An
                            ' empty value there still runs the query, against an empty BLCode.
                            oObjForIm.Obj_HBill.BLCode = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.ShipmentID = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CusBLCode" Then
                            ' CusBLCode is the key of the second duplicate lookup. Its result also
                            ' decides whether a new master bill is created.
                            oObjForIm.Obj_HBill.CusBLCode = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.HouseBill = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "MBLCode" Then
                            ' MBLCode is used further down to find an existing master bill to
                            ' attach the house bill to.
                            oObjForIm.Obj_HBill.MBLCode = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.MasterBill = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "VessleName" Then
                            oObjForIm.Obj_HBill.VessleName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.Vessel = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "Voyage" Then
                            oObjForIm.Obj_HBill.Voyage = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.Voyage = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "Joboperator" Then
                            oObjForIm.Obj_HBill.JobOperator = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.JobOperator = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CargoType" Then
                            oObjForIm.Obj_HBill.CargoType = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.HAZ = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CNRemarks1" Then
                            ' CNRemarks1 is stored only on the standby record, but after the loop
                            ' it selects the path: "NO" saves the standby record, anything else
                            ' the house bill.
                            oObjForEx.CNRemarks1 = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "ConsolID" Then
                            oObjForEx.ConsolID = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.ConsolID = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CNRemarks2" Then
                            ' One cell feeds two meanings. Its numeric value becomes ChgFeeAmount,
                            ' later charged as fees 2 and 3, and its text is kept as CNRemarks2 on
                            ' both objects.
                            oObjForIm.Obj_HBill.ChgFeeAmount = G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForEx.CNRemarks2 = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.CNRemarks2 = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "CarrierName" Then
                            oObjForEx.CarrierName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_HBill.CarrierName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            ' The carrier number is looked up from the name through
                            ' GetObjectNoByNameE and then trimmed.
                            oObjForIm.Obj_HBill.CarrierNo = G_objService.SB_MyTrim(Me.GetObjectNoByNameE(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "JOBOperDate" Then
                            oObjForEx.JOBOperDate = Me.ConvertDate(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                            oObjForIm.Obj_HBill.JOBOperDate = Me.ConvertDate(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))))
                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "OPFeeFlag" Then
                            ' Only a trimmed value of exactly "N" gives 0. Anything else,
                            ' including an empty cell, gives 1.
                            If G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))) = "N" Then
                                oObjForIm.Obj_HBill.OPFeeFlag = 0
                            Else : oObjForIm.Obj_HBill.OPFeeFlag = 1
                            End If
                        ElseIf oPropertyInfo.PropertyType.Name = "Decimal" Or oPropertyInfo.PropertyType.Name = "Integer" Or oPropertyInfo.PropertyType.Name = "Int32" Then
                            oPropertyInfo.SetValue(oObjForIm.Obj_HBill, Convert.ChangeType(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))), oPropertyInfo.PropertyType), Nothing)
                        ElseIf oPropertyInfo.PropertyType.Name = "Date" Or oPropertyInfo.PropertyType.Name = "DateTime" Then
                            oPropertyInfo.SetValue(oObjForIm.Obj_HBill, Convert.ChangeType(CommHelper.GetDateTime(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))), oPropertyInfo.PropertyType), Nothing)
                        Else : oPropertyInfo.SetValue(oObjForIm.Obj_HBill, Convert.ChangeType(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)), oPropertyInfo.PropertyType), Nothing)
                        End If

                    End If

                    ' The quantity part uses the same scheme as the house bill, through reflection
                    ' on Obj_Quantity.
                    If oFindTableBRIVEVIO.FirstOrDefault()("OfferFieldTable") = "SvcOrderQuantity" Then
                        Dim oPropertyInfoQty As Type
                        Dim oPropertyInfoq As Reflection.PropertyInfo
                        Dim oResuleOrderQuantity As Object

                        oPropertyInfoQty = oObjForIm.Obj_Quantity.GetType
                        oPropertyInfoq = oPropertyInfoQty.GetProperty(oFindTableBRIVEVIO.FirstOrDefault()("OfferField"))

                        oResuleOrderQuantity = oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))

                        ' The package text goes to oObjForEx.Type and Obj_Quantity.Package
                        ' unchanged, and GetPackageNo turns the same text into PackageNo.
                        If oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "PackageNo" Then
                            oObjForEx.Type = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_Quantity.PackageNo = Me.GetPackageNo(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_Quantity.Package = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oPropertyInfoq.PropertyType.Name = "Decimal" Or oPropertyInfoq.PropertyType.Name = "Integer" Or oPropertyInfoq.PropertyType.Name = "Int32" Then
                            oPropertyInfoq.SetValue(oObjForIm.Obj_Quantity, Convert.ChangeType(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))), oPropertyInfoq.PropertyType), Nothing)
                        ElseIf oPropertyInfoq.PropertyType.Name = "Date" Or oPropertyInfoq.PropertyType.Name = "DateTime" Then
                            oPropertyInfoq.SetValue(oObjForIm.Obj_Quantity, Convert.ChangeType(CommHelper.GetDateTime(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))), oPropertyInfoq.PropertyType), Nothing)
                        Else : oPropertyInfoq.SetValue(oObjForIm.Obj_Quantity, Convert.ChangeType(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)), oPropertyInfoq.PropertyType), Nothing)
                        End If

                    End If

                    ' The port part uses the same scheme, through reflection on Obj_Port.
                    If oFindTableBRIVEVIO.FirstOrDefault()("OfferFieldTable") = "SvcOrderPort" Then
                        Dim oPropertyInfoPort As Type
                        Dim oPropertyInfoP As Reflection.PropertyInfo
                        Dim oResuleOrderPort As Object

                        oPropertyInfoPort = oObjForIm.Obj_Port.GetType
                        oPropertyInfoP = oPropertyInfoPort.GetProperty(oFindTableBRIVEVIO.FirstOrDefault()("OfferField"))
                        oResuleOrderPort = oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))
                        ' The same trimmed text becomes both the port number and the port name. No
                        ' lookup happens here, unlike the shipper and the carrier.
                        If oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "LoadingPortNo" Then
                            oObjForEx.Origin = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_Port.LoadingPortNo = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_Port.LoadingPortName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))

                        ElseIf oFindTableBRIVEVIO.FirstOrDefault()("OfferField").ToString() = "DeliveryPortNo" Then
                            ' The delivery port mirrors the loading port: Dest, DeliveryPortNo and
                            ' DeliveryPortName all receive the same trimmed cell.
                            oObjForEx.Dest = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_Port.DeliveryPortNo = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                            oObjForIm.Obj_Port.DeliveryPortName = G_objService.SB_MyTrim(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)))
                        ElseIf oPropertyInfoP.PropertyType.Name = "Decimal" Or oPropertyInfoP.PropertyType.Name = "Integer" Or oPropertyInfoP.PropertyType.Name = "Int32" Then
                            oPropertyInfoP.SetValue(oObjForIm.Obj_Port, Convert.ChangeType(G_objService.SB_MyVal(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))), oPropertyInfoP.PropertyType), Nothing)
                        ElseIf oPropertyInfoP.PropertyType.Name = "Date" Or oPropertyInfoP.PropertyType.Name = "DateTime" Then
                            oPropertyInfoP.SetValue(oObjForIm.Obj_Port, Convert.ChangeType(CommHelper.GetDateTime(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0))), oPropertyInfoP.PropertyType), Nothing)
                        Else : oPropertyInfoP.SetValue(oObjForIm.Obj_Port, Convert.ChangeType(oRow(oFindTableBRIVEVIO.FirstOrDefault()(0)), oPropertyInfoP.PropertyType), Nothing)
                        End If

                    End If
                End If

            Next

        Catch oErr As Exception
            ' A conversion error stops the import before any lookup or save. The message is the
            ' fixed prefix plus the exception text.
            strErrMsg = "转换失败" & oErr.Message

            Return False
        End Try

        ' If CNRemarks1 was never mapped, it keeps its prior value. Any value other than "NO"
        ' still selects the house-bill path.
        If Not oObjForEx.CNRemarks1 = "NO" Then

            ' These fixed values mark the bill as imported. The AirSeaType 6 and ImExType 6 set
            ' here match the filters used by the lookup queries below.
            oObjForIm.Obj_HBill.PreFlag = 1
            oObjForIm.Obj_HBill.ImExType = 6
            oObjForIm.Obj_HBill.AirSeaType = 6
            oObjForIm.Obj_HBill.OPSessionNo = "066"
            ' The maker, the HOP person and, below, the match person all come from
            ' LG_GetParaStr(101) and so hold the same value.
            oObjForIm.Obj_HBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oObjForIm.Obj_HBill.MakingDate = Now()
            oObjForIm.Obj_HBill.HOPNo = G_objService.LG_GetParaStr(101)

            oObjForIm.Obj_Customer.CustomerNo = "1477"

            ' WMCount keeps PreVol when it is at least PreWT / 1000, otherwise PreWT / 1000,
            ' the weight in tonnes. PreVol 4, PreWT 3000: 4 >= 3, so WMCount is 4. PreVol 2.5, PreWT 3000:
            ' 2.5 < 3, so WMCount is 3.
            oObjForIm.Obj_HBill.WMCount = IIf(oObjForIm.Obj_HBill.PreVol >= oObjForIm.Obj_HBill.PreWT / 1000, oObjForIm.Obj_HBill.PreVol, oObjForIm.Obj_HBill.PreWT / 1000)

            ' The bill is saved as already matched, with the current time and the same person as
            ' the maker.
            oObjForIm.Obj_HBill.MatchFlag = 1
            oObjForIm.Obj_HBill.MatchDate = Now()
            oObjForIm.Obj_HBill.MatchPersonNo = G_objService.LG_GetParaStr(101)

            ' Any nonzero Mode forces FCLFlag to 1. Mode 2 from CONSOL already has FCLFlag 1, and
            ' a Mode of 1 set through SubGetConst also gets FCLFlag 1 here. Only Mode 0 keeps the
            ' FCLFlag the loop set.
            If Not oObjForIm.Obj_HBill.Mode = 0 Then
                oObjForIm.Obj_HBill.FCLFlag = 1
            End If

            Dim strSQLHB As String = Nothing
            Dim OrderBill As New DataTable
            ' Replace doubles each single quote, so a code such as AB'1 becomes AB''1 inside the
            ' SQL literal. Only rows with DeleteFlag other than 1 count.
            strSQLHB = " select OrderBillID from SvcHBill where  MBLCode='" & Replace(oObjForIm.Obj_HBill.MBLCode, "'", "''") & "'" & "And AirSeaType =6 and ImExType =6 And DeleteFlag<>1"
            OrderBill = G_objService.DB_ExecSelectSQLTable(strSQLHB, False)
            ' An existing master bill is reused only when exactly one row matches. Zero or two or
            ' more rows leave iOrderBillID at -1.
            If OrderBill.Rows.Count = 1 Then
                Dim OrderBillClass As DataRow = OrderBill.Rows(0)
                iOrderBillID = OrderBillClass("OrderBillID")
            End If


            Dim strSQL As String = Nothing
            Dim SelectBRIVEVIO As DataTable
            Dim SelectBLCode As DataRow

            ' Looks for an existing house bill with the same BLCode. If it is found and loads, the
            ' function returns True without saving anything and without setting bIsNewFlag.
            strSQL = " select HBillID from SvcHBill where BLCode='" & Replace(oObjForIm.Obj_HBill.BLCode, "'", "''") & "' And AirSeaType =6 and ImExType =6 And DeleteFlag<>1"
            SelectBRIVEVIO = New DataTable
            SelectBRIVEVIO = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If SelectBRIVEVIO.Rows.Count > 0 Then
                SelectBLCode = SelectBRIVEVIO.Rows(0)
                ' Only the first matching row is tried. If LoadFromDB fails, the CusBLCode lookup
                ' below runs next.
                If oObjForIm.LoadFromDB(SelectBLCode("HBillID")) = True Then
                    Return True
                End If
            End If

            ' Second lookup, by CusBLCode, with the same early return when a bill loads. This
            ' query overwrites the earlier result held in SelectBRIVEVIO.
            strSQL = " select HBillID from SvcHBill where CusBLCode='" & Replace(oObjForIm.Obj_HBill.CusBLCode, "'", "''") & "' And AirSeaType =6 and ImExType =6 And DeleteFlag<>1"
            SelectBRIVEVIO = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If SelectBRIVEVIO.Rows.Count > 0 Then
                Dim SelectCus As DataRow
                SelectCus = SelectBRIVEVIO.Rows(0)
                If oObjForIm.LoadFromDB(SelectCus("HBillID")) = True Then
                    Return True
                End If
            End If

            ' A positive ID from the MBLCode lookup is kept as it is, and the house bill is
            ' attached to that master bill.
            If iOrderBillID > 0 Then

            ElseIf SelectBRIVEVIO.Rows.Count = 0 Then
                ' SelectBRIVEVIO now holds the CusBLCode result, so a master bill is created only
                ' when that lookup returned no rows. If rows came back but LoadFromDB failed,
                ' iOrderBillID stays as the MBLCode lookup left it, possibly -1.
                oCWHBill.SetService(G_objService)
                ' A new master bill is saved with the same AirSeaType and ImExType pair as the
                ' house bill, so the MBLCode lookup filter can find it later.
                oCWHBill.ObjStatus = SysObjStatusConstants.ConObjStatusForNewObj
                oCWHBill.Obj_OrderBill.AirSeaType = 6
                oCWHBill.Obj_OrderBill.ImExType = 6
                oCWHBill.Obj_OrderBill.DepartmentNo = "UTC"
                oCWHBill.Obj_OrderBill.OrderBillNote = "DSV导入"
                ' OrderBillID is read only after a successful SaveToDB. If the save fails, the
                ' house bill is never saved.
                If oCWHBill.SaveToDB Then
                    iOrderBillID = oCWHBill.Obj_OrderBill.OrderBillID
                Else
                    ' bIsNewFlag is set to True on failure as well as on success. Callers cannot
                    ' use it to tell the two apart; the return value does that.
                    bIsNewFlag = True
                    strErrMsg = "新增主单数据失败"
                    Return False
                End If
            End If

            ' Links the house bill to the reused or new master bill. On the path where neither
            ' branch above ran, this writes the -1 left by the MBLCode lookup.
            oObjForIm.Obj_HBill.OrderBillID = iOrderBillID
            oObjForIm.Obj_HBill.DepartmentNo = "UTC"
            ' Saving assigns the HBillID that the fee calls below depend on.
            If oObjForIm.SaveToDB Then

                ' Fees are written only after the house bill is saved, since they use its
                ' HBillID. Fee 1 is always 100, and fees 2 and 3 both take ChgFeeAmount. The
                ' function returns True once the house bill is saved, whatever MakeBRIVEVIOFeeAcc
                ' does.
                MakeBRIVEVIOFeeAcc(oObjForIm.Obj_HBill.HBillID, 1, 100)
                MakeBRIVEVIOFeeAcc(oObjForIm.Obj_HBill.HBillID, 2, oObjForIm.Obj_HBill.ChgFeeAmount)
                MakeBRIVEVIOFeeAcc(oObjForIm.Obj_HBill.HBillID, 3, oObjForIm.Obj_HBill.ChgFeeAmount)

                bIsNewFlag = True
                Return True
            Else
                bIsNewFlag = True
                strErrMsg = "新增数据失败"
                Return False
            End If
        Else
            ' The standby path saves only oObjForEx. Everything the loop put on oObjForIm is
            ' discarded, and no master bill or fees are created.
            oObjForEx.CustomerNo = "1477"
            oObjForEx.Makingdate = Now()
            oObjForEx.MakingPerson = G_objService.LG_GetParaStr(101)
            ' The standby record gets the same fixed customer number as the house-bill path and
            ' the current time. Success or failure is reported with the same flags and message as
            ' a house-bill save.
            If oObjForEx.SaveToDB Then
                bIsNewFlag = True
                Return True
            Else
                bIsNewFlag = True
                strErrMsg = "新增数据失败"
                Return False
            End If
        End If

    End Function
#End Region

End Class
