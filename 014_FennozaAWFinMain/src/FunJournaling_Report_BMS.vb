' Builds the single-currency account balance report. Raw balance rows are grouped by account type
' and expanded level by level by account-code prefix into parent and detail lines. Optional
' per-type subtotal rows, a base-currency grand total and a Total row can follow.
' _GETReport_BMS_NoForeignCurrency drives the flow: detail and subtotal rows go into a working
' table cloned from the source schema, the Total row goes straight into the display table, and
' both tables are then handed to _GETReport_MatchMT. _GETRePort_DataDetailLine_NoForeignCurrency
' walks down code levels and passes each group to _GETRePort_FullDetailLine_NoForeignCurrency,
' which sums and writes the lines. Opening (Before) and closing (Last) balances are netted to one
' side, while period (Current) amounts keep both sides.
Imports AWSVCMain
Imports DorneZo
Imports LanleTec

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill


#Region "单币种科目余额表"

    ''' <summary>
    ''' 生成单币种科目余额表
    ''' </summary>
    Private Function _GETReport_BMS_NoForeignCurrency(
                                        ByVal strAttSQL_Before As String,
                                        ByVal strAttSQL_Current As String,
                                        ByVal bIsVouCostCenterNo As Boolean,
                                        ByVal bIsVouObjectNo As Boolean,
                                        ByVal bIsVouDepartmentNo As Boolean,
                                        ByVal bIsVouSessionNo As Boolean,
                                        ByVal bIsVouUserNo As Boolean,
                                        ByVal bIsFinItemProjectType As Boolean,
                                        ByVal bIsSubtotal As Boolean,
                                        ByVal bIsTotal As Boolean,
                                        ByVal lSubjectLeve As Integer) As DataTable
        '科目余额表数据结构
        Dim ResultShow As DataTable = _GETReport_BMS_ShowDataStructure()
        '链接中间母体表
        Dim All_Data As DataTable = Me.GETReport_BMS_DataBasic(strAttSQL_Before, strAttSQL_Current)
        ' A failed fetch returns the bare display structure, so callers get a table with no report
        ' rows instead of Nothing.
        If All_Data Is Nothing Then
            Me.G_objService.Sys_WriteDebug("GETReport_BMS_ForeignCurrency 函数", "调用 GETReport_BMS_DataBasic 函数失败")
            Return ResultShow
        End If
        '克隆静态 DataTable
        Dim StaticResultData As DataTable = All_Data.Clone
        ' StaticResultData is cloned before this check so it carries the source schema; with no
        ' source rows the report is the empty display structure and no subtotal or total rows are
        ' built.
        If All_Data.Rows.Count = 0 Then
            Return ResultShow
        End If
#Region "生成数据明细行"
        Try
            ' Grouping by FinItemType keeps each account type's lines together, so each type's
            ' detail block is followed directly by its own subtotal row. LINQ grouping keeps
            ' groups in the order their first row appears in All_Data.
            Dim Query_01 = From r As DataRow In All_Data.Rows
                           Group By _
                                FinItemType = CInt(r("FinItemType")) _
                                        Into Group

            For Each Row In Query_01
                ' Detail lines start at code level lSubjectLeve with an empty prefix. A failure
                ' abandons the whole report and returns the display structure without the rows
                ' built so far, because those rows exist only in StaticResultData.
                If Not _GETRePort_DataDetailLine_NoForeignCurrency(StaticResultData,
                                                                     Row.Group.ToArray,
                                                                     lSubjectLeve,
                                                                     bIsVouCostCenterNo,
                                                                     bIsVouObjectNo,
                                                                     bIsVouDepartmentNo,
                                                                     bIsVouSessionNo,
                                                                     bIsVouUserNo,
                                                                     bIsFinItemProjectType,
                                                                     "") Then
                    Me.G_objService.Sys_WriteDebug("_MakeDataDetailLine_ForeignCurrency", "调用失败")
                    Return ResultShow
                End If

#Region "生成小计行"
                If bIsSubtotal Then
                    Try
                        Dim Values = Row.Group
                        ' Subtotals are summed from the type's raw source rows, not from the
                        ' detail lines already written. Opposite-side balances of different
                        ' accounts therefore offset: an account netting 100 debit and another
                        ' netting 40 credit give a subtotal opening debit of 60 and credit 0. A
                        ' DBNull amount makes Field(Of Decimal) throw, which ends in the Catch
                        ' below.
                        Dim TSum_VouDebitFee_Before As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Before"))
                        Dim TSum_VouCreditFee_Before As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Before"))
                        Dim TSum_VouDebitFee_Current As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Current"))
                        Dim TSum_VouCreditFee_Current As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Current"))
                        Dim TSum_VouDebitFee_Last As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Last"))
                        Dim TSum_VouCreditFee_Last As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Last"))
                        ' The subtotal row is appended right after the type's detail lines, so it
                        ' follows them in StaticResultData.
                        Dim aggRow As DataRow = StaticResultData.NewRow
                        StaticResultData.Rows.Add(aggRow)
                        ' Types 0 to 4 get an asset, liability, equity, cost or profit-and-loss
                        ' subtotal label; any other type value gets an empty FinItemNo.
                        Select Case Row.FinItemType
                            Case 0
                                aggRow("FinItemNo") = "本位币资产小计"
                            Case 1
                                aggRow("FinItemNo") = "本位币负债小计"
                            Case 2
                                aggRow("FinItemNo") = "本位币权益小计"
                            Case 3
                                aggRow("FinItemNo") = "本位币成本小计"
                            Case 4
                                aggRow("FinItemNo") = "本位币损益小计"
                            Case Else
                                aggRow("FinItemNo") = ""
                        End Select
                        aggRow("FinItemType") = Row.FinItemType
                        ' Aggregate rows span several accounts and dimension values, so they carry
                        ' -1 in the code columns and empty dimension strings.
                        aggRow("FinItemCDType") = -1
                        aggRow("CurrencyType") = -1
                        aggRow("VouDepartmentNo") = ""
                        aggRow("VouSessionNo") = ""
                        aggRow("VouUserNo") = ""
                        aggRow("VouCostCenterNo") = ""
                        aggRow("VouObjectNo") = ""
                        aggRow("FinItemProjectType") = -1
                        aggRow("FeeAmount_Debit_Before") = 0
                        aggRow("FeeAmount_Credit_Before") = 0
                        ' The opening balance is netted to one side: debit 500 and credit 300 give
                        ' debit 200 and credit 0, and equal sums give 0 on both sides.
                        aggRow("VouDebitFee_Before") = If(TSum_VouDebitFee_Before > TSum_VouCreditFee_Before, Math.Abs(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before), 0D)
                        aggRow("VouCreditFee_Before") = If(TSum_VouDebitFee_Before < TSum_VouCreditFee_Before, Math.Abs(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before), 0D)
                        aggRow("FeeAmount_Debit_Current") = 0
                        aggRow("FeeAmount_Credit_Current") = 0
                        ' Period amounts stay gross, so debit 500 and credit 300 are shown as 500
                        ' and 300.
                        aggRow("VouDebitFee_Current") = TSum_VouDebitFee_Current
                        aggRow("VouCreditFee_Current") = TSum_VouCreditFee_Current
                        aggRow("FeeAmount_Debit_Last") = 0
                        aggRow("FeeAmount_Credit_Last") = 0
                        ' The closing balance is netted the same way as the opening balance.
                        aggRow("VouDebitFee_Last") = If(TSum_VouDebitFee_Last > TSum_VouCreditFee_Last, Math.Abs(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last), 0D)
                        aggRow("VouCreditFee_Last") = If(TSum_VouDebitFee_Last < TSum_VouCreditFee_Last, Math.Abs(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last), 0D)
                    Catch ex As Exception
                        Me.G_objService.Sys_WriteDebug("GETReport_BMS_ForeignCurrency", ex.Message)
                        Return ResultShow
                    End Try
                End If
#End Region
            Next
        Catch ex As Exception
            Me.G_objService.Sys_WriteDebug("GETReport_BMS_ForeignCurrency", ex.Message)
            Return ResultShow
        End Try
#End Region

#Region "生成本位币合计行"
        ' The base-currency grand total is gated by bIsSubtotal, not bIsTotal, so it appears only
        ' together with the subtotals. It sums every source row across all types and is appended
        ' after the last type's block.
        If bIsSubtotal Then
            Try
                Dim Values = From r As DataRow In All_Data.Rows
                Dim TSum_VouDebitFee_Before As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Before"))
                Dim TSum_VouCreditFee_Before As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Before"))
                Dim TSum_VouDebitFee_Current As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Current"))
                Dim TSum_VouCreditFee_Current As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Current"))
                Dim TSum_VouDebitFee_Last As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Last"))
                Dim TSum_VouCreditFee_Last As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Last"))
                Dim aggRow As DataRow = StaticResultData.NewRow
                StaticResultData.Rows.Add(aggRow)
                ' FinItemType -1 keeps this row outside every type block.
                aggRow("FinItemNo") = "本位币合计"
                aggRow("FinItemType") = -1
                aggRow("FinItemCDType") = -1
                aggRow("CurrencyType") = -1
                aggRow("VouDepartmentNo") = ""
                aggRow("VouSessionNo") = ""
                aggRow("VouUserNo") = ""
                aggRow("VouCostCenterNo") = ""
                aggRow("VouObjectNo") = ""
                aggRow("FinItemProjectType") = -1
                aggRow("FeeAmount_Debit_Before") = 0
                aggRow("FeeAmount_Credit_Before") = 0
                aggRow("VouDebitFee_Before") = If(TSum_VouDebitFee_Before > TSum_VouCreditFee_Before, Math.Abs(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before), 0D)
                aggRow("VouCreditFee_Before") = If(TSum_VouDebitFee_Before < TSum_VouCreditFee_Before, Math.Abs(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before), 0D)
                aggRow("FeeAmount_Debit_Current") = 0
                aggRow("FeeAmount_Credit_Current") = 0
                aggRow("VouDebitFee_Current") = TSum_VouDebitFee_Current
                aggRow("VouCreditFee_Current") = TSum_VouCreditFee_Current
                aggRow("FeeAmount_Debit_Last") = 0
                aggRow("FeeAmount_Credit_Last") = 0
                aggRow("VouDebitFee_Last") = If(TSum_VouDebitFee_Last > TSum_VouCreditFee_Last, Math.Abs(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last), 0D)
                aggRow("VouCreditFee_Last") = If(TSum_VouDebitFee_Last < TSum_VouCreditFee_Last, Math.Abs(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last), 0D)
            Catch ex As Exception
                ' On failure, the rows built so far are still passed to _GETReport_MatchMT, so a
                ' partial report is returned instead of an empty one, and the Total row step is
                ' skipped.
                Me.G_objService.Sys_WriteDebug("生成含辅助末及科目余额表异常", ex.Message)
                _GETReport_MatchMT(ResultShow, StaticResultData)
                Return ResultShow
            End Try
        End If
#End Region

#Region "生成科目和"
        ' The Total row uses the same sums as the grand total but is written straight into
        ' ResultShow rather than StaticResultData, so it is already in the display table when
        ' _GETReport_MatchMT runs.
        If bIsTotal Then
            Try
                Dim Values = From r As DataRow In All_Data.Rows
                Dim TSum_VouDebitFee_Before As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Before"))
                Dim TSum_VouCreditFee_Before As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Before"))
                Dim TSum_VouDebitFee_Current As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Current"))
                Dim TSum_VouCreditFee_Current As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Current"))
                Dim TSum_VouDebitFee_Last As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouDebitFee_Last"))
                Dim TSum_VouCreditFee_Last As Decimal = Values.Sum(Function(Row_T) Row_T.Field(Of Decimal)("VouCreditFee_Last"))
                Dim aggRow As DataRow = ResultShow.NewRow
                ResultShow.Rows.Add(aggRow)
                aggRow("FinItemNo") = "Total:"
                aggRow("FinItemType") = -1
                aggRow("FinItemCDType") = -1
                aggRow("CurrencyType") = -1
                aggRow("FeeAmount_Debit_Before") = 0
                aggRow("FeeAmount_Credit_Before") = 0
                ' Testing the difference against zero nets the opening balance exactly like the
                ' direct comparisons in the subtotal rows.
                aggRow("VouDebitFee_Before") = If(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before > 0, Math.Abs(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before), 0D)
                aggRow("VouCreditFee_Before") = If(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before < 0, Math.Abs(TSum_VouDebitFee_Before - TSum_VouCreditFee_Before), 0D)
                aggRow("FeeAmount_Debit_Current") = 0
                aggRow("FeeAmount_Credit_Current") = 0
                aggRow("VouDebitFee_Current") = TSum_VouDebitFee_Current
                aggRow("VouCreditFee_Current") = TSum_VouCreditFee_Current
                aggRow("FeeAmount_Debit_Last") = 0
                aggRow("FeeAmount_Credit_Last") = 0
                aggRow("VouDebitFee_Last") = If(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last > 0, Math.Abs(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last), 0D)
                aggRow("VouCreditFee_Last") = If(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last < 0, Math.Abs(TSum_VouDebitFee_Last - TSum_VouCreditFee_Last), 0D)
                aggRow("VouDepartmentNo") = ""
                aggRow("VouSessionNo") = ""
                aggRow("VouUserNo") = ""
                aggRow("VouCostCenterNo") = ""
                aggRow("VouObjectNo") = ""
                aggRow("FinItemProjectType") = -1
            Catch ex As Exception
                Me.G_objService.Sys_WriteDebug("生成含辅助末及科目余额表异常", ex.Message)
                ' RejectChanges drops the rows added to ResultShow since its last AcceptChanges,
                ' including a half-filled Total row. The report then continues with the mapping
                ' below.
                ResultShow.RejectChanges()
            End Try
        End If
#End Region

        ' Marks every row in ResultShow as unchanged before _GETReport_MatchMT is called.
        ResultShow.AcceptChanges()
        '处理映射关系
        _GETReport_MatchMT(ResultShow, StaticResultData)
        Return ResultShow
    End Function


    ''' <summary>
    ''' 编辑明细行行
    ''' </summary>
    Private Function _GETRePort_DataDetailLine_NoForeignCurrency(ByVal ResultData As DataTable,
                                                                ByVal dataSource As DataRow(),
                                                                ByVal lSubjectLeve As Integer,
                                                                ByVal bIsVouCostCenterNo As Boolean,
                                                                ByVal bIsVouObjectNo As Boolean,
                                                                ByVal bIsVouDepartmentNo As Boolean,
                                                                ByVal bIsVouSessionNo As Boolean,
                                                                ByVal bIsVouUserNo As Boolean,
                                                                ByVal bIsFinItemProjectType As Boolean,
                                                                ByVal strFinItemPrefix As String) As Boolean
        ' Writes the lines for one account type at one code level. Levels 1 to 4 map to prefix
        ' lengths 4, 6, 8 and 10, and rows are grouped by that prefix. A null target table is a
        ' failure, while an empty row set adds nothing and counts as success.
        If ResultData Is Nothing Then
            Return False
        End If
        If dataSource.Length = 0 Then
            Return True
        End If
        ' Any level outside 1 to 4 leaves the length at 0.
        Dim iSubjectLen As Integer = 0
        '计算应有的科目长度
        Select Case lSubjectLeve - 1
            Case 0
                iSubjectLen = 4
            Case 1
                iSubjectLen = 6
            Case 2
                iSubjectLen = 8
            Case 3
                iSubjectLen = 10
        End Select

        ' A length of 0 writes each account under its own code. Because level 5 maps to 0, this is
        ' also where the recursion stops.
        If iSubjectLen <= 0 Then
            '科目级次 Return FullDetailLine
            Return _GETRePort_FullDetailLine_NoForeignCurrency(ResultData, dataSource, bIsVouCostCenterNo,
                                                               bIsVouObjectNo, bIsVouDepartmentNo, bIsVouSessionNo, bIsVouUserNo, bIsFinItemProjectType, strFinItemPrefix, True, "")
        End If

        Try
            ' Left cuts each code to the prefix length, and MaxLen records the longest full code
            ' in the group, which shows whether the group holds codes deeper than this level. A
            ' code shorter than the prefix stays whole and so forms its own group.
            Dim Query_01 = (From r In dataSource
                            Group r By
                                    FinItemNo = Left(r("FinItemNo"), iSubjectLen) Into MaxLen = Max(Len(r("FinItemNo").ToString())), Group)

            For Each Row In Query_01
                If Row.MaxLen > iSubjectLen Then
                    ' The parent line is written before recursing, so each summed prefix line
                    ' comes before its deeper lines in ResultData. Passing bIsSubLeve False
                    ' reports every row of the group under the prefix code.
                    If Not _GETRePort_FullDetailLine_NoForeignCurrency(ResultData,
                                                                       Row.Group.ToArray,
                                                                       bIsVouCostCenterNo,
                                                                       bIsVouObjectNo,
                                                                       bIsVouDepartmentNo,
                                                                       bIsVouSessionNo,
                                                                       bIsVouUserNo,
                                                                       bIsFinItemProjectType,
                                                                       strFinItemPrefix,
                                                                       False,
                                                                       Row.FinItemNo) Then
                        ' A False from any nested call travels up to the caller, which then
                        ' abandons the report.
                        Return False
                    End If
                    ' The same rows are passed one level down, so their amounts appear both in
                    ' this parent line and in the lines beneath it.
                    If Not _GETRePort_DataDetailLine_NoForeignCurrency(ResultData,
                                                                       Row.Group.ToArray,
                                                                       lSubjectLeve + 1,
                                                                       bIsVouCostCenterNo,
                                                                       bIsVouObjectNo,
                                                                       bIsVouDepartmentNo,
                                                                       bIsVouSessionNo,
                                                                       bIsVouUserNo,
                                                                       bIsFinItemProjectType,
                                                                       strFinItemPrefix) Then
                        Return False
                    End If
                Else
                    '编辑明细行
                    If Not _GETRePort_FullDetailLine_NoForeignCurrency(ResultData,
                                                                       Row.Group.ToArray,
                                                                       bIsVouCostCenterNo,
                                                                       bIsVouObjectNo,
                                                                       bIsVouDepartmentNo,
                                                                       bIsVouSessionNo,
                                                                       bIsVouUserNo,
                                                                       bIsFinItemProjectType,
                                                                       strFinItemPrefix,
                                                                       True,
                                                                       "") Then
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
            ' Exceptions raised while grouping are logged and reported as False instead of being
            ' thrown.
            Me.G_objService.Sys_WriteDebug("_GETRePort_DataDetailLine", ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sums rows into one output line for each distinct mix of account code, type, debit/credit
    ''' type and the dimensions switched on by the flags. With bIsSubLeve True each row keeps its
    ''' own FinItemNo; with False all rows are reported under strFinItemNo. Returns False only for a
    ''' null table or an exception.
    ''' </summary>
    Private Function _GETRePort_FullDetailLine_NoForeignCurrency(ByVal ResultData As DataTable,
                                                                 ByVal dataSource As DataRow(),
                                                                 ByVal bIsVouCostCenterNo As Boolean,
                                                                 ByVal bIsVouObjectNo As Boolean,
                                                                 ByVal bIsVouDepartmentNo As Boolean,
                                                                 ByVal bIsVouSessionNo As Boolean,
                                                                 ByVal bIsVouUserNo As Boolean,
                                                                 ByVal bIsFinItemProjectType As Boolean,
                                                                 ByVal strFinItemPrefix As String,
                                                                 ByVal bIsSubLeve As Boolean,
                                                                 ByVal strFinItemNo As String) As Boolean
        If ResultData Is Nothing Then
            Return False
        End If
        If dataSource.Length = 0 Then
            Return True
        End If
        Try
            ' A switched-off dimension becomes a constant ("" or -1) in the key, so it does not
            ' split groups. Two rows for one account that differ only in department give one line
            ' when bIsVouDepartmentNo is False and two lines when it is True.
            Dim Query_01 = (From r In dataSource
                            Group r By _
                                    FinItemNo = If(bIsSubLeve, r("FinItemNo").ToString(), strFinItemNo), _
                                    FinItemType = CInt(r("FinItemType")), _
                                    FinItemCDType = CInt(r("FinItemCDType")), _
                                    VouDepartmentNo = If(bIsVouDepartmentNo, r("VouDepartmentNo").ToString(), ""), _
                                    VouSessionNo = If(bIsVouSessionNo, r("VouSessionNo").ToString(), ""), _
                                    VouUserNo = If(bIsVouUserNo, r("VouUserNo").ToString(), ""), _
                                    VouCostCenterNo = If(bIsVouCostCenterNo, r("VouCostCenterNo").ToString(), ""), _
                                    VouObjectNo = If(bIsVouObjectNo, r("VouObjectNo").ToString(), ""), _
                                    FinItemProjectType = If(bIsFinItemProjectType, CInt(r("FinItemProjectType")), -1) _
                            Into Group, _
                                    VouDebitFee_Before = Sum(r.Field(Of Decimal)("VouDebitFee_Before")), _
                                    VouCreditFee_Before = Sum(r.Field(Of Decimal)("VouCreditFee_Before")), _
                                    VouDebitFee_Current = Sum(r.Field(Of Decimal)("VouDebitFee_Current")), _
                                    VouCreditFee_Current = Sum(r.Field(Of Decimal)("VouCreditFee_Current")), _
                                    VouDebitFee_Last = Sum(r.Field(Of Decimal)("VouDebitFee_Last")), _
                                    VouCreditFee_Last = Sum(r.Field(Of Decimal)("VouCreditFee_Last")))
            For Each Row In Query_01
                Dim aggRow As DataRow = ResultData.NewRow
                ResultData.Rows.Add(aggRow)
                ' strFinItemPrefix is placed in front of the code; the callers in this class pass
                ' an empty prefix.
                aggRow("FinItemNo") = String.Format("{0}{1}", strFinItemPrefix, Row.FinItemNo)
                aggRow("FinItemType") = Row.FinItemType
                aggRow("FinItemCDType") = Row.FinItemCDType
                ' Every line here gets currency type -1 and zero FeeAmount columns; only the Vou
                ' amount columns carry values.
                aggRow("CurrencyType") = -1
                aggRow("VouDepartmentNo") = Row.VouDepartmentNo
                aggRow("VouSessionNo") = Row.VouSessionNo
                aggRow("VouUserNo") = Row.VouUserNo
                aggRow("VouCostCenterNo") = Row.VouCostCenterNo
                aggRow("VouObjectNo") = Row.VouObjectNo
                aggRow("FinItemProjectType") = Row.FinItemProjectType
                aggRow("FeeAmount_Debit_Before") = 0
                aggRow("FeeAmount_Credit_Before") = 0
                ' The group's opening balance is netted: a debit sum of 80 and a credit sum of 120
                ' give debit 0 and credit 40.
                aggRow("VouDebitFee_Before") = If(Row.VouDebitFee_Before > Row.VouCreditFee_Before, Math.Abs(Row.VouDebitFee_Before - Row.VouCreditFee_Before), 0D)
                aggRow("VouCreditFee_Before") = If(Row.VouDebitFee_Before < Row.VouCreditFee_Before, Math.Abs(Row.VouDebitFee_Before - Row.VouCreditFee_Before), 0D)
                aggRow("FeeAmount_Debit_Current") = 0
                aggRow("FeeAmount_Credit_Current") = 0
                ' Period sums stay gross on both sides.
                aggRow("VouDebitFee_Current") = Row.VouDebitFee_Current
                aggRow("VouCreditFee_Current") = Row.VouCreditFee_Current
                aggRow("FeeAmount_Debit_Last") = 0
                aggRow("FeeAmount_Credit_Last") = 0
                ' The closing balance is netted like the opening balance.
                aggRow("VouDebitFee_Last") = If(Row.VouDebitFee_Last > Row.VouCreditFee_Last, Math.Abs(Row.VouDebitFee_Last - Row.VouCreditFee_Last), 0D)
                aggRow("VouCreditFee_Last") = If(Row.VouDebitFee_Last < Row.VouCreditFee_Last, Math.Abs(Row.VouDebitFee_Last - Row.VouCreditFee_Last), 0D)
            Next
        Catch ex As Exception
            ' An exception, for example from CInt on a non-numeric type column or from a DBNull
            ' amount, is logged and returned as False. Lines added before the failure stay in
            ' ResultData.
            Me.G_objService.Sys_WriteDebug("编辑明细行异常 _MakeDataDetailLine_ForeignCurrency NoSubLeve Query_1", ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns the trimmed ProfitCenterNameC of the first MTProfitCenter row whose ProfitCenterNo
    ''' equals SessionNo, or an empty string when no row matches.
    ''' </summary>
    Public Function GetSessionName(ByVal SessionNo As String) As String
        ' An empty number returns at once without querying.
        If SessionNo = "" Then
            Return ""
        End If
        ' Single quotes in the number are doubled so the value stays within the SQL string
        ' literal.
        Dim strSql As String = "select ProfitCenterNameC from MTProfitCenter where ProfitCenterNo='" & SessionNo.Replace("'", "''") & "'"
        Dim DataTemp As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strSql, False)
        If DataTemp.Rows.Count > 0 Then
            Return Trim(DataTemp.Rows(0)("ProfitCenterNameC").ToString())
        End If
        Return ""
    End Function

#End Region


End Class
