' Manages truck dispatch bills (SvcTruckBill) and their link to vehicle bills (TrkCarBill) and
' container bills (SvcConBill). Truck bills are created with StatusTruckFlag 0 and a TRK code from
' MakeTruckCode. Containers are attached with MakeInCommit and vehicles with TrkCarBillAdd, which
' sets the flag to 1. DeleteTrkCarBill and DeleteTruckBill undo these steps. Vehicle totals are
' kept by adding a truck bill's quantity, weight and volume on assignment and subtracting them on
' release. The methods share the instance fields oTruckBill and oTrkCarBill, so each one calls
' SetService on them before use.
Imports LanleTec
Imports CalvoBex
Imports CalvoBex.SysConst
Public Class SvcTruckBill
    Inherits LanleTec.SvcTruckBill '表SvcTruckBill模型
    ''' <summary>
    ''' Set only on failure paths and not reset by any method here, so after a success it can still
    ''' hold an earlier message.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Shared across methods and reloaded by each one; after a call it still holds whatever that
    ''' call loaded or changed.
    ''' </summary>
    Private oTruckBill As New LanleTec.SvcTruckBill
    Private oTrkCarBill As New LanleTec.TrkCarBill
    Public ReadOnly Property ErrorMessage As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Deletes an unassigned truck bill (flag 0), detaches its containers, then rebuilds the house
    ''' bill's HBLConChar summary from the truck bills left on it.
    ''' </summary>
    Public Function DeleteTruckBill(ByVal lTruckBillID As Integer) As Boolean
        Dim lHbillID As Integer

        Me.oTruckBill.SetService(Me.G_objService)
        If lTruckBillID > 0 Then
            Dim strsql As String
            Dim rsRecordset As ADODB.Recordset
            Dim lOneCount As Integer
            Dim strOneResult As String
            Dim strUpdateSQL As String
            If Me.oTruckBill.LoadFromDB(lTruckBillID) Then '使用派车单ID，加载派车单主模型
                ' The house bill ID is read before Delete, because it is needed afterwards to
                ' rebuild the summary.
                lHbillID = Me.oTruckBill.HBillID
                If Me.oTruckBill.StatusTruckFlag = 0 Then '只有未生成可删除
                    Me.oTruckBill.Delete(lTruckBillID)
                    ' TruckBillID -1 marks a container as unassigned; MakeInCommit attaches only
                    ' containers carrying -1.
                    Me.G_objService.DB_ExecSelectSQL("update SvcConBill set TruckBillID=-1  where SvcConBill.TruckBillID=" & lTruckBillID & "", False)
                    '处理更新柜量

                    strsql = "select SvcTruckBill.CargoAddress,COUNT(SvcConBill.ContainerTypeNo) as lCount from SvcTruckBill inner join SvcConBill on SvcTruckBill.TruckBillID=SvcConBill.TruckBillID"
                    ' Counts, per cargo address, the containers still linked to any truck bill of
                    ' the same house bill; this runs after the delete and detach, so the removed
                    ' bill adds nothing.
                    strsql = strsql & " where  SvcTruckBill.TruckBillID in (select SvcTruckBill.TruckBillID from SvcHBill inner join SvcTruckBill on SvcHBill.HBillID=SvcTruckBill.HBillID  where SvcHBill.HBillID=" & lHbillID & ")"
                    strsql = strsql & " GROUP BY SvcTruckBill.CargoAddress"
                    Dim otb As DataTable
                    otb = Nothing
                    otb = Me.G_objService.DB_ExecSelectSQLTable(strsql, False)

                    ' If no truck bill with containers remains, HBLConChar is cleared.
                    If otb.Rows.Count > 0 Then
                        strOneResult = ""
                        For i = 0 To otb.Rows.Count - 1
                            ' Each group adds "address*count,"; for example, rows (A,2) and (B,1)
                            ' build "A*2,B*1,".
                            strOneResult = strOneResult & Me.G_objService.SB_MyTrim(otb.Rows(i)("CargoAddress").ToString) & "*" & Me.G_objService.SB_MyVal(otb.Rows(i)("lCount")) & ","
                        Next
                        ' Left drops the trailing comma ("A*2,B*1,") becomes "A*2,B*1"), and
                        ' doubled quotes keep the text inside the SQL literal.
                        strUpdateSQL = "update SvcHBill set HBLConChar='" & Replace(Left(strOneResult, strOneResult.Length - 1), "'", "''") & "'" & " where HBillID=" & lHbillID
                        Me.G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)
                    Else
                        Fennoza.AWWMSMain.SubParaSQL(Me.G_objService, "update SvcHBill set HBLConChar='' where HBillID=?", lHbillID)
                    End If
                Else
                    Me.strErrorMsg = "运输申请单不可删除"
                    Return False
                End If
            Else
                Me.strErrorMsg = "未查到数据"
                Return False
            End If
        Else
            Me.strErrorMsg = "ID  错误"
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Assigns a vehicle bill to a truck bill: both IDs must be positive and load, and the truck
    ''' bill must not already have flag 1.
    ''' </summary>
    Public Function TrkCarBillAdd(ByVal lTruckBillID As Integer, ByVal lTrkCarBillID As Integer) As Boolean
        Me.oTruckBill.SetService(Me.G_objService)
        Me.oTrkCarBill.SetService(Me.G_objService)
        If lTruckBillID > 0 And lTrkCarBillID > 0 Then
            If Me.oTruckBill.LoadFromDB(lTruckBillID) Then
                If Me.oTruckBill.StatusTruckFlag = 1 Then
                    Me.strErrorMsg = "派车单已分配车辆"
                    Return False
                End If
                If Me.oTrkCarBill.LoadFromDB(lTrkCarBillID) Then
                    ' A fresh code from MakeTruckCode is written into TruckCode at assignment
                    ' time, in addition to the TruckBillCode given at creation.
                    Me.oTruckBill.TruckCode = Me.MakeTruckCode()
                    Me.oTruckBill.CarBillID = lTrkCarBillID
                    Me.oTruckBill.DisPersonNo = Me.G_objService.LG_GetParaStr(101)
                    Me.oTruckBill.DisDate = Now
                    Me.oTruckBill.StatusTruckFlag = 1
                    Me.oTruckBill.SendBegDate = Me.oTrkCarBill.CarPreDepartDate
                    Me.oTruckBill.SaveToDB()
                    '更新空调车主单
                    Me.oTrkCarBill.CarTotalQty = Me.oTrkCarBill.CarTotalQty + Me.oTruckBill.TrkQtyCount
                    Me.oTrkCarBill.CarTotalWT = Me.oTrkCarBill.CarTotalWT + Me.oTruckBill.TrkWeightCount
                    Me.oTrkCarBill.CarTotalVol = Me.oTrkCarBill.CarTotalVol + Me.oTruckBill.TrkVolumnCount
                    Me.oTrkCarBill.SaveToDB()
                Else
                    Me.strErrorMsg = "TrkCarBillID 错误"
                    Return False
                End If
            Else
                Me.strErrorMsg = "TruckBillID 错误"
                Return False
            End If
        Else
            Me.strErrorMsg = "ID 错误"
            Return False
        End If

        Return True
    End Function
    '删除车时，参数必须是派车单ID

    Public Function DeleteTrkCarBill(ByVal lTruckBillID As Integer)
        ' Releases a truck bill from its vehicle: the truck bill gets CarBillID -1 and flag 0,
        ' then its quantity, weight and volume are taken off the vehicle totals.
        Dim lTrkcarbillID As Integer
        Dim ltotalQty, lTotalWT, lTotalVolumn As Integer
        Me.oTruckBill.SetService(Me.G_objService)
        Me.oTrkCarBill.SetService(Me.G_objService)
        If lTruckBillID > 0 Then
            If Me.oTruckBill.LoadFromDB(lTruckBillID) Then
                lTrkcarbillID = Me.oTruckBill.CarBillID
                ' Totals and the vehicle ID are copied before the reset, because the vehicle
                ' update below needs them.
                ltotalQty = Me.oTruckBill.TrkQtyCount
                lTotalWT = Me.oTruckBill.TrkWeightCount
                lTotalVolumn = Me.oTruckBill.TrkVolumnCount
                Me.oTruckBill.CarBillID = -1
                Me.oTruckBill.StatusTruckFlag = 0
                Me.oTruckBill.SaveToDB()
                Me.G_objService.Sys_WriteDebug("ID", lTrkcarbillID)
                If Me.oTrkCarBill.LoadFromDB(lTrkcarbillID) Then
                    ' For example, CarTotalQty 13 minus TrkQtyCount 3 returns to 10, matching the
                    ' addition in TrkCarBillAdd.
                    Me.oTrkCarBill.CarTotalQty = Me.oTrkCarBill.CarTotalQty - ltotalQty
                    Me.oTrkCarBill.CarTotalWT = Me.oTrkCarBill.CarTotalWT - lTotalWT
                    Me.oTrkCarBill.CarTotalVol = Me.oTrkCarBill.CarTotalVol - lTotalVolumn
                    If Not Me.oTrkCarBill.SaveToDB() Then
                        Me.strErrorMsg = "TrkCarBill 保存错误"
                        Return False
                    End If
                Else
                    Me.strErrorMsg = "TrkCarBillID 错误"
                    Return False
                End If

            Else
                Me.strErrorMsg = "TruckBillID 错误"
                Return False
            End If
        Else
            Me.strErrorMsg = "TruckBillID 不存在"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' CancelType 0 stamps the dispatcher and date and sets flag 4; CancelType 1 puts the flag back
    ''' to 0; any other value fails without saving.
    ''' </summary>
    Public Function OrderStatus(ByVal lTruckBillID As Integer, ByRef CancelType As Integer) As Boolean
        Me.oTruckBill.SetService(Me.G_objService)
        If Me.oTruckBill.LoadFromDB(lTruckBillID) Then
            If CancelType = 0 Then
                Me.oTruckBill.DisPersonNo = Me.G_objService.LG_GetParaStr(101)
                Me.oTruckBill.DisDate = Now
                Me.oTruckBill.StatusTruckFlag = 4
            ElseIf CancelType = 1 Then
                Me.oTruckBill.StatusTruckFlag = 0
            Else
                Me.strErrorMsg = "CancelType 无效"
                Return False
            End If
            Me.oTruckBill.SaveToDB()
        Else
            Me.strErrorMsg = "未查到数据"
            Return False

        End If
        Return True
    End Function
    ''' <summary>
    ''' Creates an empty truck bill with a new code, the maker, department and flag 0; returns the
    ''' new TruckBillID, or -1 if the save fails.
    ''' </summary>
    Public Function MakeTruckBill() As Integer
        Dim lReturn As Integer
        Dim oTruckBill1 As New LanleTec.SvcTruckBill
        oTruckBill1.SetService(Me.G_objService)

        oTruckBill1.TruckBillCode = Me.MakeTruckCode()
        oTruckBill1.MakingDate = Now
        oTruckBill1.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        oTruckBill1.StatusTruckFlag = 0
        oTruckBill1.DepartmentNo = Me.G_objService.LG_GetParaStr(100)
        If oTruckBill1.SaveToDB() Then
            lReturn = oTruckBill1.TruckBillID
        Else
            Return -1
        End If
        Return lReturn
    End Function

    ''' <summary>
    ''' Like the parameterless overload, but fills customer, transport team and pickup address from
    ''' the part bill loaded with the same HBillID.
    ''' </summary>
    Public Function MakeTruckBill(ByVal HBillID As Integer) As Integer
        Dim lReturn As Integer
        Dim oTruckBill1 As New LanleTec.SvcTruckBill
        oTruckBill1.SetService(Me.G_objService)

        oTruckBill1.TruckBillCode = Me.MakeTruckCode()
        oTruckBill1.HBillID = HBillID
        Dim opartbill As New SvcCBPartBill
        opartbill.SetService(Me.G_objService)
        opartbill.LoadFromDB(HBillID)
        oTruckBill1.TrkCustomerNo = opartbill.Obj_HBill.HTradeCorpNo

        Dim strSql As String
        Dim rsRecordset As ADODB.Recordset
        ' Pickup address is the Chinese name of the port's region object; when no row matches,
        ' GettingAddress stays unset.
        strSql = "select ObjectNameC  from MTObject where ObjectNo='" & Replace(opartbill.Obj_Port.PortRegionNo, "'", "''") & "'"
        rsRecordset = Me.G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rsRecordset.EOF Then
            oTruckBill1.GettingAddress = Me.G_objService.SB_MyTrim(rsRecordset.Fields("ObjectNameC").Value)
        End If

        oTruckBill1.MakingDate = Now
        oTruckBill1.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        oTruckBill1.StatusTruckFlag = 0
        oTruckBill1.DepartmentNo = Me.G_objService.LG_GetParaStr(100)
        oTruckBill1.TruckCompanyNo = opartbill.Obj_HBill.HTransTeam

        If oTruckBill1.SaveToDB() Then
            lReturn = oTruckBill1.TruckBillID
        Else
            Return -1
        End If
        Return lReturn
    End Function

    ''' <summary>
    ''' Builds "TRK" plus a two-digit year and month (7 characters), then asks SB_GetNextIndex for
    ''' the next index among 11-character codes sharing that prefix, with "0001" given as the
    ''' default.
    ''' </summary>
    Public Function MakeTruckCode() As String
        Dim lReturn As String
        Try
            lReturn = "TRK" & Format(Now, "yyMM")
            Dim strCode As String
            ' A result of four characters or fewer is appended to the prefix (7 + 4 = 11, matching
            ' the length filter); a longer one is used as the whole code.
            strCode = Me.G_objService.SB_GetNextIndex("SvcTruckBill", "TruckBillCode", "substring(TruckBillCode,1,7)='" & lReturn & "'" & "and len(TruckBillCode)=11", "0001")
            If strCode.Length > 4 Then
                lReturn = strCode
            Else
                lReturn = lReturn & strCode
            End If

        Catch ex As Exception
            Me.G_objService.Sys_WriteDebug("TruckBillCode", ex.Message)
            ' The error is logged and then rethrown, so callers creating bills see the exception
            ' rather than an empty code.
            Throw ex
        End Try

        Return lReturn
    End Function

    ''' <summary>
    ''' Attaches container bill ConBID to truck bill tckBID only if it is still unassigned
    ''' (TruckBillID -1); a container already on another truck bill matches no row.
    ''' </summary>
    Public Function MakeInCommit(ByVal ConBID As Integer, ByVal tckBID As Integer) As String
        Dim strSQL As String
        strSQL = "Update svcConbill set TruckBillID =" & tckBID & "  where TruckBillID =-1 and   conbillID =" & ConBID
        If Not Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            Me.strErrorMsg = "派车单生成错误"
            Return False
        End If
        Return True
    End Function
End Class
