' Creates and deletes vehicle bills (TrkCarBill) used to group truck dispatch bills. MakeCarBill
' saves a new bill numbered by MakeTrkCode. DeleteTrkCar refuses while any SvcTruckBill still
' references the vehicle through CarBillID. The shared oCarBill field is reused by both methods.
Imports CalvoBex
Imports CalvoBex.SysConst
Imports LanleTec
Partial Public Class TrkCarBill
    Inherits LanleTec.TrkCarBill '表TrkCarBill模型

    ''' <summary>
    ''' Reused working models; each method calls SetService on them before database access.
    ''' </summary>
    Private oCarBill As New LanleTec.TrkCarBill
    Private oTruckBill As New LanleTec.SvcTruckBill
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage As String
        Get
            Return Me.strErrorMsg
        End Get

    End Property

    ''' <summary>
    ''' Saves a new vehicle bill with status 0 and a CAR flow number; returns its TrkCarBillID, or
    ''' -1 when the save fails.
    ''' </summary>
    Public Function MakeCarBill() As Integer
        Dim lReturn As Integer

        '生成空调车
        Me.oTruckBill.SetService(Me.G_objService)
        Me.oCarBill.SetService(Me.G_objService)
        Me.oCarBill.OPDate = Now
        Me.oCarBill.OpNo = Me.G_objService.LG_GetParaStr(101)
        Me.oCarBill.MakingDate = Now
        Me.oCarBill.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        Me.oCarBill.CarBillStatus = 0 '标记已生成
        Me.oCarBill.CarBillFlowNo = Me.MakeTrkCode()
        Me.oCarBill.DepartmentNo = Me.G_objService.LG_GetParaStr(100) '部门代码
        If Not Me.oCarBill.SaveToDB() Then
            Return -1
        Else
            lReturn = Me.oCarBill.TrkCarBillID
        End If
        Return lReturn
    End Function

    '删除调度车辆
    Public Function DeleteTrkCar(ByVal lTrkCarBillID As Integer) As Boolean
        Dim otb As DataTable
        Dim oReader As ADODB.Recordset
        Dim strSql As String = ""
        Me.oCarBill.SetService(Me.G_objService)
        ' Counts truck bills still assigned to this vehicle; any count above zero blocks the
        ' delete.
        strSql = "Select COUNT(1) From SvcTruckBill where CarBillID=" & lTrkCarBillID
        otb = Me.G_objService.DB_ExecSelectSQLTable(strSql, False)
        If Not otb Is Nothing Then
            Dim irow As DataRow
            Dim icount As Integer
            If otb.Rows.Count > 0 Then
                irow = otb.Rows(0)
                icount = Me.G_objService.SB_MyVal(irow(0))
                If icount > 0 Then
                    Me.strErrorMsg = "该车存在运输申请单。不可删除！"
                    Return False
                End If
                ' A vehicle that does not load is skipped silently, and the method still returns
                ' True.
                If Me.oCarBill.LoadFromDB(lTrkCarBillID) Then
                    Me.oCarBill.Delete(lTrkCarBillID)
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same numbering scheme as MakeTruckCode, but with prefix "CAR" and the CarBillFlowNo column:
    ''' 7-character prefix plus a 4-character index.
    ''' </summary>
    Public Function MakeTrkCode() As String
        Dim lReturn As String
        Try
            lReturn = "CAR" & Format(Now, "yyMM")
            Dim strCode As String
            strCode = Me.G_objService.SB_GetNextIndex("TrkCarBill", "CarBillFlowNo", "substring(CarBillFlowNo,1,7)='" & lReturn & "'" & "and len(CarBillFlowNo)=11", "0001")
            If strCode.Length > 4 Then
                lReturn = strCode
            Else
                lReturn = lReturn & strCode
            End If

        Catch ex As Exception
            Me.G_objService.Sys_WriteDebug("CarBillFlowNo", ex.Message)
            Throw ex
        End Try

        Return lReturn
    End Function

End Class
