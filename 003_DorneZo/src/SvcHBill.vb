Imports CalvoBex.SysConst
Imports System.Data.SqlClient
Imports CalvoBex
Imports CalvoBex.SysBaseFunction
Imports System.Web.HttpUtility
Imports DorneZo.SvcHBillAirFee
Imports Newtonsoft.Json.Linq
Imports Newtonsoft

Partial Public Class SvcHBill
	Inherits LanleTec.SvcHBill
	''' <summary>
	''' Last failure reason from the operations in this class; when the inherited LoadFromDB or
	''' SaveToDB fails, the text is copied from MyBase.ErrorMessage.
	''' </summary>
	Private strErrorMsg As String
	Dim pdkp As Integer = 0
	Dim lhbillids As Integer = -1

	''' <summary>
	''' Callers should read this after any False result, because the messages written by this class
	''' are stored here and not in the base class.
	''' </summary>
	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property

	''' <summary>
	''' Attaches job lKey to master bill lOBLID when lType is 1, otherwise detaches it. Detaching is
	''' allowed only while StatusHBillType is 0. The job, the master and the job's port record must
	''' all load first. Attaching then requires that the job is not already linked, that the jobs in
	''' strHBLIDs share a single port combination, and that the master's ports match the job's.
	''' After the job is saved, shipper data is copied to the master, totals are recomputed, and
	''' container bills are relinked.
	''' </summary>
	Public Function AddHBLToMBL(ByVal lKey As Integer, ByVal lOBLID As Integer, ByVal lType As Integer, ByVal strHBLIDs As String) As Boolean
		Dim objMyCBWholeBill As New SvcCBWholeBill
		Dim objMyCBPartBill As SvcCBPartBill
		Dim objMyOrderPort As New SvcOrderPort

		objMyCBPartBill = New SvcCBPartBill
		objMyCBPartBill.SetService(Me.G_objService)
		objMyOrderPort.SetService(Me.G_objService)
		objMyCBWholeBill.SetService(Me.G_objService)

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = "JOB单信息加载出错!"
			AddHBLToMBL = False
			Exit Function
		Else

			If objMyCBWholeBill.LoadFromDB(lOBLID) = False Then
				Me.strErrorMsg = "主单信息加载出错!"
				AddHBLToMBL = False
				Exit Function
			Else

				If objMyOrderPort.LoadFromDB(Me.OrderPortID) = False Then
					Me.strErrorMsg = "港口信息加载出错!"
					AddHBLToMBL = False
					Exit Function
				Else

					Dim strFindQty As String
					Dim ltmpDBQty As DataTable

					Dim strOldFPort As String
					Dim strOldDPort As String
					Dim strOldMPort As String
					Dim strOldAgent As String

					' The master's ports and agent are read before anything is modified, so the
					' comparisons below use the master's stored values.
					strOldFPort = objMyCBWholeBill.Obj_Port.LoadingPortNo
					strOldDPort = objMyCBWholeBill.Obj_Port.DeliveryPortNo
					strOldMPort = objMyCBWholeBill.Obj_Port.MiddlePortNo
					strOldAgent = objMyCBWholeBill.Obj_OrderBill.AgentNo

					If lType = 1 Then
						' A positive OrderBillID means the job is already attached to a master
						' bill, so a second attach is refused.
						If Me.OrderBillID > 0 Then
							Me.strErrorMsg = "已添加主单!"
							AddHBLToMBL = False
							Exit Function
						End If
						' The ID list is rebuilt keeping only entries that parse as Long, so for
						' example "12,abc,7" becomes "12,7" before it is placed in the IN clause.
						Dim strSafeIDs As String = ""
						If Not strHBLIDs Is Nothing Then
							For Each strID As String In strHBLIDs.Split(","c)
								Dim lID As Long
								If Long.TryParse(strID, lID) Then
									If strSafeIDs <> "" Then strSafeIDs = strSafeIDs & ","
									strSafeIDs = strSafeIDs & lID.ToString()
								End If
							Next
						End If
						strFindQty = "select LoadingPortNo,DeliveryPortNo,MiddlePortNo from SvcHBill ,SvcOrderPort "
						strFindQty = strFindQty & " where SvcHBill.OrderPortID = SvcOrderPort.OrderPortID"
						strFindQty = strFindQty & " and SvcHBill.HBillID in (" & strSafeIDs & ")"
						strFindQty = strFindQty & " group by LoadingPortNo,DeliveryPortNo,MiddlePortNo"
						ltmpDBQty = G_objService.DB_ExecSelectSQLTable(strFindQty)
						If Not ltmpDBQty Is Nothing Then
							' The query groups by the port triple, so it returns one row per
							' distinct combination; two or more rows means the listed jobs
							' disagree, while zero or one row passes.
							If ltmpDBQty.Rows.Count > 1 Then
								Me.strErrorMsg = "JOB单港口信息不一致!"
								AddHBLToMBL = False
								Exit Function
							End If
						End If

						If Not (strOldFPort = objMyOrderPort.LoadingPortNo) Then
							Me.strErrorMsg = "始发港不一致！"
							AddHBLToMBL = False
							Exit Function
						End If

						If Not (strOldDPort = objMyOrderPort.DeliveryPortNo) Then
							Me.strErrorMsg = "目的港不一致！"
							AddHBLToMBL = False
							Exit Function
						End If

						' The middle port is compared only when the master has one; an empty
						' master middle port accepts whatever the job has.
						If Not (strOldMPort = "") Then
							If Not (strOldMPort = objMyOrderPort.MiddlePortNo) Then
								Me.strErrorMsg = "中转港不一致！"
								AddHBLToMBL = False
								Exit Function
							End If
						End If

						Me.OrderBillID = lOBLID
						' When AirSeaType is 0 and the master has a vessel number, the name
						' becomes the vessleNameC from MTVessle, two spaces, then the master's
						' vessel name, and stays unchanged if no MTVessle row matches. When
						' AirSeaType is 1 the master's name is copied as is. Any other value
						' leaves it untouched.
						If Me.AirSeaType = 0 Then
							If Not (objMyCBWholeBill.Obj_OrderBill.VessleNo = "") Then
								Dim strVName As String = "select vessleNameC from MTVessle where vessleNo='" & Replace(objMyCBWholeBill.Obj_OrderBill.VessleNo, "'", "''") & "' "
								Dim ltmpVName As DataTable = G_objService.DB_ExecSelectSQLTable(strVName)
								If Not ltmpVName Is Nothing Then
									If ltmpVName.Rows.Count > 0 Then
										Me.VessleName = ltmpVName.Rows(0)("vessleNameC").ToString() & "  " & objMyCBWholeBill.Obj_OrderBill.VessleName
									End If
								End If
							End If
						ElseIf Me.AirSeaType = 1 Then
							Me.VessleName = objMyCBWholeBill.Obj_OrderBill.VessleName
						End If

					ElseIf Me.StatusHBillType = 0 Then
						Me.OrderBillID = -1
					Else
						Me.strErrorMsg = "请退回到接单状态！"
						AddHBLToMBL = False
						Exit Function
					End If

					' The job is saved before the rollup because ChkTotalQuantity selects jobs by
					' SvcHBill.OrderBillID = lOBLID, so the new link, or the removal of it, must
					' already be in the table.
					If Me.SaveToDB = True Then

						' Shipper, consignee, notifier, mark, cargo and ETD/ETA are copied from
						' the part bill loaded for lKey onto the master. For AirSeaType 1 with
						' ImExType 0 this happens only when WholePartType is 0; for every other
						' combination it always happens. The master's SaveToDB result is not
						' checked.
						If objMyCBPartBill.LoadFromDB(lKey) = True Then
							If objMyCBWholeBill.Obj_OrderBill.AirSeaType = 1 And objMyCBWholeBill.Obj_OrderBill.ImExType = 0 Then
								If objMyCBWholeBill.Obj_OrderBill.WholePartType = 0 Then
									objMyCBWholeBill.Obj_Shipper.ShipperNo = objMyCBPartBill.Obj_Shipper.ShipperNo
									objMyCBWholeBill.Obj_Shipper.ConsigneeNo = objMyCBPartBill.Obj_Shipper.ConsigneeNo
									objMyCBWholeBill.Obj_Shipper.Shipper = objMyCBPartBill.Obj_Shipper.Shipper
									objMyCBWholeBill.Obj_Shipper.Consignee = objMyCBPartBill.Obj_Shipper.Consignee
									objMyCBWholeBill.Obj_Shipper.NotifierNo = objMyCBPartBill.Obj_Shipper.NotifierNo
									objMyCBWholeBill.Obj_Shipper.Notifier = objMyCBPartBill.Obj_Shipper.Notifier
									objMyCBWholeBill.Obj_Shipper.Mark = objMyCBPartBill.Obj_Shipper.Mark
									objMyCBWholeBill.Obj_Shipper.CargoName = objMyCBPartBill.Obj_Shipper.CargoName
									objMyCBWholeBill.Obj_OrderBill.ShippingDate = objMyCBPartBill.Obj_HBill.ETDDate
									objMyCBWholeBill.Obj_OrderBill.ArriveDate = objMyCBPartBill.Obj_HBill.ETADate
									objMyCBWholeBill.SaveToDB()
								End If
							Else
								objMyCBWholeBill.Obj_Shipper.ShipperNo = objMyCBPartBill.Obj_Shipper.ShipperNo
								objMyCBWholeBill.Obj_Shipper.ConsigneeNo = objMyCBPartBill.Obj_Shipper.ConsigneeNo
								objMyCBWholeBill.Obj_Shipper.Shipper = objMyCBPartBill.Obj_Shipper.Shipper
								objMyCBWholeBill.Obj_Shipper.Consignee = objMyCBPartBill.Obj_Shipper.Consignee
								objMyCBWholeBill.Obj_Shipper.NotifierNo = objMyCBPartBill.Obj_Shipper.NotifierNo
								objMyCBWholeBill.Obj_Shipper.Notifier = objMyCBPartBill.Obj_Shipper.Notifier
								objMyCBWholeBill.Obj_Shipper.Mark = objMyCBPartBill.Obj_Shipper.Mark
								objMyCBWholeBill.Obj_Shipper.CargoName = objMyCBPartBill.Obj_Shipper.CargoName
								objMyCBWholeBill.Obj_OrderBill.ShippingDate = objMyCBPartBill.Obj_HBill.ETDDate
								objMyCBWholeBill.Obj_OrderBill.ArriveDate = objMyCBPartBill.Obj_HBill.ETADate
								objMyCBWholeBill.SaveToDB()
							End If
						End If
						' If the rollup fails it has already set strErrorMsg, so the function just
						' returns False.
						If Me.ChkTotalQuantity(lKey, lOBLID) = False Then
							Return False
						End If

						' The container bills receive lOBLID on attach and -1 on detach; the third
						' argument passed to the stored procedure is lOBLID in both cases.
						If lType = 1 Then
							If Me.ChkConBill(lKey, lOBLID, lOBLID) = False Then
								Return False
							End If
						Else
							If Me.ChkConBill(lKey, -1, lOBLID) = False Then
								Return False
							End If
						End If

					Else
						Me.strErrorMsg = MyBase.ErrorMessage
						AddHBLToMBL = False
						Exit Function
					End If
					AddHBLToMBL = True
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Points every SvcConBill row of job lKey at lOBLID and then runs App_FMSOBLSea with lOldOBLID
	''' and lKey. Neither call's outcome is examined, so this always returns True.
	''' </summary>
	Public Function ChkConBill(ByVal lKey As Integer, ByVal lOBLID As Integer,ByVal lOldOBLID As Integer) As Boolean
		Dim updateConSQL As String = "update SvcConBill set OrderBillID =" & lOBLID & "where HBillID =" & lKey
        G_objService.DB_ExecUpdateSQL(updateConSQL)
		G_objService.DB_ExecSelectSQL("exec [dbo].[App_FMSOBLSea] " & lOldOBLID & "," & lKey)
		Return True
	End Function


    ''' <summary>
    ''' Recomputes the master bill's totals as sums over every job currently linked to lOBLID. It
    ''' covers the planned (Pre*) values, the job's quantity record, and its sub-quantity record.
    ''' Because both joins are inner joins, a job is counted only if both of its quantity rows
    ''' exist. For example, two linked jobs with QuantityCount 3 and 5 give the master a
    ''' QuantityCount of 8.
    ''' </summary>
    Public Function ChkTotalQuantity(ByVal lKey As Integer, ByVal lOBLID As Integer) As Boolean

        Dim strSQLQty As String
        Dim tblDBQty As DataTable
        Dim curPreQty As Decimal = 0
        Dim curPreWT As Decimal = 0
        Dim curPreVol As Decimal = 0
        Dim curPreFeeWT As Decimal = 0

        Dim lQty As Integer = 0
        Dim curWT As Decimal = 0
        Dim curVol As Decimal = 0
        Dim curFeeWT As Decimal = 0
        Dim lQtySub As Integer = 0
        Dim curWTSub As Decimal = 0
        Dim curVolSub As Decimal = 0

		Dim objMyCBWholeBill As SvcCBWholeBill

        strSQLQty = "select  SUM(isnull(PreQty,0)) as PreQty,SUM(isnull(PreWT,0)) as PreWT,SUM(isnull(PreVol,0)) as PreVol,SUM(isnull(PreFeeWeightCount,0)) as PreFW"
        strSQLQty = strSQLQty & ",SUM(isnull(SvcOrderQuantity.QuantityCount,0)) as QTY,SUM(isnull(SvcOrderQuantity.WeightCount,0)) as WT,SUM(isnull(SvcOrderQuantity.VolumnCount,0)) as Vol,SUM(isnull(SvcOrderQuantity.FeeWeightCount,0)) as FW"
        strSQLQty = strSQLQty & ",SUM(isnull(SubQty.QuantityCount,0)) as SubQty,SUM(isnull(SubQty.WeightCount,0)) as SubWT,SUM(isnull(SubQty.VolumnCount ,0)) as SubVol"
        strSQLQty = strSQLQty & " from SvcHBill"
        strSQLQty = strSQLQty & " inner join   SvcOrderQuantity on SvcHBill.OrderQuantityID =SvcOrderQuantity.OrderQuantityID and SvcHBill.OrderBillID=" & lOBLID
        strSQLQty = strSQLQty & " inner join  SvcOrderQuantity as SubQty  on SvcHBill.OrderSubQtyID =SubQty.OrderQuantityID"
        tblDBQty = G_objService.DB_ExecSelectSQLTable(strSQLQty)
        If Not tblDBQty Is Nothing Then
            If tblDBQty.Rows.Count > 0 Then
                curPreQty = G_objService.SB_MyVal(tblDBQty.Rows(0)("PreQty"))
                curPreWT = G_objService.SB_MyVal(tblDBQty.Rows(0)("PreWT"))
                curPreVol = G_objService.SB_MyVal(tblDBQty.Rows(0)("PreVol"))
                curPreFeeWT = G_objService.SB_MyVal(tblDBQty.Rows(0)("PreFW"))
                lQty = G_objService.SB_MyVal(tblDBQty.Rows(0)("QTY"))
                curWT = G_objService.SB_MyVal(tblDBQty.Rows(0)("WT"))
                curVol = G_objService.SB_MyVal(tblDBQty.Rows(0)("Vol"))
                curFeeWT = G_objService.SB_MyVal(tblDBQty.Rows(0)("FW"))
                lQtySub = G_objService.SB_MyVal(tblDBQty.Rows(0)("SubQty"))
                curWTSub = G_objService.SB_MyVal(tblDBQty.Rows(0)("SubWT"))
                curVolSub = G_objService.SB_MyVal(tblDBQty.Rows(0)("SubVol"))
            End If
        End If


        ' The master is loaded after the sums are taken and marked as modified so that SaveToDB
        ' updates the existing row.
        objMyCBWholeBill = New SvcCBWholeBill
        objMyCBWholeBill.SetService(Me.G_objService)
        If objMyCBWholeBill.LoadFromDB(lOBLID) = False Then
            Me.strErrorMsg = objMyCBWholeBill.ErrorMessage
            Return False
        End If

        objMyCBWholeBill.ObjStatus = SysObjStatusConstants.ObjStatusModify

        ' Planned values are overwritten only when the master's PreFlag is 0; otherwise the master
        ' keeps its own planned figures, while the actual quantities below are always replaced.
        If objMyCBWholeBill.Obj_OrderBill.PreFlag = 0 Then
            objMyCBWholeBill.Obj_OrderBill.PreQty = curPreQty
            objMyCBWholeBill.Obj_OrderBill.PreWT = curPreWT
            objMyCBWholeBill.Obj_OrderBill.PreVol = curPreVol
            objMyCBWholeBill.Obj_OrderBill.PreFeeWeightCount= curPreFeeWT
        End If

		objMyCBWholeBill.Obj_Quantity.QuantityCount = lQty
		objMyCBWholeBill.Obj_Quantity.WeightCount = curWT
		objMyCBWholeBill.Obj_Quantity.VolumnCount = curVol
        objMyCBWholeBill.Obj_Quantity.FeeWeightCount = curFeeWT

		' The sub-quantity gets count, weight and volume only; no fee weight is summed for it.
		objMyCBWholeBill.Obj_SubQty.QuantityCount = lQtySub
		objMyCBWholeBill.Obj_SubQty.WeightCount = curWTSub
		objMyCBWholeBill.Obj_SubQty.VolumnCount = curVolSub

		If objMyCBWholeBill.SaveToDB = False Then
			Me.strErrorMsg = objMyCBWholeBill.ErrorMessage
			Return False
		End If

		Return True
	End Function

	''' <summary>
	''' Marks the job's sheet as drawn on the given date. Only the first call succeeds, because a
	''' set ChFlag is refused. When AirSeaType is 1, IOType must be nonzero before drawing is
	''' allowed.
	''' </summary>
	Public Function OpDrawSheet(ByVal lKey As Integer, ByVal dates As Date) As Boolean
		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If
		If Me.AirSeaType = 1 Then
			If Me.IOType = 0 Then
				Me.strErrorMsg = "未抵港确认！"
				Return False
			End If
		End If

		If Me.ChFlag = 0 Then
			Me.ChFlag = 1
			Me.ChDate = dates
			' The operator recorded here, and in every other step of this class, is the value of
			' LG_GetParaStr(101).
			Me.ChPerNo = Me.G_objService.LG_GetParaStr(101)
		Else
			Me.strErrorMsg = "已抽单！"
			Return False
		End If

		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else

            ReFashHBLStatus(G_objService, lKey)

			HBillLog(G_objService, lKey, "抽单操作！")
			Return True
		End If
	End Function

	''' <summary>
	''' Same as the dated overload, but it stamps Now() and skips the AirSeaType/IOType check.
	''' </summary>
	Public Function OpDrawSheet(ByVal lKey As Integer) As Boolean

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If

		If Me.ChFlag = 0 Then
			Me.ChFlag = 1
			Me.ChDate = Now()
			Me.ChPerNo = Me.G_objService.LG_GetParaStr(101)
		Else
			Me.strErrorMsg = "已抽单！"
			Return False
		End If

		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else

            ReFashHBLStatus(G_objService, lKey)

			HBillLog(G_objService, lKey, "抽单操作！")
			Return True
		End If
	End Function

	''' <summary>
	''' Releases the job through customs. It sets CustomRelFlag, the date and the operator on the
	''' job, and sets CustomResultType 2 on the job's customs record. Users whose group is 38 are
	''' refused with a read-only message.
	''' </summary>
	Public Function DoOPResultCustom(ByVal lKey As Integer) As Boolean
		Dim objOPCustom As New LanleTec.SvcOrderCustom
		objOPCustom.SetService(Me.G_objService)
		Dim tblDB As ADODB.Recordset
		Dim strSQL As String

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If

		strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
		tblDB = G_objService.DB_ExecSelectSQL(strSQL)
		If (tblDB.EOF = False) Then
			If G_objService.SB_MyVal(tblDB.Fields("UserGroupNo").Value) = 38 Then
				Me.strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
				Return False
			End If
		End If

		' A failed load of the customs record does not stop the release; the record is still
		' changed and saved below.
		If objOPCustom.LoadFromDB(Me.OrderCustomID) = False Then
		End If

		' Gate rules: when ImExType is 1 and AirSeaType is 0, the job needs ChFlag 1 and IOType 1.
		' When ImExType is 1 with any other AirSeaType, it needs ChFlag 1. For any other ImExType
		' it needs PlanFlag 1. In every branch an existing CustomRelFlag of 1 is refused; for
		' example, ImExType 0 with PlanFlag 1 and CustomRelFlag 0 gets released.
		If Me.ImExType = 1 Then
			'空运海运判断
			If Me.AirSeaType = 0 Then
				If Me.ChFlag = 1 And Me.IOType = 1 Then
					If Me.CustomRelFlag = 0 Then
						objOPCustom.CustomResultType = 2
						Me.CustomRelFlag = 1
						Me.CustomRelDate = Now()
						Me.CustomRelPerNo = Me.G_objService.LG_GetParaStr(101)
					Else
						Me.strErrorMsg = "已放行！"
						Return False
					End If
				Else
					Me.strErrorMsg = "未抽单或者未抵港！"
					Return False
				End If
			Else
				If Me.ChFlag = 1 Then
					If Me.CustomRelFlag = 0 Then
						objOPCustom.CustomResultType = 2
						Me.CustomRelFlag = 1
						Me.CustomRelDate = Now()
						Me.CustomRelPerNo = Me.G_objService.LG_GetParaStr(101)
					Else
						Me.strErrorMsg = "已放行！"
						Return False
					End If
				Else
					Me.strErrorMsg = "未抽单！"
					Return False
				End If
			End If
		Else
			If Me.PlanFlag = 1 Then
				If Me.CustomRelFlag = 0 Then
					objOPCustom.CustomResultType = 2
					Me.CustomRelFlag = 1
					Me.CustomRelDate = Now()
					Me.CustomRelPerNo = Me.G_objService.LG_GetParaStr(101)
				Else
					Me.strErrorMsg = "已放行！"
					Return False
				End If
			Else
				Me.strErrorMsg = "未配舱确认！"
				Return False
			End If

		End If

		' The job is saved, refreshed and logged before the customs record is saved, so if that
		' last save fails the job stays released while the method returns False.
		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else
            ReFashHBLStatus(G_objService, lKey)


			HBillLog(G_objService, lKey, "放行操作！")
			If objOPCustom.SaveToDB = False Then
				Me.strErrorMsg = objOPCustom.ErrorMessage
				Return False
			Else
				Return True
			End If
		End If
	End Function

	''' <summary>
	''' Settles the job. It applies the same group-38 refusal, requires CustomRelFlag 1, and refuses
	''' an OverFlag that is already set.
	''' </summary>
	Public Function DoOver(ByVal lKey As Integer) As Boolean
		Dim tblDB As ADODB.Recordset
		Dim strSQL As String

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If

		strSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
		tblDB = G_objService.DB_ExecSelectSQL(strSQL)
		If (tblDB.EOF = False) Then
			If G_objService.SB_MyVal(tblDB.Fields("UserGroupNo").Value) = 38 Then
				Me.strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
				Return False
			End If
		End If

		If Me.CustomRelFlag = 1 Then

			If Me.OverFlag = 0 Then
				Me.OverFlag = 1
				Me.OverDate = Now()
				Me.OverPerNo = Me.G_objService.LG_GetParaStr(101)
			Else
				Me.strErrorMsg = "已结算！"
				Return False
			End If

		Else
			Me.strErrorMsg = "未放行！"
			Return False
		End If

		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else

            ReFashHBLStatus(G_objService, lKey)

			HBillLog(G_objService, lKey, "结算操作！")
			Return True
		End If
	End Function

	''' <summary>
	''' Marks the job finished. It requires at least one SvcAccount row for this job with
	''' CreditDebitType 0, and only the first call succeeds. No user-group check is made here.
	''' </summary>
	Public Function DoFinish(ByVal lKey As Integer) As Boolean
		Dim tblDB As ADODB.Recordset
		Dim strSQL As String

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If

		strSQL = "select AccountID from SvcAccount where SvcAccount.CreditDebitType=0  and HBillID=" & lKey
		tblDB = G_objService.DB_ExecSelectSQL(strSQL)
		If tblDB.EOF = True Then
			Me.strErrorMsg = "未存在应付费用,无法完成！"
			Return False
		End If

		If Me.FinFlag = 0 Then
			Me.FinFlag = 1
			Me.FinDate = Now()
			Me.FinPerNo = Me.G_objService.LG_GetParaStr(101)
		Else
			Me.strErrorMsg = "已完成！"
			Return False
		End If

		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else

            ReFashHBLStatus(G_objService, lKey)

			HBillLog(G_objService, lKey, "业务完成！")
			Return True
		End If
	End Function

	''' <summary>
	''' Soft-deletes job lKey. Fees, truck bills, container bills and warehouse pre-items must be
	''' removed first, and these checks run before the job is loaded. The order bill is deleted only
	''' when no other live job uses it. This path does not refresh the status or write a log.
	''' </summary>
	Public Function DoCancel(ByVal lKey As Integer) As Boolean

		Dim tblDB As DataTable
		Dim strSQL As String

		strSQL = "select HBillID from SvcOrderFee where HBillID =" & lKey
		tblDB = Me.G_objService.DB_ExecSelectSQLTable(strSQL)

		If Not tblDB Is Nothing Then
			If tblDB.Rows.Count > 0 Then
				Me.strErrorMsg = "请先移除JOB单下的费用！"
				Return False
			End If
		End If

		strSQL = "select TruckBillID from SvcTruckBill where SvcTruckBill.HBillID=" & lKey
		tblDB = Me.G_objService.DB_ExecSelectSQLTable(strSQL)

		If Not tblDB Is Nothing Then
			If tblDB.Rows.Count > 0 Then
				Me.strErrorMsg = "请先移除JOB单下的运输单！"
				Return False
			End If
		End If

		strSQL = "select ConBillID from SvcConBill where SvcConBill.HBillID=" & lKey
		tblDB = Me.G_objService.DB_ExecSelectSQLTable(strSQL)

		If Not tblDB Is Nothing Then
			If tblDB.Rows.Count > 0 Then
				Me.strErrorMsg = "请先移除JOB单下的装箱单！"
				Return False
			End If
		End If

		' The pre-item check joins through the job's OrderBillID, so any WMSInPreItem on that
		' order bill blocks the cancel.
		strSQL = "select InPreItemID from SvcHBill inner join WMSInPreItem on SvcHBill.OrderBillID=WMSInPreItem.OrderBillID where SvcHBill.HBillID=" & lKey
		tblDB = Me.G_objService.DB_ExecSelectSQLTable(strSQL)

		If Not tblDB Is Nothing Then
			If tblDB.Rows.Count > 0 Then
				Me.strErrorMsg = "请先移除JOB单下的物料！"
				Return False
			End If
		End If

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If

		Dim objSvcOrderBill As New SvcOrderBill

		objSvcOrderBill.SetService(Me.G_objService)

		' The order bill is deleted only when no other live job is linked to it. If no bill with
		' this OrderBillID can be loaded, the delete is skipped and the cancel continues.
		Dim rsOther As ADODB.Recordset = Fennoza.AWWMSMain.SubParaSQL(Me.G_objService, "select HBillID from SvcHBill where deleteflag<>1 and OrderBillID=? and HBillID<>?", Me.OrderBillID, lKey)
		If rsOther.EOF Then
			If objSvcOrderBill.LoadFromDB(Me.OrderBillID) = True Then
				objSvcOrderBill.Delete(Me.OrderBillID)
			End If
		End If
		' The recordset from SubParaSQL is closed once the shared-use check is done.
		rsOther.Close()

		Me.DeleteFlag = 1
		Me.DeleteDate = Now()
		Me.DeletePersonNo = Me.G_objService.LG_GetParaStr(101)
		' OrderBillID is cleared only after it has been used for the shared-use query and the
		' deletion above.
		Me.OrderBillID = -1

		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Another cancel path. It checks only for fees and the group-38 refusal. If this job is the
	''' last live one on its order bill, that bill is soft-deleted only when its AirSeaType is 3.
	''' The job keeps its OrderBillID.
	''' </summary>
	Public Function DoCancelCopy(ByVal lKey As Integer) As Boolean

		Dim tblTruck As DataTable
		Dim tblDB As DataTable
		Dim strSQL As String

		strSQL = "select HBillID from SvcOrderFee where HBillID =" & lKey
		tblDB = Me.G_objService.DB_ExecSelectSQLTable(strSQL)

		If Not tblDB Is Nothing Then
			If tblDB.Rows.Count > 0 Then
				Me.strErrorMsg = "请先移除JOB单下的费用！"
				Return False
			End If
		End If

		Dim tmpMyRecordset As ADODB.Recordset
		Dim strRSSQL As String

		strRSSQL = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' "
		tmpMyRecordset = G_objService.DB_ExecSelectSQL(strRSSQL)
		If (tmpMyRecordset.EOF = False) Then
			If G_objService.SB_MyVal(tmpMyRecordset.Fields("UserGroupNo").Value) = 38 Then
				Me.strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
				Return False
			End If
		End If

		If Me.LoadFromDB(lKey) = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		End If

		'需要判断是否有JOB单了
		If Me.OrderBillID > 0 Then
			' Because of the HAVING COUNT>0 clause, a row comes back only when other live jobs
			' share the order bill; an empty result means this job is the last one.
			Dim strCnt As String = " select count(hbillID) from svcHBill where deleteflag<>1  and orderbillID=" & Me.OrderBillID & " and HBillID<>" & lKey & " having COUNT(HBillID)>0 "
			tblTruck = G_objService.DB_ExecSelectSQLTable(strCnt)
			If tblTruck.Rows.Count > 0 Then
			Else
				Dim objOrderBill As New SvcOrderBill
				objOrderBill.SetService(Me.G_objService)
				If objOrderBill.LoadFromDB(Me.OrderBillID) = False Then
					Me.strErrorMsg = objOrderBill.ErrorMessage
					Return False
				End If

				If objOrderBill.AirSeaType = 3 Then
					objOrderBill.DeleteFlag = 1
					objOrderBill.DeleteDate = Now()
					objOrderBill.DeletePersonNo = Me.G_objService.LG_GetParaStr(101)
					If objOrderBill.SaveToDB = False Then
						Me.strErrorMsg = objOrderBill.ErrorMessage
						Return False
					End If
				End If
			End If
		End If


		Me.DeleteFlag = 1
		Me.DeleteDate = Now()
		Me.DeletePersonNo = Me.G_objService.LG_GetParaStr(101)

		If Me.SaveToDB = False Then
			Me.strErrorMsg = MyBase.ErrorMessage
			Return False
		Else
			Return True
		End If
	End Function

	''' <summary>
	''' Writes one new SysAccLog entry for the job with the current time, the operator and the given
	''' note. ClearData(False) resets the object before the fields are filled, and the SaveToDB
	''' result is not checked. Being Shared, it takes the service as a parameter, which is why the
	''' status steps pass G_objService.
	''' </summary>
	Public Shared Sub HBillLog(G_objService As CalvoBex.SysServer, lMyHBillID As Integer, strMyLogMsg As String)
		Dim objSysAccLog As New LanleTec.SysAccLog

		objSysAccLog.SetService(G_objService)
		objSysAccLog.ClearData(False)
		objSysAccLog.ObjStatus = SysObjStatusConstants.ObjStatusNew
		objSysAccLog.HBillID = lMyHBillID
		objSysAccLog.OperateDate = Now()
		objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
		objSysAccLog.OperateNote = strMyLogMsg
		objSysAccLog.SaveToDB()

	End Sub

	''' <summary>
	''' Instance version with the same body as HBillLog; it also uses the service passed in rather
	''' than Me.G_objService.
	''' </summary>
	Public Sub HBLLog(G_objService As CalvoBex.SysServer, lMyHBillID As Integer, strMyLogMsg As String)
		Dim objSysAccLog As New LanleTec.SysAccLog

		objSysAccLog.SetService(G_objService)
		objSysAccLog.ClearData(False)
		objSysAccLog.ObjStatus = SysObjStatusConstants.ObjStatusNew
		objSysAccLog.HBillID = lMyHBillID
		objSysAccLog.OperateDate = Now()
		objSysAccLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
		objSysAccLog.OperateNote = strMyLogMsg
		objSysAccLog.SaveToDB()

    End Sub

End Class
