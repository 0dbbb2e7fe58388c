' Row predicates that test a DataRow against a reference row, plus a bank cash class that
' recomputes occupied amounts. Each nested class of b holds a row index and a b instance. Its
' function compares a candidate row with the row at that index in one of b's tables (zf, zg, zh,
' zp or zq). The comparison always covers FinItemNo, and also each dimension column whose flag on
' b equals 1. FinBank sums FinBankCashDtl fee amounts by voucher state, writes them back to the
' loaded bank cash record and logs the change through SysAccLog.
Imports Fennoza.LanleTec
Imports Fennoza.CalvoBex

Partial Public Class FinBalanceStatement
    Inherits SvcHBill   '表单继承

    Partial Friend Class b
        Partial Friend Class g
            Public aaa As Integer
            ''' <summary>
            ''' aab must be set, and aaa must be a valid row index of aab.zf, before aac runs;
            ''' otherwise the lookup throws.
            ''' </summary>
            Public aab As FinBalanceStatement.b
            ''' <summary>
            ''' Terms are joined with And, not AndAlso, so every term is evaluated. A flag other
            ''' than 1 turns its term into True, and zl is not consulted here, unlike in the classes
            ''' below. Only the reference side is trimmed, so a trailing space in r's value breaks
            ''' the match. A null in r becomes Nothing, which VB treats as equal to "". A DBNull
            ''' reference also becomes "" via ToString, so two empty values match.
            ''' </summary>
            Public Function aac(ByVal r As DataRow) As Boolean
                Return CStr(r.Field(Of String)("FinItemNo")) = Trim((aab.zf.Rows(aaa).Item("FinItemNo").ToString)) And If(aab.zk = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aab.zf.Rows(aaa).Item("VouDepartment").ToString)), True) And If(aab.zn = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aab.zf.Rows(aaa).Item("VouSession").ToString)), True) And If(aab.zo = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aab.zf.Rows(aaa).Item("VouUser").ToString)), True) And If(aab.zj = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aab.zf.Rows(aaa).Item("VouCostObject").ToString)), True) And If(aab.zm = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aab.zf.Rows(aaa).Item("VouObject").ToString)), True) And If(aab.zi = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aab.zf.Rows(aaa).Item("VouProject").ToString)), True)
            End Function
        End Class

        Friend Class h
            Public aad As Integer
            Public aae As FinBalanceStatement.b
            ''' <summary>
            ''' Same dimension tests as g, but against zg row aad, and each dimension counts only
            ''' when both its own flag and zl equal 1. For example, with zk = 1 and zl = 0,
            ''' VouDepartment is ignored. It also requires BeginFlag = 1 and a Currency equal to Val
            ''' of the reference Currency. Field(Of Integer) throws if either column is DBNull in r.
            ''' </summary>
            Public Function aaf(ByVal r As DataRow) As Boolean
                Return CStr(r.Field(Of String)("FinItemNo")) = Trim((aae.zg.Rows(aad).Item("FinItemNo"))) And r.Field(Of Integer)("BeginFlag") = 1 And r.Field(Of Integer)("Currency") = Val(aae.zg.Rows(aad).Item("Currency")) And If(aae.zk = 1 And aae.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aae.zg.Rows(aad).Item("VouDepartment").ToString)), True) And If(aae.zn = 1 And aae.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aae.zg.Rows(aad).Item("VouSession").ToString)), True) And If(aae.zo = 1 And aae.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aae.zg.Rows(aad).Item("VouUser").ToString)), True) And If(aae.zj = 1 And aae.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aae.zg.Rows(aad).Item("VouCostObject").ToString)), True) And If(aae.zm = 1 And aae.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aae.zg.Rows(aad).Item("VouObject").ToString)), True) And If(aae.zi = 1 And aae.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aae.zg.Rows(aad).Item("VouProject").ToString)), True)
            End Function
        End Class

        Friend Class i
            Public aag As Integer
            Public aah As FinBalanceStatement.b
            ''' <summary>
            ''' Same test as h on zg row aag, but without the BeginFlag and Currency conditions, so
            ''' rows of any currency and begin flag can match.
            ''' </summary>
            Public Function aai(ByVal r As DataRow) As Boolean
                Return CStr(r.Field(Of String)("FinItemNo")) = Trim((aah.zg.Rows(aag).Item("FinItemNo"))) And If(aah.zk = 1 And aah.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aah.zg.Rows(aag).Item("VouDepartment").ToString)), True) And If(aah.zn = 1 And aah.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aah.zg.Rows(aag).Item("VouSession").ToString)), True) And If(aah.zo = 1 And aah.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aah.zg.Rows(aag).Item("VouUser").ToString)), True) And If(aah.zj = 1 And aah.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aah.zg.Rows(aag).Item("VouCostObject").ToString)), True) And If(aah.zm = 1 And aah.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aah.zg.Rows(aag).Item("VouObject").ToString)), True) And If(aah.zi = 1 And aah.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aah.zg.Rows(aag).Item("VouProject").ToString)), True)
            End Function
        End Class

        Friend Class j
            Public aaj As Integer
            Public aak As FinBalanceStatement.b
            ''' <summary>
            ''' Same form as h, but the reference row is zh row aaj.
            ''' </summary>
            Public Function aal(ByVal r As DataRow) As Boolean
                Return CStr(r.Field(Of String)("FinItemNo")) = Trim((aak.zh.Rows(aaj).Item("FinItemNo"))) And r.Field(Of Integer)("BeginFlag") = 1 And r.Field(Of Integer)("Currency") = Val(aak.zh.Rows(aaj).Item("Currency")) And If(aak.zk = 1 And aak.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aak.zh.Rows(aaj).Item("VouDepartment").ToString)), True) And If(aak.zn = 1 And aak.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aak.zh.Rows(aaj).Item("VouSession").ToString)), True) And If(aak.zo = 1 And aak.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aak.zh.Rows(aaj).Item("VouUser").ToString)), True) And If(aak.zj = 1 And aak.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aak.zh.Rows(aaj).Item("VouCostObject").ToString)), True) And If(aak.zm = 1 And aak.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aak.zh.Rows(aaj).Item("VouObject").ToString)), True) And If(aak.zi = 1 And aak.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aak.zh.Rows(aaj).Item("VouProject").ToString)), True)
            End Function
        End Class

        Friend Class k
            Public aam As Integer
            Public aan As FinBalanceStatement.b
            ''' <summary>
            ''' Same form as i, but against zh row aam.
            ''' </summary>
            Public Function aao(ByVal r As DataRow) As Boolean
                Return CStr(r.Field(Of String)("FinItemNo")) = Trim((aan.zh.Rows(aam).Item("FinItemNo"))) And If(aan.zk = 1 And aan.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aan.zh.Rows(aam).Item("VouDepartment").ToString)), True) And If(aan.zn = 1 And aan.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aan.zh.Rows(aam).Item("VouSession").ToString)), True) And If(aan.zo = 1 And aan.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aan.zh.Rows(aam).Item("VouUser").ToString)), True) And If(aan.zj = 1 And aan.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aan.zh.Rows(aam).Item("VouCostObject").ToString)), True) And If(aan.zm = 1 And aan.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aan.zh.Rows(aam).Item("VouObject").ToString)), True) And If(aan.zi = 1 And aan.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aan.zh.Rows(aam).Item("VouProject").ToString)), True)
            End Function
        End Class

        Friend Class l
            Public aap As Integer
            Public aaq As FinBalanceStatement.b
            ''' <summary>
            ''' Drops the last two characters of r's FinItemNo and compares the rest, as a number,
            ''' with Val of the FinItemNo in zp row aap. For example, "10020101" gives "100201",
            ''' which matches reference "100201". AndAlso keeps CDbl from running on strings shorter
            ''' than six characters, so "10201" returns False. A non-numeric prefix of four or more
            ''' characters makes CDbl throw. Dimension terms behave as in h.
            ''' </summary>
            Public Function aar(ByVal r As DataRow) As Boolean
                Return ((Len(CStr(r.Field(Of String)("FinItemNo"))) - 2) >= 4 AndAlso CDbl(Left(CStr(r.Field(Of String)("FinItemNo")), Len(CStr(r.Field(Of String)("FinItemNo"))) - 2)) = Val((aaq.zp.Rows(aap).Item("FinItemNo").ToString))) And If(aaq.zk = 1 And aaq.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aaq.zp.Rows(aap).Item("VouDepartment").ToString)), True) And If(aaq.zn = 1 And aaq.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aaq.zp.Rows(aap).Item("VouSession").ToString)), True) And If(aaq.zo = 1 And aaq.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aaq.zp.Rows(aap).Item("VouUser").ToString)), True) And If(aaq.zj = 1 And aaq.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aaq.zp.Rows(aap).Item("VouCostObject").ToString)), True) And If(aaq.zm = 1 And aaq.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aaq.zp.Rows(aap).Item("VouObject").ToString)), True) And If(aaq.zi = 1 And aaq.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aaq.zp.Rows(aap).Item("VouProject").ToString)), True)
            End Function
        End Class

        Friend Class m
            Public aas As Integer
            Public aat As FinBalanceStatement.b
            ''' <summary>
            ''' Same as l against zq row aas, but four trailing characters are dropped. So
            ''' "1002010101" yields "100201", and strings shorter than eight characters return False
            ''' before any conversion.
            ''' </summary>
            Public Function aau(ByVal r As DataRow) As Boolean
                Return ((Len(CStr(r.Field(Of String)("FinItemNo"))) - 4) >= 4 AndAlso CDbl(Left(CStr(r.Field(Of String)("FinItemNo")), Len(CStr(r.Field(Of String)("FinItemNo"))) - 4)) = Val((aat.zq.Rows(aas).Item("FinItemNo").ToString))) And If(aat.zk = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aat.zq.Rows(aas).Item("VouDepartment").ToString)), True) And If(aat.zn = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aat.zq.Rows(aas).Item("VouSession").ToString)), True) And If(aat.zo = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aat.zq.Rows(aas).Item("VouUser").ToString)), True) And If(aat.zj = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aat.zq.Rows(aas).Item("VouCostObject").ToString)), True) And If(aat.zm = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aat.zq.Rows(aas).Item("VouObject").ToString)), True) And If(aat.zi = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aat.zq.Rows(aas).Item("VouProject").ToString)), True)
            End Function

            ''' <summary>
            ''' Exact-code counterpart of aau on the same zq row. FinItemNo must equal the trimmed
            ''' reference code rather than a shortened prefix, with the same zl-gated dimension
            ''' terms.
            ''' </summary>
            Public Function aav(ByVal r As DataRow) As Boolean
                Return CStr(r.Field(Of String)("FinItemNo")) = Trim((aat.zq.Rows(aas).Item("FinItemNo").ToString)) And If(aat.zk = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouDepartment")) = Trim((aat.zq.Rows(aas).Item("VouDepartment").ToString)), True) And If(aat.zn = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouSession")) = Trim((aat.zq.Rows(aas).Item("VouSession").ToString)), True) And If(aat.zo = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouUser")) = Trim((aat.zq.Rows(aas).Item("VouUser").ToString)), True) And If(aat.zj = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouCostObject")) = Trim((aat.zq.Rows(aas).Item("VouCostObject").ToString)), True) And If(aat.zm = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouObject")) = Trim((aat.zq.Rows(aas).Item("VouObject").ToString)), True) And If(aat.zi = 1 And aat.zl = 1, CStr(r.Field(Of String)("VouProject")) = Trim((aat.zq.Rows(aas).Item("VouProject").ToString)), True)
            End Function
        End Class
    End Class
End Class

''' <summary>
''' Both recalculation routines load the record themselves through LoadFromDB, so G_objService must
''' be ready before either is called.
''' </summary>
Public Class FinBank
    Inherits FinBankCash
    '金钱占用更新
    '通过BankCashDTl的剩余金钱的累加处理来更新占用金额
    Public Function ChangeOccany(ByVal lMyBankCashID As Integer) As Boolean
        Dim bc As FinBankCash
        Dim dt As DataTable
        Dim strSQL As String
        Dim moneys As Decimal
        ' The occupied total is the FeeAmount sum over detail rows without a positive VoucherID.
        ' With no such rows SUM yields NULL, which ToString turns into "" and Val into 0.
        strSQL = " select  sum(FeeAmount) moneys from  FinBankCashDtl where VoucherID<=0 and  BankCashID=" & lMyBankCashID
        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        moneys = 0
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                moneys = Val(dt.Rows(0).Item(0).ToString)
            End If
        End If


        ' The limit check uses a separate instance loaded from the database, so it sees the stored
        ' BankAmount and OverFeeAmount, not values pending on this object.
        bc = New FinBankCash()
        bc.SetService(G_objService)
        bc.LoadFromDB(lMyBankCashID)
        ' For example, BankAmount 1000, OverFeeAmount 300 and moneys 800 give -100, so this branch
        ' runs.
        If (bc.BankAmount - bc.OverFeeAmount - CDbl(moneys) < 0) Then
            '不能超过银行流水
            '不做分摊占用
            G_objService.DB_ExecUpdateSQL(" update FinBankCashDtl " &
                                         " set FeeAmount=0 " &
                                         " where  BankCashdtlID in (select   top 1 BankCashdtlID  from FinBankCashDtl where BankCashID=" & lMyBankCashID & " order by MakingDate desc)", False)
            ' At this point the newest detail row by MakingDate has had its FeeAmount zeroed in
            ' the database. OccupyAmount is left unchanged and nothing is logged.
            ErrorMessage = "请注意，已经清空占用金额，您的占用金额已经操作流水最大金额。"
            Return False
        End If
        SetService(G_objService)
        ' This object is loaded and OccupyAmount replaced only after the limit check passes. The
        ' log entry is written only when SaveToDB succeeds.
        If LoadFromDB(lMyBankCashID) = True Then
            OccupyAmount = moneys
            If SaveToDB() = False Then
                ErrorMessage = "数据保存失败！"
                Return False
            End If
            FinBancashLog(G_objService, lMyBankCashID, "使用银行流水金额，修改占用为" & moneys)
        Else
            ErrorMessage = "流水单加载失败，请联系管理员！"
            Return False
        End If
        Return True
    End Function

    '重新计算银行流水单的占用和超额占用
    Public Function RecalculateBankCash(ByVal lMyBankCashID As Integer) As Boolean
        Dim bc As FinBankCash
        Dim dt As DataTable
        Dim strSQL As String
        Dim moneys As Decimal
        Dim overMoneys As Decimal


        ' Unlike ChangeOccany, this loads the record first, applies no check against BankAmount
        ' and writes no log entry.
        If LoadFromDB(lMyBankCashID) = False Then
            ErrorMessage = "数据加载出错！"
            Return False
        End If
        overMoneys = 0
        ' Rows with a positive VoucherID feed OverFeeAmount. They are summed in memory, so an
        ' empty result gives 0, while a DBNull FeeAmount makes Field(Of Decimal) throw.
        strSQL = "" & "select  FeeAmount  from  FinBankCashDtl where voucherID >0 and  BankCashID  = " & lMyBankCashID
        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dt IsNot Nothing Then
            overMoneys = dt.AsEnumerable().Sum(Function(r) r.Field(Of Decimal)("FeeAmount"))
        End If
        ' Same sum of rows without a positive VoucherID as in ChangeOccany; an empty set's NULL
        ' becomes 0 through Val.
        strSQL = " select  sum(FeeAmount) moneys from  FinBankCashDtl where VoucherID<=0 and  BankCashID=" & lMyBankCashID
        dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        moneys = 0
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                moneys = Val(dt.Rows(0).Item(0).ToString)
            End If
        End If
        ' Both totals overwrite the stored values rather than adjusting them, so repeated calls
        ' give the same result.
        OverFeeAmount = CDbl(overMoneys)
        OccupyAmount = CDbl(moneys)
        If SaveToDB() = False Then
            ErrorMessage = "数据保存失败！"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes one SysAccLog entry linked to the bank cash ID through Out5ID. It is stamped with the
    ''' current time and with OperatePersonNo set to whatever LG_GetParaStr(101) returns. The
    ''' G_objService parameter hides the outer G_objService inside this sub, so the log goes through
    ''' whichever service the caller passes. The SaveToDB result is not checked.
    ''' </summary>
    Public Sub FinBancashLog(G_objService As CalvoBex.SysServer, lMyBankCashID As Integer, strMyLogMsg As String)
        Dim accLog As New LanleTec.SysAccLog
        accLog.SetService(G_objService)
        accLog.ClearData(False)
        accLog.ObjStatus = SysConst.SysObjStatusConstants.OBJSTATUS_USING
        accLog.Out5ID = lMyBankCashID
        accLog.OperateDate = Now()
        accLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        accLog.OperateNote = strMyLogMsg
        accLog.SaveToDB()
    End Sub


End Class
