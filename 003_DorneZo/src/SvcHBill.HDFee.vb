' Adds fee and status operations to the house bill class, and each reports failure by returning
' False with text left in strErrorMsg. One path builds a single FinFee whose fee and account parts
' both point at a house bill, then saves it. The other two load the bill by key into this instance
' first, which overwrites what it held. One then flips the IO fields, saves and logs. The other
' rejects a fee selection unless every chosen fee passes two account queries.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Data.Sql
Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' Fixed branch, department, cost center, tax, currency and rate codes are set first. The
    ''' amount and the per-type fields follow, and the object is saved once. Unit is 1, and
    ''' TotalFeeAmount gets the same value as UnitPrice, so a cFeeAmount of 150 gives 150 for both.
    ''' </summary>
    Public Function MakeHDFeeAcc(ByVal lHBLID As Integer, ByVal lFeeType As Integer, ByVal cFeeAmount As Decimal, ByVal strOBJNo As String) As Boolean
        ' The skip returns True, so callers cannot tell it apart from a saved fee. Negative
        ' amounts are not filtered.
        If cFeeAmount = 0 Then Return True '不用生成0单价的费用
        Dim objOF As Fennoza.AWFinMain.FinFee
        objOF = New Fennoza.AWFinMain.FinFee
        objOF.SetService(Me.G_objService)
        objOF.ClearData()
        objOF.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStat_New
        objOF.Obj_Fee.HBillID = lHBLID
        objOF.Obj_Acc.HBillID = lHBLID
        objOF.Obj_Acc.CostBranchNo = "UTC" '费用录入分公司
        objOF.Obj_Acc.DepartmentNo = "UTC" '业务部门

        objOF.Obj_Acc.InnerFeeType = 0 ' 内贸出口费

        objOF.Obj_Acc.Unit = 1
        objOF.Obj_Acc.TaxRateType = 1000 '默认税率类别


        objOF.Obj_Acc.Costcenter = "057" '成本中心

        objOF.Obj_Acc.ExternalAuthority = 1

        objOF.Obj_Acc.CurrencyType = 0 '币种

        objOF.Obj_Acc.ExchangeRate = 1  '汇率 

        objOF.Obj_Acc.MakingDate = Now()
        objOF.Obj_Acc.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        objOF.Obj_Fee.LatestDate = Now()
        objOF.Obj_Fee.LatestPersonNo = Me.G_objService.LG_GetParaStr(101)
        objOF.Obj_Acc.LatestDate = Now()
        objOF.Obj_Acc.LatestPersonNo = Me.G_objService.LG_GetParaStr(101)

        objOF.Obj_Acc.UnitPrice = cFeeAmount
        objOF.Obj_Acc.TotalFeeAmount = cFeeAmount

        ' Type 1 keeps strOBJNo with CreditDebitType 1 and code 342. Type 2 blanks the fee object,
        ' with CreditDebitType 1 and code 037. Type 3 keeps strOBJNo with CreditDebitType 0 and
        ' code 037. Any other value matches no case and is saved without these fields set here.
        Select Case lFeeType
            Case 1  '"商检"  
                objOF.Obj_Acc.FeeObjectNo = strOBJNo
                objOF.Obj_Acc.CreditDebitType = 1
                objOF.Obj_Fee.CreditDebitType = 1
                objOF.Obj_Acc.AccountType = 0
                objOF.Obj_Fee.AccountType = 0
                objOF.Obj_Acc.FeeTypeNo = "342"
                '"内贸业务管理费")
            Case 2  '"窜号"
                objOF.Obj_Acc.FeeObjectNo = ""
                objOF.Obj_Acc.CreditDebitType = 1
                objOF.Obj_Fee.CreditDebitType = 1
                objOF.Obj_Acc.AccountType = 0
                objOF.Obj_Fee.AccountType = 0
                objOF.Obj_Acc.FeeTypeNo = "037"
            Case 3 ' "CUSTOMS"
                objOF.Obj_Acc.FeeObjectNo = strOBJNo
                objOF.Obj_Acc.CreditDebitType = 0
                objOF.Obj_Fee.CreditDebitType = 0
                objOF.Obj_Acc.AccountType = 0
                objOF.Obj_Fee.AccountType = 0
                objOF.Obj_Acc.FeeTypeNo = "037"

        End Select
        ' When the save fails, the FinFee message is written to the debug log and copied into
        ' strErrorMsg.
        If objOF.SaveToDB = False Then
            Me.G_objService.Sys_WriteDebug("DSVMKFeeErro", objOF.ErrorMessage)
            strErrorMsg = objOF.ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Any lOPType other than 1 takes the clearing branch. For example, lOPType 2 on a bill with
    ''' IOType 0 passes the equality check, sets IOType to 0 again, and is saved and logged as a
    ''' cancel. The log line is written only after a successful save.
    ''' </summary>
    Public Shadows Function ChangeIOType(ByVal lKey As Integer, ByVal lOPType As Integer) As Boolean
        Dim strOPText As String = ""
        If Me.LoadFromDB(lKey) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If Me.IOType = lOPType Then
            strErrorMsg = "已是当前状态"
            Return False
        End If

        If lOPType = 1 Then
            Me.IOType = 1
            Me.IODate = Now()
            Me.IOPerNo = Me.G_objService.LG_GetParaStr(101)
            strOPText = "抵港"
        Else
            Me.IOType = 0
            Me.IODate = CDate("1900-01-01")
            Me.IOPerNo = ""
            strOPText = "取消抵港"
        End If
        If Me.SaveToDB() = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Me.HBillLog(Me.G_objService, lKey, strOPText)
        Return True
    End Function

    '验证其下面费用相关的代理客户是否为指定代理，且费用录入分公司为0101
    Public Function ChkHAgentNo(ByVal lMyHBillID As Integer, ByVal strFeeIDs As String) As Boolean
        If Me.LoadFromDB(lMyHBillID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If strFeeIDs.Length <= 0 Then
            strErrorMsg = "请选择费用"
            Return False
        End If
        ' strFeeIDs is pasted into both SQL IN lists below, so it must contain only digits,
        ' commas, whitespace and single quotes, such as "12,15" or "'12','15'".
        If Not System.Text.RegularExpressions.Regex.IsMatch(strFeeIDs, "^[0-9,\s']+$") Then
            strErrorMsg = "请选择费用"
            Return False
        End If
        If Me.HAgentNo <> "0791" Then
            strErrorMsg = "代理客户不等于大佑，不允许点击该操作"
            Return False
        End If


        Dim strSQL As String = ""
        Dim agentTable, feeTable As DataTable
        strSQL = ""
        ' Each query returns only the chosen fees whose account breaks one rule, and any returned
        ' row rejects the whole selection. A Nothing table counts as passing.
        strSQL = "select SvcAccount.FeeObjectNo,SvcAccount.DepartmentNo  ,* from SvcOrderFee"
        strSQL = strSQL + " inner join SvcAccount on SvcAccount.AccountID =SvcOrderFee.AccountID "
        strSQL = strSQL + " and  SvcAccount.FeeObjectNo!='0791' "
        strSQL = strSQL + " and SvcOrderFee.OrderFeeID  in(" & strFeeIDs & ")"
        agentTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If agentTable IsNot Nothing Then
            If agentTable.Rows.Count > 0 Then
                strErrorMsg = "包含非大佑费用，不允许复制，请检查"
                Return False

            End If

        End If
        ' The second rule checks the account's DepartmentNo against 0101.
        strSQL = ""
        strSQL = "select SvcAccount.FeeObjectNo,SvcAccount.DepartmentNo  ,* from SvcOrderFee"
        strSQL = strSQL + " inner join SvcAccount on SvcAccount.AccountID =SvcOrderFee.AccountID "
        strSQL = strSQL + " and  SvcAccount.DepartmentNo !='0101'"
        strSQL = strSQL + " and SvcOrderFee.OrderFeeID  in(" & strFeeIDs & ")"
        feeTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If feeTable IsNot Nothing Then
            If feeTable.Rows.Count > 0 Then
                strErrorMsg = "所选费用分公司不等于上海海申国际物流有限公司，不允许复制，请检查"
                Return False

            End If

        End If

        Return True
    End Function

    Public Class AccFile
        Public strFile As String
    End Class

End Class
