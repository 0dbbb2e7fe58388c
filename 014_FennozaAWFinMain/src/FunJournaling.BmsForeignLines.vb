' Builds foreign-currency report lines in a DataTable from journal detail rows, arranged as a tree
' of account-number prefixes. The level method cuts each FinItemNo to a prefix length set by the
' subject level. For each prefix that still has longer numbers under it, it writes a summary line
' and then recurses one level deeper on that prefix's rows. Prefixes with nothing longer under
' them get detail lines keyed by the full number. All lines are produced by the full-detail
' method, which groups rows, sums twelve amount columns, nets the opening and closing pairs, and
' appends one result row per group, so summary lines land in ResultData before their children. The
' methods share only ResultData, and each reports failure as False after logging through
' G_objService.
Imports CalvoBex
Imports AWSysPrevlige

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' Returns True when every line for dataSource and its sub-levels was appended, and False on a
    ''' missing table or any failure further down the recursion. lSubjectLeve picks how many leading
    ''' characters of FinItemNo form one tree node. The flags and prefix pass unchanged to every
    ''' deeper call.
    ''' </summary>
    Private Function _GETRePort_DataDetailLine_ForeignCurrency(ByVal ResultData As DataTable, ByVal dataSource() As DataRow,
                                     ByVal lSubjectLeve As Integer,
                                      ByVal bIsVouCostCenterNo As Boolean,
                                      ByVal bIsVouObjectNo As Boolean,
                                      ByVal bIsVouDepartmentNo As Boolean,
                                      ByVal bIsVouSessionNo As Boolean,
                                      ByVal bIsVouUserNo As Boolean,
                                      ByVal bIsFinItemProjectType As Boolean,
                                      ByVal strFinItemPrefix As String) As Boolean

        ' Without a target table there is nowhere to append lines, so this counts as failure,
        ' unlike empty input.
        If ResultData Is Nothing Then

            Return False

        End If

        ' An empty slice is not an error: it ends a recursion branch with nothing to write.
        If dataSource.Length = 0 Then

            Return True

        End If

        Dim lFillLeve As Integer = 0

        ' Levels 1 to 4 map to prefix lengths 4, 6, 8 and 10, two characters per level. Any other
        ' level, including 5 reached by recursion, leaves lFillLeve at 0.
        Select Case lSubjectLeve

            Case 1

                lFillLeve = 4

            Case 2

                lFillLeve = 6

            Case 3

                lFillLeve = 8

            Case 4

                lFillLeve = 10

            ' Unmapped levels keep lFillLeve at 0, which sends the input to the Else branch below
            ' as plain detail lines.
            Case Else

        End Select

        If lFillLeve > 0 Then

            Try

                ' Groups by the prefix and by FinItemCDType, so rows sharing a prefix but
                ' differing in that type become separate nodes. Substring throws for a FinItemNo
                ' shorter than lFillLeve, and the Catch below turns that into False. MaxLen shows
                ' whether any row in the group goes deeper than the prefix.
                Dim Query = From row As DataRow In dataSource
                            Group By key = New With {Key .FinItemNo = row("FinItemNo").ToString().Substring(0, lFillLeve),
                                                 Key .FinItemCDType = CType(row("FinItemCDType"), Integer)} _
                                          Into Group
                            Select FinItemNo = key.FinItemNo,
                               FinItemCDType = key.FinItemCDType,
                            MaxLen = Group.Max(Function(c)
                                                   ' The length of the full, untrimmed account number,
                                                   ' so the group maximum tells whether a deeper level
                                                   ' exists.
                                                   Return c("FinItemNo").ToString().Length
                                               End Function),
                               Group

                For Each row In Query

                    If row.MaxLen > lFillLeve Then

                        ' bIsSubLeve False with the prefix as strFinItemNo collapses the whole
                        ' group into one line numbered by the prefix. It is appended before the
                        ' recursive call so the parent precedes its children in ResultData.
                        If Not _GETRePort_FullDetailLine_ForeignCurrency(ResultData,
                                                           row.Group.ToArray(),
                                                           bIsVouCostCenterNo,
                                                          bIsVouObjectNo,
                                                          bIsVouDepartmentNo,
                                                          bIsVouSessionNo,
                                                          bIsVouUserNo,
                                                          bIsFinItemProjectType,
                                                           strFinItemPrefix,
                                                               False,
                                                                row.FinItemNo) Then

                            Return False

                        End If

                        ' Recursion on this group alone, one level deeper, so each subtree only
                        ' sees its own rows. Every row passed down must be at least two characters
                        ' longer than the current prefix, or the deeper Substring throws.
                        If Not _GETRePort_DataDetailLine_ForeignCurrency(ResultData,
                                                           row.Group.ToArray(),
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

                        ' Leaf groups: bIsSubLeve True keeps each row's own FinItemNo, so distinct
                        ' full numbers under one prefix stay on separate lines.
                        If Not _GETRePort_FullDetailLine_ForeignCurrency(ResultData,
                                                           row.Group.ToArray(),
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

                ' Exceptions from this level's query or loop end up here. A failure inside a
                ' deeper call is logged there and arrives here only as False. Lines appended
                ' before the failure stay in ResultData.
                G_objService.Sys_WriteDebug("_GETRePort_DataDetailLine",
                                                ex.Message)

                Return False

            End Try

        Else

            ' No prefix level applies, so the whole input is written as detail lines and that
            ' result is returned directly.
            Return _GETRePort_FullDetailLine_ForeignCurrency(ResultData,
                                                           dataSource,
                                                           bIsVouCostCenterNo,
                                                          bIsVouObjectNo,
                                                          bIsVouDepartmentNo,
                                                          bIsVouSessionNo,
                                                          bIsVouUserNo,
                                                          bIsFinItemProjectType,
                                                           strFinItemPrefix,
                                                           True,
                                                            "")

        End If

        ' Reached only after every group at this level and below succeeded.
        Return True

    End Function

    ''' <summary>
    ''' Appends one ResultData row per distinct combination of account, type, currency and the
    ''' enabled dimension columns. When bIsSubLeve is False, strFinItemNo replaces each row's
    ''' FinItemNo, so the rows differ only in the other keys.
    ''' </summary>
    Private Function _GETRePort_FullDetailLine_ForeignCurrency(ByVal ResultData As DataTable, ByVal dataSource() As DataRow,
                                     ByVal bIsVouCostCenterNo As Boolean,
                                      ByVal bIsVouObjectNo As Boolean,
                                      ByVal bIsVouDepartmentNo As Boolean,
                                      ByVal bIsVouSessionNo As Boolean,
                                      ByVal bIsVouUserNo As Boolean,
                                      ByVal bIsFinItemProjectType As Boolean,
                                      ByVal strFinItemPrefix As String,
                            ByVal bIsSubLeve As Boolean,
                                 ByVal strFinItemNo As String) As Boolean

        ' Same guard as the level method: no table means failure, while empty input below means
        ' nothing to do.
        If ResultData Is Nothing Then

            Return False

        End If

        If dataSource.Length = 0 Then

            Return True

        End If

        Try

            ' A dimension whose flag is off gets the constant "" or 0 in the key, so it never
            ' splits groups and its result column is written blank or zero. FinItemType,
            ' FinItemCDType and CurrencyType always take part in the grouping.
            Dim NoSubLeveQuery = From row In dataSource
                                       Group By key = New With {
                                                    Key .FinItemNo = If(bIsSubLeve = True, row.Field(Of String)("FinItemNo"), strFinItemNo),
                                                    Key .FinItemType = CType(row.Field(Of Object)("FinItemType"), Integer),
                                                    Key .FinItemCDType = CType(row.Field(Of Object)("FinItemCDType"), Integer),
                                                    Key .CurrencyType = CType(row.Field(Of Object)("CurrencyType"), Integer),
                                                        Key .VouDepartmentNo = If(bIsVouDepartmentNo = True, row.Field(Of String)("VouDepartmentNo"), ""),
                                                    Key .VouSessionNo = If(bIsVouSessionNo = True, row.Field(Of String)("VouSessionNo"), ""),
                                                    Key .VouUserNo = If(bIsVouUserNo = True, row.Field(Of String)("VouUserNo"), ""),
                                                    Key .VouCostCenterNo = If(bIsVouCostCenterNo = True, row.Field(Of String)("VouCostCenterNo"), ""),
                                                    Key .VouObjectNo = If(bIsVouObjectNo = True, row.Field(Of String)("VouObjectNo"), ""),
                                                  Key .FinItemProjectType = If(bIsFinItemProjectType = True, CType(row.Field(Of Object)("FinItemProjectType"), Integer), 0)
                                  } _
                                            Into Group
                                   Select FinItemNo = key.FinItemNo,
                                                        FinItemType = key.FinItemType,
                                                        FinItemCDType = key.FinItemCDType,
                                                        CurrencyType = key.CurrencyType,
                                                        VouDepartmentNo = key.VouDepartmentNo,
                                                        VouSessionNo = key.VouSessionNo,
                                                        VouUserNo = key.VouUserNo,
                                                        VouCostCenterNo = key.VouCostCenterNo,
                                                        VouObjectNo = key.VouObjectNo,
                                                       FinItemProjectType = key.FinItemProjectType,
                                                       Group,
                                                        FeeAmount_Debit_Before = Group.Sum(Function(c As DataRow)
                                                                                          ' Each sum converts through CDec, so a DBNull amount
                                                                                          ' throws InvalidCastException, and the Catch below
                                                                                          ' reports it as False.
                                                                                          Return CDec(c("FeeAmount_Debit_Before"))
                                                                                      End Function),
                                                        FeeAmount_Credit_Before = Group.Sum(Function(c As DataRow)
                                                                                           Return CDec(c("FeeAmount_Credit_Before"))
                                                                                       End Function),
                                                    VouDebitFee_Before = Group.Sum(Function(c As DataRow)
                                                                                       Return CDec(c("VouDebitFee_Before"))
                                                                                   End Function),
                                                        VouCreditFee_Before = Group.Sum(Function(c As DataRow)
                                                                                        Return CDec(c("VouCreditFee_Before"))
                                                                                    End Function),
                                                    FeeAmount_Debit_Current = Group.Sum(Function(c As DataRow)
                                                                                        Return CDec(c("FeeAmount_Debit_Current"))
                                                                                    End Function),
                                                    FeeAmount_Credit_Current = Group.Sum(Function(c As DataRow)
                                                                                         Return CDec(c("FeeAmount_Credit_Current"))
                                                                                     End Function),
                                                        VouDebitFee_Current = Group.Sum(Function(c As DataRow)
                                                                                        Return CDec(c("VouDebitFee_Current"))
                                                                                    End Function),
                                                        VouCreditFee_Current = Group.Sum(Function(c As DataRow)
                                                                                         Return CDec(c("VouCreditFee_Current"))
                                                                                     End Function),
                                                        FeeAmount_Debit_Last = Group.Sum(Function(c As DataRow)
                                                                                       Return CDec(c("FeeAmount_Debit_Last"))
                                                                                   End Function),
                                                        FeeAmount_Credit_Last = Group.Sum(Function(c As DataRow)
                                                                                        Return CDec(c("FeeAmount_Credit_Last"))
                                                                                    End Function),
                                                    VouDebitFee_Last = Group.Sum(Function(c As DataRow)
                                                                                     Return CDec(c("VouDebitFee_Last"))
                                                                                 End Function),
                                                        VouCreditFee_Last = Group.Sum(Function(c As DataRow)
                                                                                      Return CDec(c("VouCreditFee_Last"))
                                                                                  End Function)

            ' ResultData must already have every column written below. A missing column throws and
            ' is reported as False.
            For Each row In NoSubLeveQuery

                ' The row is added to the table before its fields are set, so a failure in the
                ' middle of the assignments leaves a partly filled row in ResultData.
                Dim resRow As DataRow = ResultData.NewRow()

                ResultData.Rows.Add(resRow)

                ' The prefix is glued directly in front of the account number. With bIsSubLeve
                ' False this number is the summary prefix passed in.
                resRow("FinItemNo") = String.Format("{0}{1}", strFinItemPrefix, row.FinItemNo)
                resRow("FinItemType") = row.FinItemType
                resRow("FinItemCDType") = row.FinItemCDType
                resRow("CurrencyType") = row.CurrencyType
                resRow("VouDepartmentNo") = row.VouDepartmentNo
                resRow("VouSessionNo") = row.VouSessionNo
                resRow("VouUserNo") = row.VouUserNo
                resRow("VouCostCenterNo") = row.VouCostCenterNo
                resRow("VouObjectNo") = row.VouObjectNo
                resRow("FinItemProjectType") = row.FinItemProjectType
                ' Opening balances are netted: only the larger side keeps the difference and the
                ' other gets 0. Example: debit 500 and credit 200 give debit 300 and credit 0, and
                ' equal sides give 0 on both.
                resRow("FeeAmount_Debit_Before") = If(row.FeeAmount_Debit_Before > row.FeeAmount_Credit_Before, Math.Abs(row.FeeAmount_Debit_Before - row.FeeAmount_Credit_Before), 0)
                resRow("FeeAmount_Credit_Before") = If(row.FeeAmount_Debit_Before < row.FeeAmount_Credit_Before, Math.Abs(row.FeeAmount_Debit_Before - row.FeeAmount_Credit_Before), 0)
                resRow("VouDebitFee_Before") = If(row.VouDebitFee_Before > row.VouCreditFee_Before, Math.Abs(row.VouDebitFee_Before - row.VouCreditFee_Before), 0)
                resRow("VouCreditFee_Before") = If(row.VouDebitFee_Before < row.VouCreditFee_Before, Math.Abs(row.VouDebitFee_Before - row.VouCreditFee_Before), 0)
                ' Current-period movements are written as gross sums on both sides, not netted.
                resRow("FeeAmount_Debit_Current") = row.FeeAmount_Debit_Current
                resRow("FeeAmount_Credit_Current") = row.FeeAmount_Credit_Current
                resRow("VouDebitFee_Current") = row.VouDebitFee_Current
                resRow("VouCreditFee_Current") = row.VouCreditFee_Current
                ' Closing balances are netted the same way as opening ones, so each pair shows at
                ' most one non-zero side.
                resRow("FeeAmount_Debit_Last") = If(row.FeeAmount_Debit_Last > row.FeeAmount_Credit_Last, Math.Abs(row.FeeAmount_Debit_Last - row.FeeAmount_Credit_Last), 0)
                resRow("FeeAmount_Credit_Last") = If(row.FeeAmount_Debit_Last < row.FeeAmount_Credit_Last, Math.Abs(row.FeeAmount_Debit_Last - row.FeeAmount_Credit_Last), 0)
                resRow("VouDebitFee_Last") = If(row.VouDebitFee_Last > row.VouCreditFee_Last, Math.Abs(row.VouDebitFee_Last - row.VouCreditFee_Last), 0)
                resRow("VouCreditFee_Last") = If(row.VouDebitFee_Last < row.VouCreditFee_Last, Math.Abs(row.VouDebitFee_Last - row.VouCreditFee_Last), 0)

            Next

        Catch ex As Exception

            ' Catches conversion and column errors from the grouping and from filling the rows. It
            ' logs the message and returns False, which the calling level passes upward unchanged.
            G_objService.Sys_WriteDebug("编辑明细行异常 _MakeDataDetailLine_ForeignCurrency NoSubLeve Query_1",
                                                ex.Message)

            Return False

        End Try

        ' True once one line per group has been appended.
        Return True

    End Function

End Class
