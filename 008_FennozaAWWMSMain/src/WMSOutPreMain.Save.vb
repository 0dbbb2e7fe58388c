Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

' SaveToDB and SubMakeOrderFee stand in neither version of WMSOutPreMain; they are written here,
' SaveToDB from the class's own GetInsertSQL/GetUpdateSQL, SubSetFlowNo and status handling.
Partial Public Class WMSOutPreMain

    ''' <summary>
    ''' 保存: a new record (or a new one already edited) gets its flow numbers and is inserted, an
    ''' edited loaded one is updated, after its change log is written, an unchanged one is left as it is.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        Select Case lObjStatus
            Case SysObjStatusConstants.MC_OBJ_NONE, SysObjStatusConstants.Sys_ObjStatus_Original
                SubSetFlowNo()
                lOutPreMainID = G_objService.DB_GetInsertID(GetInsertSQL(), False)
                If lOutPreMainID <= 0 Then
                    strErrorMsg = "新增数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.Sys_ObjStatus_ChangeNoSave
                SubMakeLogUpdate()
                If Not G_objService.DB_ExecUpdateSQL(GetUpdateSQL(), False) Then
                    strErrorMsg = "更新数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.MC_OBJ_LOAD, SysObjStatusConstants.Sys_ObjStatus_Saved
                Return True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                Return False
        End Select
        lObjStatus = SysObjStatusConstants.MC_OBJ_LOAD
        Return True
    End Function
    ''' <summary>
    ''' 保存出库费用: the fees FunMakeFeeFM.MakeFeeOutPreMain built (AWSvcMain.SvcOrderFee, unsaved) are
    ''' written under the plan's order bill and the plan; a fee that fails is logged and skipped.
    ''' </summary>
    Private Sub SubMakeOrderFee(ByVal lMyOrderBillID As Integer, ByVal lMyOutPreMainID As Integer, ByVal oFeeList As ArrayList)
        For Each oFee As AWSvcMain.SvcOrderFee In oFeeList
            oFee.OrderBillID = lMyOrderBillID
            oFee.OutPreMainID = lMyOutPreMainID
            If Not oFee.SaveToDB() Then
                G_objService.Sys_WriteDebug("SubMakeOrderFee", "OutPreMainID=" & lMyOutPreMainID & " " & oFee.ErrorMessage)
            End If
        Next
    End Sub
End Class
