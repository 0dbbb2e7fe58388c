' Provides the row-level pieces for journal processing: one method that copies source rows into a
' journal table and swaps certain date values for fixed labels, a set of predicate classes, and a
' set of grouping-key selectors. Each predicate class holds an index into a reference table,
' reached either directly or through its Outer object. Every predicate takes one candidate row and
' returns whether its columns agree with that single reference row. The reference table and
' RowIndex must be assigned before a predicate is called, and the index is read on every call, so
' changing it retargets the same instance. The key selectors turn a row into a composite key whose
' parts can be switched off by flags.
Imports CalvoBex.SysBaseCargo
Imports LanleTec
Imports CalvoBex
Imports AWSysPrevlige
Imports DorneZo
Partial Public Class FunJournaling
    Inherits SvcHBill
    Partial Friend Class bb
        ''' <summary>
        ''' Target table for AddJournalRow; it must already have every column written there before
        ''' the first call.
        ''' </summary>
        Public afi As DataTable
        ''' <summary>
        ''' Copies one source row into afi, converting amounts to numbers and everything else to
        ''' text.
        ''' </summary>
        Public Sub AddJournalRow(ByVal orow As DataRow)
            Dim newRow As DataRow
            Dim tempFieldValue As String = ""
            tempFieldValue = orow("VoucherDate")
            ' Only the last two characters of VoucherDate are tested; Val yields 0 for non-numeric
            ' text, so "2021-03-00" and a value ending in letters both take the third label, while
            ' "2021-03-32" takes the first and other values are kept as they are.
            If Val(Right(tempFieldValue, 2)) = 32 Then
                tempFieldValue = "本月累计"
            ElseIf Val(Right(tempFieldValue, 2)) = 33 Then
                tempFieldValue = "当前累计"
            ElseIf Val(Right(tempFieldValue, 2)) = 0 Then
                tempFieldValue = "期初统计"
            End If
            ' NewRow uses afi's schema, so a column name below that afi lacks raises
            ' ArgumentException.
            newRow = afi.NewRow()
            newRow("VoucherDate") = tempFieldValue
            newRow("FinFeeTypeNo") = orow("FinFeeTypeNo").ToString
            newRow("VoucherCode") = orow("VoucherCode").ToString
            newRow("FeeNote") = orow("FeeNote").ToString
            ' A DBNull amount becomes "" through ToString and then 0 through Val; "12.5abc"
            ' becomes 12.5.
            newRow("jfje") = Val(orow("jfje").ToString)
            newRow("dfje") = Val(orow("dfje").ToString)
            newRow("FinItemCDType") = orow("FinItemCDType").ToString
            newRow("yeje") = Val(orow("yeje").ToString)
            newRow("OtherSubjects") = orow("OtherSubjects").ToString
            newRow("PROFITCENTERNAMEC") = orow("PROFITCENTERNAMEC").ToString
            newRow("OBJECTNAMEC") = orow("OBJECTNAMEC").ToString
            newRow("DEPARTMENTNAMEC") = orow("DEPARTMENTNAMEC").ToString
            newRow("SECTIONNAMEC") = orow("SECTIONNAMEC").ToString
            newRow("EMPLOYEENAMEC") = orow("EMPLOYEENAMEC").ToString
            newRow("FinItemProjectType") = orow("FinItemProjectType").ToString
            ' The new row is attached only here, so an exception in any earlier assignment leaves
            ' afi without a partial row.
            afi.Rows.Add(newRow)
        End Sub
        ''' <summary>
        ''' Holds the reference row index apart from the filter so a caller can move it without
        ''' touching the filter itself.
        ''' </summary>
        Friend Class RowScope
            Public RowIndex As Integer
            ''' <summary>
            ''' Matches rows against the afh row at Position.RowIndex, and can also accumulate
            ''' subject text across calls.
            ''' </summary>
            Friend Class CloseItemFilter
                Public SubjectText As String
                Public Outer As bb
                Public Position As RowScope
                ''' <summary>
                ''' True only when all eight close columns of q equal their counterparts in that afh
                ''' row after both sides pass through SB_MyTrim or SB_MyVal; for example,
                ''' CloseCostCenter is checked against VouCostCenterNo.
                ''' </summary>
                Public Function MatchesCloseItem(ByVal q As DataRow) As Boolean
                    ' And evaluates every comparison, so each column is read on every call; the
                    ' Field(Of Integer) reads throw on DBNull, so CloseFinItemDRType and
                    ' FinItemProjectType must be filled in every candidate row.
                    Return CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("CloseFinItem")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("FinFeeTypeNo").ToString) And _
                           CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(q.Field(Of Integer)("CloseFinItemDRType")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(Outer.afh.Rows(Position.RowIndex).Item("FinItemCDType").ToString) And _
                           CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("CloseCostCenter")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("VouCostCenterNo").ToString) And _
                           CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("CloseObject")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("VouObjectNo").ToString) And _
                           CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("closeDepartment")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("VouDepartmentNo").ToString) And _
                           CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("CloseSession")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("VouSessionNo").ToString) And _
                           CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("CloseUser")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("VouUserNo").ToString) And _
                           CDbl(CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of Integer)("FinItemProjectType"))) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(Outer.afh.Rows(Position.RowIndex).Item("FinItemProjectType").ToString)
                End Function
                ''' <summary>
                ''' True when the row's FinFeeTypeN differs from the reference row's FinFeeTypeNo
                ''' after both pass through SB_MyTrim.
                ''' </summary>
                Public Function IsOtherFeeType(ByVal x As DataRow) As Boolean
                    Return Not (CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(x.Field(Of String)("FinFeeTypeN")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afh.Rows(Position.RowIndex).Item("FinFeeTypeNo").ToString))
                End Function
                ''' <summary>
                ''' Appends without a separator: rows "1001"/"Cash" then "1002"/"Bank" yield
                ''' "1001(Cash)1002(Bank)"; SubjectText starting as Nothing is treated as empty.
                ''' </summary>
                Public Sub AppendSubject(ByVal orow As DataRow)
                    SubjectText &= orow("FinFeeTypeN").ToString & "(" & orow("FeeTypeNam").ToString & ")"
                End Sub
            End Class
        End Class
        ''' <summary>
        ''' Compares candidate column b1 with a1, and CloseFinItemDRType with FinItemCDType, of the
        ''' afj row at RowIndex.
        ''' </summary>
        Friend Class CloseTypeFilter
            Public RowIndex As Integer
            Public Outer As bb
            Public Function MatchesItem(ByVal q As DataRow) As Boolean
                Return CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(q.Field(Of String)("b1")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afj.Rows(RowIndex).Item("a1").ToString) And _
                       CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(q.Field(Of Integer)("CloseFinItemDRType")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(Outer.afj.Rows(RowIndex).Item("FinItemCDType").ToString)
            End Function
        End Class
        ''' <summary>
        ''' Applies the same test as CloseTypeFilter, against afj at its own RowIndex.
        ''' </summary>
        Friend Class CloseTypeRowFilter
            Public RowIndex As Integer
            Public Outer As bb
            Public Function MatchesItem(ByVal r As DataRow) As Boolean
                Return CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(r.Field(Of String)("b1")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyTrim(Outer.afj.Rows(RowIndex).Item("a1").ToString) And _
                       CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(r.Field(Of Integer)("CloseFinItemDRType")) = CType(Outer.afk, SysBaseCargo).G_objService.SB_MyVal(Outer.afj.Rows(RowIndex).Item("FinItemCDType").ToString)
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Reference table read by MasRowFilter through its Outer field.
    ''' </summary>
    Friend Class MasLookup
        Public SourceTable As DataTable
        Friend Class MasRowFilter
            Public RowIndex As Integer
            Public Outer As MasLookup
            ''' <summary>
            ''' Candidate values are compared as stored while the reference values are trimmed, so
            ''' "A " in the candidate does not match "A" in the source; rows whose bn is 1 are
            ''' always rejected, and a DBNull bn throws.
            ''' </summary>
            Public Function MatchesRow(ByVal o As DataRow) As Boolean
                Return o.Field(Of String)("MAs") = Trim(Outer.SourceTable.Rows(RowIndex).Item("MAs")) And _
                       o.Field(Of String)("b1") = Trim(Outer.SourceTable.Rows(RowIndex).Item("a1")) And _
                       o.Field(Of String)("b2") = Trim(Outer.SourceTable.Rows(RowIndex).Item("a2")) And _
                       o.Field(Of String)("b3") = Trim(Outer.SourceTable.Rows(RowIndex).Item("ProfitCenterNameC")) And _
                       Not (o.Field(Of Integer)("bn") = 1)
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Reference table for MasBalanceRowFilter; the matching rule is identical to MasLookup.
    ''' </summary>
    Friend Class MasBalanceLookup
        Public SourceTable As DataTable
        Friend Class MasBalanceRowFilter
            Public RowIndex As Integer
            Public Outer As MasBalanceLookup
            ''' <summary>
            ''' Same test as MasRowFilter.MatchesRow: MAs, b1, b2 and b3 must equal the trimmed
            ''' reference values, and bn must not be 1.
            ''' </summary>
            Public Function MatchesRow(ByVal o As DataRow) As Boolean
                Return o.Field(Of String)("MAs") = Trim(Outer.SourceTable.Rows(RowIndex).Item("MAs")) And _
                       o.Field(Of String)("b1") = Trim(Outer.SourceTable.Rows(RowIndex).Item("a1")) And _
                       o.Field(Of String)("b2") = Trim(Outer.SourceTable.Rows(RowIndex).Item("a2")) And _
                       o.Field(Of String)("b3") = Trim(Outer.SourceTable.Rows(RowIndex).Item("ProfitCenterNameC")) And _
                       Not (o.Field(Of Integer)("bn") = 1)
            End Function
        End Class
    End Class
    Friend Class ItemLengthKey
        Public ItemLength As Integer
        ''' <summary>
        ''' With ItemLength 4, FinItemNo "100201" and CurrencyType 1 give key ("1002", 1); with
        ''' ItemLength 0 every item collapses to "" and rows group by currency alone. Key fields
        ''' give the anonymous type value equality and hashing.
        ''' </summary>
        Public Function SelectKey(ByVal row As DataRow) As Object
            Return New With {Key .FinItemNo = Left(row.Field(Of String)("FinItemNo"), ItemLength), Key .CurrencyType = row.Field(Of Integer)("CurrencyType")}
        End Function
    End Class
    Friend Class CurrencyGroupKey
        ''' <summary>
        ''' Each flag turns one key part on; when off, that part becomes a constant, so rows
        ''' differing only there share a key.
        ''' </summary>
        Public ByProjectType, ByFinItem, ByCostCenter, ByDepartment, ByObject, BySession, ByUser As Boolean
        Public SummaryItemNo As String
        ''' <summary>
        ''' Disabled parts are never read because If evaluates only the chosen branch, so their
        ''' columns may be missing or null. With ByFinItem False and SummaryItemNo "X", every row's
        ''' item parts become ("X", -1, -1), leaving currency and the enabled dimensions to separate
        ''' groups.
        ''' </summary>
        Public Function SelectKey(ByVal row As DataRow) As Object
            Return New With {Key .FinItemNo = If(ByFinItem, row.Field(Of String)("FinItemNo"), SummaryItemNo), _
                             Key .CurrencyType = row.Field(Of Integer)("CurrencyType"), _
                             Key .FinItemType = If(ByFinItem, row.Field(Of Integer)("FinItemType"), -1), _
                             Key .FinItemCDType = If(ByFinItem, row.Field(Of Integer)("FinItemCDType"), -1), _
                             Key .VouCostCenterNo = If(ByCostCenter, row.Field(Of String)("VouCostCenterNo"), ""), _
                             Key .VouObjectNo = If(ByObject, row.Field(Of String)("VouObjectNo"), ""), _
                             Key .VouDepartmentNo = If(ByDepartment, row.Field(Of String)("VouDepartmentNo"), ""), _
                             Key .VouSessionNo = If(BySession, row.Field(Of String)("VouSessionNo"), ""), _
                             Key .VouUserNo = If(ByUser, row.Field(Of String)("VouUserNo"), ""), _
                             Key .FinItemProjectType = If(ByProjectType, row.Field(Of Integer)("FinItemProjectType"), -1)}
        End Function
    End Class
    Friend Class ItemPrefixKey
        Public ItemLength As Integer
        ''' <summary>
        ''' Returns the first ItemLength characters of FinItemNo; shorter numbers come back whole,
        ''' and a negative ItemLength throws.
        ''' </summary>
        Public Function SelectKey(ByVal row As DataRow) As String
            Return Left(row.Field(Of String)("FinItemNo"), ItemLength)
        End Function
    End Class
    Friend Class GroupKey
        Public ByProjectType, ByFinItem, ByCostCenter, ByDepartment, ByObject, BySession, ByUser As Boolean
        Public SummaryItemNo As String
        ''' <summary>
        ''' Builds the same key as CurrencyGroupKey without CurrencyType, so rows in different
        ''' currencies fall into one group.
        ''' </summary>
        Public Function SelectKey(ByVal row As DataRow) As Object
            Return New With {Key .FinItemNo = If(ByFinItem, row.Field(Of String)("FinItemNo"), SummaryItemNo), _
                             Key .FinItemType = If(ByFinItem, row.Field(Of Integer)("FinItemType"), -1), _
                             Key .FinItemCDType = If(ByFinItem, row.Field(Of Integer)("FinItemCDType"), -1), _
                             Key .VouCostCenterNo = If(ByCostCenter, row.Field(Of String)("VouCostCenterNo"), ""), _
                             Key .VouObjectNo = If(ByObject, row.Field(Of String)("VouObjectNo"), ""), _
                             Key .VouDepartmentNo = If(ByDepartment, row.Field(Of String)("VouDepartmentNo"), ""), _
                             Key .VouSessionNo = If(BySession, row.Field(Of String)("VouSessionNo"), ""), _
                             Key .VouUserNo = If(ByUser, row.Field(Of String)("VouUserNo"), ""), _
                             Key .FinItemProjectType = If(ByProjectType, row.Field(Of Integer)("FinItemProjectType"), -1)}
        End Function
    End Class
    ''' <summary>
    ''' Reference table whose Session column is read by the three nested filters.
    ''' </summary>
    Friend Class SessionLookup
        Public SessionTable As DataTable
        Friend Class SessionRowFilter
            Public RowIndex As Integer
            Public Outer As SessionLookup
            ''' <summary>
            ''' A null VouCostCenterNo comes back as Nothing, which VB's = treats as equal to "", so
            ''' it matches a Session that is empty or DBNull.
            ''' </summary>
            Public Function MatchCostCenter(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchV1(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("v1") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchCostCenter2(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchSalesPlanSession(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
        End Class
        ''' <summary>
        ''' Compares SalesPlansessionNo, v1 or VouCostCenterNo with the reference Session, depending
        ''' on the method called.
        ''' </summary>
        Friend Class SalesPlanRowFilter
            Public RowIndex As Integer
            Public Outer As SessionLookup
            Public Function MatchSalesPlanSession(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchV1(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("v1") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchCostCenter(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchSalesPlanSession2(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
        End Class
        ''' <summary>
        ''' Compares VouCostCenterNo or v1 with the reference Session.
        ''' </summary>
        Friend Class CostCenterRowFilter
            Public RowIndex As Integer
            Public Outer As SessionLookup
            Public Function MatchCostCenter(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchV1(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("v1") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchCostCenter2(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Reference table for PlanSessionRowFilter, matched on its Session column.
    ''' </summary>
    Friend Class PlanSessionLookup
        Public SessionTable As DataTable
        Friend Class PlanSessionRowFilter
            Public RowIndex As Integer
            Public Outer As PlanSessionLookup
            ''' <summary>
            ''' Same comparison style as SessionLookup but against Costcenter1, v2 or
            ''' SalesPlansessionNo.
            ''' </summary>
            Public Function MatchCostCenter(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("Costcenter1") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchV2(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("v2") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchCostCenter2(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("Costcenter1") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchSalesPlanSession(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchSalesPlanSession2(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
            Public Function MatchSalesPlanSession3(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("SalesPlansessionNo") = Outer.SessionTable.Rows(RowIndex).Item("Session").ToString
            End Function
        End Class
    End Class
    Partial Friend Class cs
        ''' <summary>
        ''' Table whose Session, Year and Month columns the nested ct predicates read.
        ''' </summary>
        Public aob As DataTable
        Partial Friend Class ct
            ''' <summary>
            ''' Index of the aob row those predicates compare against.
            ''' </summary>
            Public aoc As Integer
            Public aod As cs
            ''' <summary>
            ''' Matches on VouCostCenterNo plus the same year and month; the Year and Month text is
            ''' converted to a number for the Integer comparison, so d1 2024 equals "2024".
            ''' </summary>
            Public Function MatchPeriod(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("VouCostCenterNo") = aod.aob.Rows(aoc).Item("Session").ToString And _
                       r.Field(Of Integer)("d1") = aod.aob.Rows(aoc).Item("Year").ToString And _
                       r.Field(Of Integer)("d2") = aod.aob.Rows(aoc).Item("Month").ToString
            End Function
            ''' <summary>
            ''' Matches the same month one year earlier and keys the session on v2: Year "2024" and
            ''' Month "3" accept d1 2023 and d2 3; a Year of "" gives Val 0, so d1 must be -1.
            ''' </summary>
            Public Function MatchPriorYearPeriod(ByVal r As DataRow) As Boolean
                Return r.Field(Of String)("v2") = aod.aob.Rows(aoc).Item("Session").ToString And _
                       r.Field(Of Integer)("d1") = Val(aod.aob.Rows(aoc).Item("Year").ToString) - 1 And _
                       r.Field(Of Integer)("d2") = Val(aod.aob.Rows(aoc).Item("Month").ToString)
            End Function
        End Class
    End Class
End Class
