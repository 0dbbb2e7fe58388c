' Fills a report table from voucher lines: each line gets display names looked up in place of its
' codes, amounts formatted as text, and a list of every subject posted in its voucher. Distinct
' non-blank codes are first gathered from the basic table and passed to the GET_ helpers, so each
' lookup table holds only the keys in use. A chain of left group joins attaches those lookups to
' every line. A second grouping per voucher number and type collects the subjects, and a final
' loop copies each line into the result and overwrites the looked-up and amount columns. The basic
' table is emptied at the end, so callers must not read it afterwards.
Partial Public Class FunReport

#Region "发生额序时账:发生额序时账"
    ''' <summary>
    ''' Both tables must be non-null or nothing happens. The result table needs every column
    ''' imported from the basic rows plus FinItemName_Opposite, and these columns must accept the
    ''' formatted strings written below.
    ''' </summary>
    Private Sub _GETReport_BMS_MatchMT_SubjectDetail(ByVal dataSource_Result As DataTable, ByVal dataSource_Basic As DataTable)
        If dataSource_Result Is Nothing Then Exit Sub
        If dataSource_Basic Is Nothing Then Exit Sub

        ' Trimmed codes with blanks dropped and duplicates removed, so each GET_ call below
        ' receives one entry per code actually used.
        Dim str_FinItem = (From row As DataRow In dataSource_Basic.Rows
                           Where G_objService.SB_MyTrim(row("FinItemNo")) <> ""
                           Select G_objService.SB_MyTrim(row("FinItemNo"))).Distinct

        Dim str_Department = (From row As DataRow In dataSource_Basic.Rows
                              Where G_objService.SB_MyTrim(row("VouDepartment")) <> ""
                              Select G_objService.SB_MyTrim(row("VouDepartment"))).Distinct

        Dim str_Section = (From row As DataRow In dataSource_Basic.Rows
                           Where G_objService.SB_MyTrim(row("VouSection")) <> ""
                           Select G_objService.SB_MyTrim(row("VouSection"))).Distinct

        Dim str_Employee = (From row As DataRow In dataSource_Basic.Rows
                            Where G_objService.SB_MyTrim(row("VouUser")) <> ""
                            Select G_objService.SB_MyTrim(row("VouUser"))).Distinct

        Dim str_ProfitCenter = (From row As DataRow In dataSource_Basic.Rows
                                Where G_objService.SB_MyTrim(row("VouCostObject")) <> ""
                                Select G_objService.SB_MyTrim(row("VouCostObject"))).Distinct

        Dim str_Object = (From row As DataRow In dataSource_Basic.Rows
                          Where G_objService.SB_MyTrim(row("VouObject")) <> ""
                          Select G_objService.SB_MyTrim(row("VouObject"))).Distinct


        ' ToArray runs the deferred distinct queries here, before any lookup is fetched.
        Dim dbt_FinItem = GET_MTFinItem(str_FinItem.ToArray)
        Dim dbt_Const61 = GET_Const(61)
        Dim dbt_Const7100213 = GET_Const(7100213)
        Dim dbt_Department = GET_MTDepartment(str_Department.ToArray)
        Dim dbt_Section = GET_MTSection(str_Section.ToArray)
        Dim dbt_Employee = GET_MTEmployee(str_Employee.ToArray)
        Dim dbt_ProfitCenter = GET_MTProfitCenter(str_ProfitCenter.ToArray)
        Dim dbt_Object = GET_MTObject(str_Object.ToArray)

        ' Each Group Join acts as a left join: a line with no matching lookup row is kept and its
        ' name becomes "". Currency is compared numerically with the text of IdentName from its
        ' sixth character on, and VouProject with IdentName from its ninth character on. For
        ' example, an IdentName whose tail from character six reads "3" matches Currency 3. Where
        ' a code has several matches, FirstOrDefault keeps the first.
        Dim join_Result = From row_Basic As DataRow In dataSource_Basic.Rows
                          Group Join row_FinItem In dbt_FinItem.AsEnumerable
                              On G_objService.SB_MyTrim(row_Basic("FinItemNo")) Equals G_objService.SB_MyTrim(row_FinItem("FinItemNo"))
                          Into G_row_FinItem = Group
                          Group Join row_Const61 As DataRow In dbt_Const61.Rows
                              On G_objService.SB_MyVal(row_Basic("Currency")) Equals G_objService.SB_MyVal(Mid(G_objService.SB_MyObj2Str(row_Const61("IdentName")), 6))
                          Into G_row_Const61 = Group
                          Group Join row_Department In dbt_Department.AsEnumerable
                              On G_objService.SB_MyTrim(row_Basic("VouDepartment")) Equals G_objService.SB_MyTrim(row_Department("DepNo"))
                          Into G_row_Department = Group
                          Group Join row_Section In dbt_Section.AsEnumerable
                              On G_objService.SB_MyTrim(row_Basic("VouSection")) Equals G_objService.SB_MyTrim(row_Section("SectionNo"))
                          Into G_row_Section = Group
                          Group Join row_Employee In dbt_Employee.AsEnumerable
                              On G_objService.SB_MyTrim(row_Basic("VouUser")) Equals G_objService.SB_MyTrim(row_Employee("UserID"))
                          Into G_row_Employee = Group
                          Group Join row_ProfitCenter In dbt_ProfitCenter.AsEnumerable
                              On G_objService.SB_MyTrim(row_Basic("VouCostObject")) Equals G_objService.SB_MyTrim(row_ProfitCenter("ProfitCenter"))
                          Into G_row_ProfitCenter = Group
                          Group Join row_Object In dbt_Object.AsEnumerable
                              On G_objService.SB_MyTrim(row_Basic("VouObject")) Equals G_objService.SB_MyTrim(row_Object("ObjNo"))
                          Into G_row_Object = Group
                          Group Join row_Const7100213 In dbt_Const7100213.AsEnumerable
                              On G_objService.SB_MyVal(row_Basic("VouProject")) Equals G_objService.SB_MyVal(Mid(G_objService.SB_MyObj2Str(row_Const7100213("IdentName")), 9))
                          Into G_row_Const7100213 = Group
                          Select row = row_Basic,
                                 FinItemNo = G_objService.SB_MyTrim(row_Basic("FinItemNo")),
                                 FinItemName = If((From row_Item In G_row_FinItem Select G_objService.SB_MyTrim(row_Item("FinItemName"))).FirstOrDefault, ""),
                                 VouChkType = G_objService.SB_MyVal(row_Basic("VouChkType")),
                                 VouChkNo = G_objService.SB_MyTrim(row_Basic("VouChkNo")),
                                 Currency = If((From row_Item In G_row_Const61 Select G_objService.SB_MyObj2Str(row_Item("ShortName"))).FirstOrDefault, ""),
                                 VouDepartment = If((From row_Item In G_row_Department Select G_objService.SB_MyTrim(G_objService.SB_MyObj2Str(row_Item("DepName")))).FirstOrDefault, ""),
                                 VouSession = If((From row_Item In G_row_Section Select G_objService.SB_MyTrim(G_objService.SB_MyObj2Str(row_Item("SectionName")))).FirstOrDefault, ""),
                                 VouUser = If((From row_Item In G_row_Employee Select G_objService.SB_MyTrim(G_objService.SB_MyObj2Str(row_Item("UserName")))).FirstOrDefault, ""),
                                 VouCostObject = If((From row_Item In G_row_ProfitCenter Select G_objService.SB_MyTrim(G_objService.SB_MyObj2Str(row_Item("PrfcName")))).FirstOrDefault, ""),
                                 VouObject = If((From row_Item In G_row_Object Select G_objService.SB_MyTrim(G_objService.SB_MyObj2Str(row_Item("ObjName")))).FirstOrDefault, ""),
                                 VouProject = If((From row_Item In G_row_Const7100213 Select G_objService.SB_MyObj2Str(row_Item("ShortName"))).FirstOrDefault, "")

        ' Lines with a blank subject are left out. The rest are grouped by voucher number and
        ' type, and Distinct keeps each subject number/name pair once per voucher. For example, a
        ' voucher with three lines on 1001 and one on 2202 gives the two pairs 1001 and 2202.
        Dim group_Result = From item_Result In join_Result
                           Where item_Result.FinItemNo <> ""
                           Group FinItemNo = item_Result.FinItemNo, FinItemName = item_Result.FinItemName By VouChkNo = item_Result.VouChkNo, VouChkType = item_Result.VouChkType
                           Into Distinct()

        ' Every joined line, including those with a blank subject, is paired with its voucher's
        ' group. Because group_Result is keyed by the same number and type, at most one group
        ' matches.
        Dim group_Result_2 = From obj_Q1 In join_Result
                             Group Join item_Opposite In group_Result
                                 On obj_Q1.VouChkNo Equals item_Opposite.VouChkNo And obj_Q1.VouChkType Equals item_Opposite.VouChkType
                             Into FinItemName_Opposite = Group

        ' The queries are deferred and run only here, so join_Result is evaluated again through
        ' group_Result. The basic table must therefore stay intact until this loop ends.
        For Each item_Result In group_Result_2
            ' ImportRow adds a copy of the source row, so the last row of the result is the one
            ' just added and edited through the With block.
            dataSource_Result.ImportRow(item_Result.obj_Q1.row)
            With dataSource_Result.Rows(dataSource_Result.Rows.Count - 1)
                .Item("Currency") = item_Result.obj_Q1.Currency
                .Item("VouDepartment") = item_Result.obj_Q1.VouDepartment
                .Item("VouSession") = item_Result.obj_Q1.VouSession
                .Item("VouUser") = item_Result.obj_Q1.VouUser
                .Item("VouCostObject") = item_Result.obj_Q1.VouCostObject
                .Item("VouObject") = item_Result.obj_Q1.VouObject
                .Item("VouProject") = item_Result.obj_Q1.VouProject
                ' The "N" format gives a culture-dependent number with group separators and two
                ' decimals. Under en-US, for example, 1234.5 becomes "1,234.50".
                .Item("Original_Debit") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Original_Debit")))
                .Item("Original_Credit") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Original_Credit")))
                .Item("Local_Debit") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Local_Debit")))
                .Item("Local_Credit") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Local_Credit")))

                .Item("Original_Debit_Balance") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Original_Debit_Balance")))
                .Item("Original_Credit_Balance") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Original_Credit_Balance")))
                .Item("Local_Debit_Balance") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Local_Debit_Balance")))
                .Item("Local_Credit_Balance") = String.Format("{0:N}", G_objService.SB_MyVal(.Item("Local_Credit_Balance")))
                ' Pairs are appended as number(name) with no separator, and the line's own subject
                ' is included. For example, the voucher above yields "1001(Cash)2202(Payables)".
                ' The text is added to whatever the imported row already holds in that column.
                For Each item_Opposite In item_Result.FinItemName_Opposite
                    For Each item_Opposite_2 In item_Opposite.Distinct
                        .Item("FinItemName_Opposite") &= item_Opposite_2.FinItemNo & "(" & item_Opposite_2.FinItemName & ")"
                    Next
                Next
            End With
        Next
        ' Marks the imported and edited rows as unchanged.
        dataSource_Result.AcceptChanges()
        ' Emptying the basic table is safe only here, after the deferred queries have finished and
        ' the rows have been copied into the result.
        dataSource_Basic.Clear()
        dataSource_Basic.AcceptChanges()

    End Sub
#End Region

End Class
