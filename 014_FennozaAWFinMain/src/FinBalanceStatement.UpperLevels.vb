' Builds and runs SQL that rolls account balances up to a higher level by cutting characters off
' the end of each account code. Each function unions two halves. The first half holds opening
' amounts from FinMonthlyCloseDetail and is marked BeginFlag 1. The second holds posted voucher
' amounts from FinVoucherFee and is marked BeginFlag 0. Both halves sum debits and credits per
' shortened code and per any analysis dimension the caller switches on. The two functions differ
' only in the number of characters they cut (two or four), and each returns the DataTable produced
' by G_objService.
Imports System.Data.SqlClient
Imports CalvoBex.StringUtil

Partial Public Class FinBalanceStatement
    Inherits LanleTec.SvcHBill
#Region "二级余额表 （2019-01-10）"
    ''' <summary>
    ''' Returns opening and current rows keyed by the code left after dropping the last two
    ''' characters of each account code. strAttSQL_Before filters the close-detail half and
    ''' strAttSQL_Current filters the voucher half. Both are pasted straight into the WHERE text, so
    ''' each must begin with its own connector such as " and ". A dimension switch adds its column
    ''' only when it equals exactly 1; any other value, including 0, leaves it out.
    ''' </summary>
    Private Function _BMS_TWO_BalanceBasic(ByVal strAttSQL_Before As String, _
                                       ByVal strAttSQL_Current As String,
                                       ByVal lDepartment As Integer,
                                       ByVal lSession As Integer,
                                       ByVal lUser As Integer,
                                       ByVal lCostCenter As Integer,
                                       ByVal lOjbect As Integer,
                                       ByVal FinItemProjectType As Integer) As DataTable
        Dim strSQL As String
        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	1 As BeginFlag"
        ' Example: "10020304" (length 8) becomes "100203". Detail rows whose codes share that
        ' prefix are summed into one parent row.
        strSQL = strSQL & vbCrLf & "	,left(CloseFinItem,len(CloseFinItem)-2) As FinItemNo"
        ' Constant 99 in every row of both halves.
        strSQL = strSQL & vbCrLf & "	,99 as Currency"
        ' Dimension columns are appended here in the same order as in the voucher half. UNION ALL
        ' matches columns by position, so a switch honoured in only one half would leave
        ' mismatched column counts and the query would fail.
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseDepartment As VouDepartment"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseSession As VouSession"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseUser As VouUser"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseCostCenter As VouCostObject"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseObject As VouObject"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "    ,FinItemProjectType As VouProject"
        End If
        ' CloseFinItemDRType 0 counts CloseInitAmt as a debit and 1 counts it as a credit. Any
        ' other value adds zero to both. The Local columns repeat the same sums as the Original
        ' ones.
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Original_Debit"
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Original_Credit"
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) As Local_Debit"
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Local_Credit"
        ' These attributes come from the detailed account and are also grouped on. Children under
        ' one parent whose attributes differ therefore produce separate rows rather than one.
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.DebitCreditFlag    "
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	FinMonthlyCloseDetail Inner Join MTFinItem"
        strSQL = strSQL & vbCrLf & "	On FinMonthlyCloseDetail.CloseFinItem = MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "Where "
        ' Requires at least four characters to remain after trimming, that is, codes of six or
        ' more characters. "10020" (length 5) gives 3 and is left out.
        strSQL = strSQL & vbCrLf & "	1 = 1 and len(CloseFinItem)-2>=4 "
        ' Appended directly after the fixed condition, which ends with a space.
        strSQL = strSQL & strAttSQL_Before
        ' Each dimension selected above must also be grouped here, in matching order. SQL Server
        ' rejects a non-aggregated selected column that is missing from GROUP BY.
        strSQL = strSQL & vbCrLf & " group by left(CloseFinItem,len(CloseFinItem)-2),MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseDepartment"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseSession"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseUser"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseCostCenter"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseObject"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "    ,FinItemProjectType"
        End If
        strSQL = strSQL & vbCrLf & "	"
        ' UNION ALL keeps both halves' rows even when their keys coincide. Opening and current
        ' amounts for the same parent stay as separate rows, told apart only by BeginFlag.
        strSQL = strSQL & vbCrLf & "Union All"
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	0 As BeginFlag"
        ' Same two-character trim as the opening half, so both halves produce comparable parent
        ' codes.
        strSQL = strSQL & vbCrLf & "	,left(FinVoucherFee.FinFeeTypeNo,len(FinVoucherFee.FinFeeTypeNo)-2) As FinItemNo"
        strSQL = strSQL & vbCrLf & "	,99 as Currency"
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouDepartmentNo As VouDepartment"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouSessionNo As VouSession"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouUserNo As VouUser"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouCostCenterNo As VouCostObject"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouObjectNo As VouObject"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.FinItemProjectType As VouProject"
        End If
        ' Voucher debit and credit fees are summed as stored. The Local columns again repeat the
        ' Original sums.
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) AS Original_Debit"
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Original_Credit"
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) As Local_Debit"
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Local_Credit"
        strSQL = strSQL & vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.DebitCreditFlag "
        strSQL = strSQL & vbCrLf & "From"
        ' FinVoucher is joined only to filter on VOverFlag; fees belonging to vouchers whose flag
        ' is not 1 are excluded.
        strSQL = strSQL & vbCrLf & "	FinVoucherFee INNER JOIN FinVoucher"
        strSQL = strSQL & vbCrLf & "	On FinVoucherFee.VoucherID = FinVoucher.VoucherID"
        strSQL = strSQL & vbCrLf & "	Inner Join MTFinItem"
        strSQL = strSQL & vbCrLf & "	On FinVoucherFee.FinFeeTypeNo = MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "Where "
        ' This condition ends without a trailing space, so strAttSQL_Current must start with
        ' whitespace or the SQL text runs together.
        strSQL = strSQL & vbCrLf & "	1 = 1 and FinVoucher.VOverFlag=1  and len(FinVoucherFee.FinFeeTypeNo)-2>=4"
        strSQL = strSQL & strAttSQL_Current
        ' The grouping must mirror the optional voucher columns selected above, in the same order
        ' as the opening half's grouping.
        strSQL = strSQL & vbCrLf & " group by left(FinVoucherFee.FinFeeTypeNo,len(FinVoucherFee.FinFeeTypeNo)-2),MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouDepartmentNo"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouSessionNo"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouUserNo"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouCostCenterNo"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouObjectNo"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.FinItemProjectType"
        End If
        ' Executes the assembled text and returns the table as produced; no rows are merged or
        ' reshaped here.
        Return G_objService.DB_ExecSelectSQLTable(strSQL, False)
    End Function
#End Region
#Region "一级余额表 （2019-01-10）"
    ''' <summary>
    ''' Same as the two-level query except that four characters are dropped. For example, "10020304"
    ''' becomes "1002", so amounts roll up one level further than in the two-level version.
    ''' </summary>
    Private Function _BMS_ONE_BalanceBasic(ByVal strAttSQL_Before As String, _
                                       ByVal strAttSQL_Current As String, _
                                       ByVal lDepartment As Integer, _
                                       ByVal lSession As Integer, _
                                       ByVal lUser As Integer, _
                                       ByVal lCostCenter As Integer, _
                                       ByVal lOjbect As Integer, _
                                       ByVal FinItemProjectType As Integer) As DataTable
        Dim strSQL As String
        strSQL = ""
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	1 As BeginFlag"
        ' Example: "10020304" gives "1002". The voucher half below must use the same cut so the
        ' two halves key alike.
        strSQL = strSQL & vbCrLf & "	,left(CloseFinItem,len(CloseFinItem)-4) As FinItemNo"
        strSQL = strSQL & vbCrLf & "	,99 as Currency"
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseDepartment As VouDepartment"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseSession As VouSession"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseUser As VouUser"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseCostCenter As VouCostObject"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseObject As VouObject"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "    ,FinItemProjectType As VouProject"
        End If
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Original_Debit"
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Original_Credit"
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) As Local_Debit"
        strSQL = strSQL & vbCrLf & "    ,sum(CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END) AS Local_Credit"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.DebitCreditFlag    "
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	FinMonthlyCloseDetail Inner Join MTFinItem"
        strSQL = strSQL & vbCrLf & "	On FinMonthlyCloseDetail.CloseFinItem = MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "Where "
        ' Requires codes of at least eight characters. "100203" (length 6) gives 2 and is left
        ' out, so shorter codes never contribute to this table.
        strSQL = strSQL & vbCrLf & "	1 = 1 and len(CloseFinItem)-4>=4 "
        strSQL = strSQL & strAttSQL_Before
        strSQL = strSQL & vbCrLf & " group by left(CloseFinItem,len(CloseFinItem)-4),MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseDepartment"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseSession"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseUser"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseCostCenter"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "    ,CloseObject"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "    ,FinItemProjectType"
        End If
        ' The opening half ends here. The voucher half must add the same optional columns in the
        ' same order.
        strSQL = strSQL & vbCrLf & "	"
        strSQL = strSQL & vbCrLf & "Union All"
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "	0 As BeginFlag"
        ' The four-character trim matches the opening half's parent codes.
        strSQL = strSQL & vbCrLf & "	,left(FinVoucherFee.FinFeeTypeNo,len(FinVoucherFee.FinFeeTypeNo)-4) As FinItemNo"
        strSQL = strSQL & vbCrLf & "	,99 as Currency"
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouDepartmentNo As VouDepartment"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouSessionNo As VouSession"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouUserNo As VouUser"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouCostCenterNo As VouCostObject"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouObjectNo As VouObject"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.FinItemProjectType As VouProject"
        End If
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) AS Original_Debit"
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Original_Credit"
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouDebitFee) As Local_Debit"
        strSQL = strSQL & vbCrLf & "	,sum(FinVoucherFee.VouCreditFee) AS Local_Credit"
        strSQL = strSQL & vbCrLf & "	,MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.FinItemType"
        strSQL = strSQL & vbCrLf & "    ,MTFinItem.DebitCreditFlag "
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "	FinVoucherFee INNER JOIN FinVoucher"
        strSQL = strSQL & vbCrLf & "	On FinVoucherFee.VoucherID = FinVoucher.VoucherID"
        strSQL = strSQL & vbCrLf & "	Inner Join MTFinItem"
        strSQL = strSQL & vbCrLf & "	On FinVoucherFee.FinFeeTypeNo = MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & "Where "
        ' The posted-voucher filter and minimum-length rule match the opening half, applied to fee
        ' codes.
        strSQL = strSQL & vbCrLf & "	1 = 1  and FinVoucher.VOverFlag=1  and len(FinVoucherFee.FinFeeTypeNo)-4>=4"
        strSQL = strSQL & strAttSQL_Current
        ' The grouping must list the same optional columns selected above, or SQL Server rejects
        ' the query.
        strSQL = strSQL & vbCrLf & " group by left(FinVoucherFee.FinFeeTypeNo,len(FinVoucherFee.FinFeeTypeNo)-4),MTFinItem.FinItemCDType,MTFinItem.FinItemType,MTFinItem.DebitCreditFlag "
        If lDepartment = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouDepartmentNo"
        End If
        If lSession = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouSessionNo"
        End If
        If lUser = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouUserNo"
        End If
        If lCostCenter = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouCostCenterNo"
        End If
        If lOjbect = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.VouObjectNo"
        End If
        If FinItemProjectType = 1 Then
            strSQL = strSQL & vbCrLf & "	,FinVoucherFee.FinItemProjectType"
        End If
        ' Returns both halves unmerged; any netting of opening and current rows is left to the
        ' caller.
        Return G_objService.DB_ExecSelectSQLTable(strSQL, False)
    End Function

#End Region

End Class
