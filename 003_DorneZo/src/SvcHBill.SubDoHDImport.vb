' Imports one row of an HLD spreadsheet into a house bill, or into a standby record only, using an
' admin-defined column mapping. SubDoHDImport walks the sheet's columns and uses oData to find,
' for each one, the target object and property. It fills Obj_HBill, Obj_Quantity or Obj_Port of a
' SvcCBPartBill and copies most of the same values into a SvcExStandBy. After mapping, the
' CNRemarks2 value chooses the path. N saves only the standby record; any other value checks for
' an existing house bill by BLCode and then CusBLCode, reuses or creates a master order bill,
' saves the house bill and writes three fee lines through MakeHDFeeAcc. The Boolean result reports
' success, strErrMsg carries the reason on failure, and bIsNewFlag is set to True whenever a save
' was attempted.
Imports System.Data.SqlClient
Imports CalvoBex
Imports LanleTec
Imports VELVEREN.Common
Imports VELVEREN.Common.BaseCalss
Imports VELVEREN.WMS.WMSRpts.Business
Imports AWSvcMain
Imports CargoWeb.Commons.CommHelper
Imports VelmeRia.Common
Imports System.Reflection
Imports System.Data.OleDb

Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' 导入现场HLD文件
    ''' </summary>
    ''' <param name="oRow">Excel文件admin定义的表头及顺序</param>
    ''' <param name="oCol">EXCEL文件列名</param>
    ''' <param name="oData">admin定义的表头数据</param>
    ''' <param name="strOBJNo">导入的客户编号</param>
    ''' <param name="bIsNewFlag">是否成功</param>
    ''' <param name="strErrMsg">错误消息</param>
    Private Function SubDoHDImport(ByVal oRow As DataRow, ByVal oCol As DataColumnCollection, ByVal oData As DataTable,
                                 ByVal strMyLine As String, ByVal strOBJNo As String, ByRef bIsNewFlag As Boolean, ByRef strErrMsg As String) As Boolean
        Dim PropertyValue As Object                           '保存属性的值
        Dim Row, Row1 As DataRow
        ' Despite its name, strOrderBillID is an Integer. The value -1 means no master order bill
        ' has been found or created yet, and the later strOrderBillID > 0 test depends on that.
        Dim strOrderBillID As Integer
        Dim strsql As String
        ' Obj_CBWholeBill is used only when a new master order bill must be created. It is given
        ' its service just before that save rather than here.
        Dim Obj_CBWholeBill As SvcCBWholeBill
        ' Obj_CBPartBill carries the house bill with its quantity, port and customer parts.
        ' Obj_ExStandBy collects a parallel copy of most mapped values and is saved on its own
        ' only on the CNRemarks2 = N path.
        Dim Obj_CBPartBill As SvcCBPartBill
        Dim Obj_ExStandBy As SvcExStandBy
        Dim strPartBillID As String
        ' ContInfoInfo holds the PropertyInfo found for the current mapping row and is reassigned
        ' for every mapped column, so it never carries over between columns.
        Dim ContInfoInfo As PropertyInfo
        ' tbBill holds the result of the most recent house-bill lookup, and that result is read
        ' again when deciding whether a new master must be created.
        Dim tbBill As DataTable
        SubDoHDImport = True
        strOrderBillID = -1
        Obj_CBWholeBill = New SvcCBWholeBill
        Obj_CBPartBill = New SvcCBPartBill
        Obj_ExStandBy = New SvcExStandBy
        strPartBillID = ""
        ' The part bill and standby objects get G_objService here, before any LoadFromDB or
        ' SaveToDB call on them.
        Obj_CBPartBill.SetService(G_objService)
        Obj_ExStandBy.SetService(G_objService)

        ' Any exception while mapping cells aborts the row with a 转换失败 message and a False result,
        ' before any SaveToDB has been called. A failed Convert.ChangeType is one such case, as is
        ' an OfferField that names no public property and reaches a branch using ContInfoInfo.
        Try
            ' Each sheet column is matched against InputStr in oData. Columns with no mapping row
            ' are skipped, and when several mapping rows share a name only the first one is used.
            For j As Integer = 0 To oCol.Count - 1
                Dim Typ As Type
                ' Selarr is a deferred LINQ query, so every Selarr.FirstOrDefault() below scans
                ' oData again.
                Dim Selarr = From Myrow In oData Where Myrow.Item("InputStr") = oCol(j).ToString() Select Myrow
                Dim rowcount = Selarr.Count() > 0
                If rowcount Then
                    ' OfferFieldTable picks the target object: SvcHBill goes to Obj_HBill,
                    ' SvcOrderQuantity to Obj_Quantity and SvcOrderPort to Obj_Port. Any other
                    ' value leaves the column unused. Named fields get special handling; the rest
                    ' fall through to reflection.
                    If Selarr.FirstOrDefault().Item("OfferFieldTable") = "SvcHBill" Then
                        Typ = Obj_CBPartBill.Obj_HBill.GetType
                        ContInfoInfo = Typ.GetProperty(Selarr.FirstOrDefault().Item("OfferField"))
                        ' The cell is read from oRow using the value in the mapping row's first
                        ' column as the key, and every branch below reads it the same way.
                        PropertyValue = oRow.Item(Selarr.FirstOrDefault().Item(0))
                        ' FCL, LCL and CONSOL set FCLFlag and Mode together; for example, CONSOL
                        ' gives FCLFlag 1 and Mode 2. Any other text leaves both unchanged, while
                        ' the standby Cont field receives the text regardless.
                        If Selarr.FirstOrDefault().Item("OfferField").ToString = "FCLFlag" Then
                            Select Case oRow.Item(Selarr.FirstOrDefault().Item(0))
                                Case "FCL"
                                    Obj_CBPartBill.Obj_HBill.FCLFlag = 0
                                    Obj_CBPartBill.Obj_HBill.Mode = 0
                                Case "LCL"
                                    Obj_CBPartBill.Obj_HBill.FCLFlag = 1
                                    Obj_CBPartBill.Obj_HBill.Mode = 1
                                Case "CONSOL"
                                    Obj_CBPartBill.Obj_HBill.FCLFlag = 1
                                    Obj_CBPartBill.Obj_HBill.Mode = 2
                            End Select
                            Obj_ExStandBy.Cont = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0))) '当前封条
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "Mode" Then
                            ' The Mode text is converted by SubGetConst with a fixed code before
                            ' the reflected property setter stores the result.
                            ContInfoInfo.SetValue(Obj_CBPartBill.Obj_HBill, SubGetConst(oRow.Item(Selarr.FirstOrDefault().Item(0)), 7000037), Nothing)
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "TradeModeType" Then
                            ' The standby keeps the INCO text as read, while the house bill
                            ' receives the SubGetConst result for the same cell.
                            Obj_ExStandBy.INCO = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            ContInfoInfo.SetValue(Obj_CBPartBill.Obj_HBill, SubGetConst(oRow.Item(Selarr.FirstOrDefault().Item(0)), 7000014), Nothing)
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CargoType" Then
                            ' CargoType maps N to 0 and Y to 1. Other text leaves CargoType
                            ' unchanged but is still copied into the standby HAZ field.
                            Select Case oRow.Item(Selarr.FirstOrDefault().Item(0))
                                Case "N"
                                    Obj_CBPartBill.Obj_HBill.CargoType = 0
                                Case "Y"
                                    Obj_CBPartBill.Obj_HBill.CargoType = 1
                            End Select
                            Obj_ExStandBy.HAZ = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "FullNameShipperNo" Then
                            Obj_ExStandBy.ShipperFullName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            ' GetObjectNo derives the shipper number from the cell, and the same
                            ' SB_MyTrim text is stored as the name. The customer column below
                            ' follows the same pattern.
                            Obj_CBPartBill.Obj_HBill.FullNameShipperNo = GetObjectNo(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.FullNameShipperName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CustomerNo" Then
                            Obj_ExStandBy.ConsigneeFullName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.CustomerNo = GetObjectNo(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.CustomerName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "ETDDate" Then
                            ' The debug writes log the property type and the converted ETD. The
                            ' date is built by turning the cell into a number with SB_MyVal and
                            ' passing that to ConvertDate, unlike the generic Date branch, which
                            ' applies GetDateTime to the raw cell.
                            G_objService.Sys_WriteDebug("Type", ContInfoInfo.PropertyType.Name)
                            G_objService.Sys_WriteDebug("ETD1", ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))))
                            Obj_ExStandBy.ETD = ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                            Obj_CBPartBill.Obj_HBill.ETDDate = ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "ETADate" Then
                            Obj_ExStandBy.ETA = ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                            Obj_CBPartBill.Obj_HBill.ETADate = ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "PreQty" Then
                            ' Quantity, weight and volume are read as numbers through SB_MyVal.
                            ' PreWT and PreVol are used again after the loop to compute WMCount.
                            Obj_CBPartBill.Obj_HBill.PreQty = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.Packs = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "PreWT" Then
                            Obj_ExStandBy.Wgt = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.PreWT = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "PreVol" Then
                            Obj_ExStandBy.VW = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.PreVol = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "Joboperator" Then
                            Obj_ExStandBy.JobOperator = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.JobOperator = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "BLCode" Then
                            ' BLCode and CusBLCode are the keys later used to detect a house bill
                            ' imported earlier, and MBLCode is the key used to find the master
                            ' order bill.
                            Obj_CBPartBill.Obj_HBill.BLCode = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.ShipmentID = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CusBLCode" Then
                            Obj_CBPartBill.Obj_HBill.CusBLCode = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.HouseBill = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "MBLCode" Then
                            Obj_CBPartBill.Obj_HBill.MBLCode = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.MasterBill = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "VessleName" Then
                            Obj_CBPartBill.Obj_HBill.VessleName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.Vessel = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "Voyage" Then
                            Obj_CBPartBill.Obj_HBill.Voyage = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.Voyage = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "Joboperator" Then
                            Obj_CBPartBill.Obj_HBill.JobOperator = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.JobOperator = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CargoType" Then
                            Obj_CBPartBill.Obj_HBill.CargoType = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_ExStandBy.HAZ = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CNRemarks1" Then
                            Obj_ExStandBy.CNRemarks1 = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            ' CNRemarks1 is kept as text on the standby but read as a number into
                            ' ChgFeeAmount, which later becomes the amount of two of the three fee
                            ' lines.
                            Obj_CBPartBill.Obj_HBill.ChgFeeAmount = G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "ConsolID" Then
                            Obj_ExStandBy.ConsolID = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.ConsolID = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CNRemarks2" Then
                            Obj_ExStandBy.CNRemarks2 = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            ' CNRemarks2 is copied to both objects. The standby copy decides after
                            ' the loop whether a house bill is built at all.
                            Obj_CBPartBill.Obj_HBill.CNRemarks2 = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "CarrierName" Then
                            Obj_ExStandBy.CarrierName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_HBill.CarrierName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            ' CarrierNo is resolved by name through GetObjectNoByNameE, whereas
                            ' the shipper and customer numbers come from GetObjectNo.
                            Obj_CBPartBill.Obj_HBill.CarrierNo = G_objService.SB_MyTrim(GetObjectNoByNameE(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "JOBOperDate" Then
                            ' The debug line converts the raw cell, whereas the two stored values
                            ' pass it through SB_MyVal before ConvertDate.
                            G_objService.Sys_WriteDebug("JOBOperDate", ConvertDate(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                            Obj_ExStandBy.JOBOperDate = ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                            Obj_CBPartBill.Obj_HBill.JOBOperDate = ConvertDate(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))))
                        ElseIf ContInfoInfo.PropertyType.Name = "Decimal" Or ContInfoInfo.PropertyType.Name = "Integer" Or ContInfoInfo.PropertyType.Name = "Int32" Then '将获取的数据转换
                            ContInfoInfo.SetValue(Obj_CBPartBill.Obj_HBill, Convert.ChangeType(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))), ContInfoInfo.PropertyType), Nothing)
                        ElseIf ContInfoInfo.PropertyType.Name = "Date" Or ContInfoInfo.PropertyType.Name = "DateTime" Then
                            ContInfoInfo.SetValue(Obj_CBPartBill.Obj_HBill, Convert.ChangeType(GetDateTime(oRow.Item(Selarr.FirstOrDefault().Item(0))), ContInfoInfo.PropertyType), Nothing)
                        Else
                            ContInfoInfo.SetValue(Obj_CBPartBill.Obj_HBill, Convert.ChangeType(oRow.Item(Selarr.FirstOrDefault().Item(0)), ContInfoInfo.PropertyType), Nothing)
                        End If
                    ElseIf Selarr.FirstOrDefault().Item("OfferFieldTable") = "SvcOrderQuantity" Then
                        Typ = Obj_CBPartBill.Obj_Quantity.GetType
                        ContInfoInfo = Typ.GetProperty(Selarr.FirstOrDefault().Item("OfferField"))
                        PropertyValue = oRow.Item(Selarr.FirstOrDefault().Item(0))
                        ' GetPackageNo turns the cell into the package number, while the trimmed
                        ' text becomes Package on the quantity and Type on the standby.
                        If Selarr.FirstOrDefault().Item("OfferField").ToString = "PackageNo" Then
                            Obj_ExStandBy.Type = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_Quantity.PackageNo = GetPackageNo(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_Quantity.Package = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        Else
                            ' Other quantity properties use the same type-based conversion as the
                            ' house-bill fallback.
                            If ContInfoInfo.PropertyType.Name = "Decimal" Or ContInfoInfo.PropertyType.Name = "Integer" Or ContInfoInfo.PropertyType.Name = "Int32" Then '将获取的数据转换
                                ContInfoInfo.SetValue(Obj_CBPartBill.Obj_Quantity, Convert.ChangeType(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))), ContInfoInfo.PropertyType), Nothing)
                            ElseIf ContInfoInfo.PropertyType.Name = "Date" Or ContInfoInfo.PropertyType.Name = "DateTime" Then
                                ContInfoInfo.SetValue(Obj_CBPartBill.Obj_Quantity, Convert.ChangeType(GetDateTime(oRow.Item(Selarr.FirstOrDefault().Item(0))), ContInfoInfo.PropertyType), Nothing)
                            Else
                                ContInfoInfo.SetValue(Obj_CBPartBill.Obj_Quantity, Convert.ChangeType(oRow.Item(Selarr.FirstOrDefault().Item(0)), ContInfoInfo.PropertyType), Nothing)
                            End If
                        End If
                    ElseIf Selarr.FirstOrDefault().Item("OfferFieldTable") = "SvcOrderPort" Then
                        Typ = Obj_CBPartBill.Obj_Port.GetType
                        ContInfoInfo = Typ.GetProperty(Selarr.FirstOrDefault().Item("OfferField"))
                        PropertyValue = oRow.Item(Selarr.FirstOrDefault().Item(0))
                        ' Loading and delivery ports each get a number from GetportNo plus the
                        ' trimmed text as the name. The standby stores the text as Origin or Dest.
                        If Selarr.FirstOrDefault().Item("OfferField").ToString = "LoadingPortNo" Then
                            Obj_ExStandBy.Origin = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_Port.LoadingPortNo = GetportNo(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_Port.LoadingPortName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        ElseIf Selarr.FirstOrDefault().Item("OfferField").ToString = "DeliveryPortNo" Then
                            Obj_ExStandBy.Dest = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_Port.DeliveryPortNo = GetportNo(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                            Obj_CBPartBill.Obj_Port.DeliveryPortName = G_objService.SB_MyTrim(oRow.Item(Selarr.FirstOrDefault().Item(0)))
                        Else
                            ' Other port properties use the same type-based conversion as the
                            ' house-bill fallback.
                            If ContInfoInfo.PropertyType.Name = "Decimal" Or ContInfoInfo.PropertyType.Name = "Integer" Or ContInfoInfo.PropertyType.Name = "Int32" Then '将获取的数据转换
                                ContInfoInfo.SetValue(Obj_CBPartBill.Obj_Port, Convert.ChangeType(G_objService.SB_MyVal(oRow.Item(Selarr.FirstOrDefault().Item(0))), ContInfoInfo.PropertyType), Nothing)
                            ElseIf ContInfoInfo.PropertyType.Name = "Date" Or ContInfoInfo.PropertyType.Name = "DateTime" Then
                                ContInfoInfo.SetValue(Obj_CBPartBill.Obj_Port, Convert.ChangeType(GetDateTime(oRow.Item(Selarr.FirstOrDefault().Item(0))), ContInfoInfo.PropertyType), Nothing)
                            Else
                                ContInfoInfo.SetValue(Obj_CBPartBill.Obj_Port, Convert.ChangeType(oRow.Item(Selarr.FirstOrDefault().Item(0)), ContInfoInfo.PropertyType), Nothing)
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' The error is logged and returned with the 转换失败 prefix. bIsNewFlag is left as the
            ' caller passed it.
            G_objService.Sys_WriteDebug("Err转换失败", ex.Message)
            strErrMsg = "转换失败" + ex.Message
            Return False
        End Try
        ' Only the value N in the standby's CNRemarks2 sends the row to the standby-only branch at
        ' the end. Every other value builds a house bill.
        If Not (Obj_ExStandBy.CNRemarks2 = "N") Then
            ' Fixed header values are set here: PreFlag 1, ImExType and AirSeaType 6, and session
            ' 066. The same 6 and 6 pair filters every lookup below, so changing one side alone
            ' would stop bills saved here from being found by later imports.
            Obj_CBPartBill.Obj_HBill.PreFlag = 1
            Obj_CBPartBill.Obj_HBill.ImExType = 6
            Obj_CBPartBill.Obj_HBill.AirSeaType = 6
            Obj_CBPartBill.Obj_HBill.OPSessionNo = "066"
            ' MakingPersonNo, HOPNo and MatchPersonNo all take LG_GetParaStr(101), and the making
            ' and match dates take Now.
            Obj_CBPartBill.Obj_HBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            Obj_CBPartBill.Obj_HBill.MakingDate = Now
            Obj_CBPartBill.Obj_HBill.HOPNo = G_objService.LG_GetParaStr(101)
            ' The importing customer strOBJNo goes into the customer part, separate from the
            ' Obj_HBill.CustomerNo read from the sheet.
            Obj_CBPartBill.Obj_Customer.CustomerNo = strOBJNo
            ' Chargeable quantity is the larger of volume and weight/1000. Example: PreVol 2.5 and
            ' PreWT 3000 give 3000/1000 = 3 > 2.5, so
            ' WMCount = 3; PreVol 4 with the same weight gives WMCount = 4.
            Obj_CBPartBill.Obj_HBill.WMCount = IIf(Obj_CBPartBill.Obj_HBill.PreVol >= Obj_CBPartBill.Obj_HBill.PreWT / 1000, Obj_CBPartBill.Obj_HBill.PreVol, Obj_CBPartBill.Obj_HBill.PreWT / 1000)
            Obj_CBPartBill.Obj_HBill.MatchFlag = 1
            Obj_CBPartBill.Obj_HBill.MatchDate = Now
            Obj_CBPartBill.Obj_HBill.MatchPersonNo = G_objService.LG_GetParaStr(101)
            ' Any non-zero Mode forces FCLFlag to 1, which also covers a Mode set through
            ' SubGetConst rather than through the FCLFlag column. With Mode 0, the mapped FCLFlag
            ' is kept.
            If Obj_CBPartBill.Obj_HBill.Mode <> 0 Then
                Obj_CBPartBill.Obj_HBill.FCLFlag = 1
            End If
            ' An existing master order bill is reused only when exactly one row not marked
            ' DeleteFlag 1 has this MBLCode; zero or several matches leave strOrderBillID at -1.
            ' An empty MBLCode is still queried. Single quotes are doubled so the code stays
            ' inside the SQL string literal.
            strsql = " select OrderBillID from SvcHBill where  MBLCode='" & Replace(Obj_CBPartBill.Obj_HBill.MBLCode, "'", "''") & "'And AirSeaType =6 and ImExType =6 And DeleteFlag<>1"
            Dim tbOrderBill As DataTable = New DataTable
            tbOrderBill = G_objService.DB_ExecSelectSQLTable(strsql, False)
            If tbOrderBill.Rows.Count = 1 Then
                Row1 = tbOrderBill.Rows(0)
                strOrderBillID = Row1.Item("OrderBillID")
            End If
            ' The BLCode query runs only when BLCode is not empty. Otherwise tbBill stays a new
            ' empty table, so the check below sees zero rows.
            strsql = " select HBillID from SvcHBill where BLCode='" & Replace(Obj_CBPartBill.Obj_HBill.BLCode, "'", "''") & "' And AirSeaType =6 and ImExType =6 And DeleteFlag<>1"
            tbBill = New DataTable
            If Not (Obj_CBPartBill.Obj_HBill.BLCode = "") Then tbBill = G_objService.DB_ExecSelectSQLTable(strsql, False)

            ' A matching live house bill means the row was imported before. It is loaded and the
            ' function returns True without saving, writing fees or touching bIsNewFlag. If the
            ' load fails, the CusBLCode check follows.
            If tbBill.Rows.Count > 0 Then
                Row = tbBill.Rows(0)
                If Obj_CBPartBill.LoadFromDB(Row.Item("HBillID")) Then
                    Return True
                End If
            End If

            ' CusBLCode is a second duplicate check with the same outcome. When it runs it
            ' replaces tbBill, so the master decision below sees only this last lookup.
            If Not (Obj_CBPartBill.Obj_HBill.CusBLCode = "") Then
                strsql = " select HBillID from SvcHBill where CusBLCode='" & Replace(Obj_CBPartBill.Obj_HBill.CusBLCode, "'", "''") & "' And AirSeaType =6 and ImExType =6 And DeleteFlag<>1"
                tbBill = G_objService.DB_ExecSelectSQLTable(strsql, False)

                If tbBill.Rows.Count > 0 Then
                    Row = tbBill.Rows(0)
                    If Obj_CBPartBill.LoadFromDB(Row.Item("HBillID")) Then
                        Return True
                    End If
                End If
            End If
            ''新增主单
            If strOrderBillID > 0 Then
            ElseIf tbBill.Rows.Count = 0 Then
                ' A new master is created only when no single MBLCode match was found and the last
                ' house-bill lookup returned no rows. It is marked Modify, given the same 6 and 6
                ' types and department UTC, and its new OrderBillID is then used by the house
                ' bill.
                Obj_CBWholeBill.SetService(G_objService)
                Obj_CBWholeBill.ObjStatus = SysConst.SysObjStatusConstants.Modify
                Obj_CBWholeBill.Obj_OrderBill.AirSeaType = 6
                Obj_CBWholeBill.Obj_OrderBill.ImExType = 6
                Obj_CBWholeBill.Obj_OrderBill.DepartmentNo = "UTC"
                Obj_CBWholeBill.Obj_OrderBill.OrderBillNote = "HLD导入"
                If Obj_CBWholeBill.SaveToDB Then
                    strOrderBillID = Obj_CBWholeBill.Obj_OrderBill.OrderBillID
                Else
                    ' A failed master save is reported with bIsNewFlag set, and no house bill is
                    ' saved.
                    bIsNewFlag = True
                    strErrMsg = "新增主单数据失败"
                    Return False
                End If
            End If
            '验证完毕，保存单据
            Obj_CBPartBill.Obj_HBill.OrderBillID = strOrderBillID
            ' The house bill gets the same department UTC as a master created above.
            Obj_CBPartBill.Obj_HBill.DepartmentNo = "UTC"

            ' After the house bill saves, MakeHDFeeAcc is called three times with 1, 2 and 3 as
            ' its second argument. The first gets a fixed 50 and the other two get ChgFeeAmount;
            ' with CNRemarks1 = 120 the amounts are 50, 120 and 120. Any value these calls return
            ' is discarded, so the result depends only on SaveToDB.
            If Obj_CBPartBill.SaveToDB Then
                Call MakeHDFeeAcc(Obj_CBPartBill.Obj_HBill.HBillID, 1, 50, strOBJNo)
                Call MakeHDFeeAcc(Obj_CBPartBill.Obj_HBill.HBillID, 2, Obj_CBPartBill.Obj_HBill.ChgFeeAmount, strOBJNo)
                Call MakeHDFeeAcc(Obj_CBPartBill.Obj_HBill.HBillID, 3, Obj_CBPartBill.Obj_HBill.ChgFeeAmount, strOBJNo)
                bIsNewFlag = True
                Return True
            Else
                bIsNewFlag = True
                strErrMsg = "新增数据失败"
                Return False
            End If
        Else
            ' On the standby-only path, the values collected in the loop are saved with the
            ' importing customer, the current time and the LG_GetParaStr(101) user. No house bill,
            ' master or fee line is written.
            Obj_ExStandBy.CustomerNo = strOBJNo
            Obj_ExStandBy.Makingdate = Now
            Obj_ExStandBy.MakingPerson = G_objService.LG_GetParaStr(101)
            If Obj_ExStandBy.SaveToDB Then
                bIsNewFlag = True
                Return True
            Else
                bIsNewFlag = True
                strErrMsg = "新增数据失败"
                Return False
            End If
        End If
    End Function
End Class
