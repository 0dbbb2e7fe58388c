' Loads pre-issued invoice records from the SvcInvoice table by id and decides whether a set of
' them may be turned into one real invoice, with a helper that packs red-offset results into a
' JSON table for an Ajax reply. GetInvByIds builds one OR-joined select over the given ids, maps
' the rows to objects and initialises each object's dictionary data. CheckCreateInvPreToReal runs
' its rules in a fixed order and stops at the first failure, leaving a message in the private
' error field that ErrorMessage exposes. That field is written only on failure paths, so callers
' should read it right after a False result.
Imports System.Text
Imports Fennoza.CalvoBex
Imports Fennoza.DorneZo

''' <summary>
''' 发票预开票
''' </summary>
Public Class SvcInvoicePre : Inherits SvcInvoiceBase


#Region "类属性"
    ''' <summary>
    ''' Holds the last validation failure text; both check overloads write it and ErrorMessage reads
    ''' it.
    ''' </summary>
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region

#Region "类方法"

    Public Shared Function GetInvByIds(ByVal G_objService As SysServer, ByVal ids As String) As List(Of SvcInvoicePre)
        ' Splits on commas and drops empty pieces, so "A,,B," becomes {"A","B"} before the array
        ' overload runs.
        Return GetInvByIds(G_objService, ids.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    Public Shared Function GetInvByIds(ByVal G_objService As SysServer, ByVal ids As String()) As List(Of SvcInvoicePre)

        Dim objList As List(Of SvcInvoicePre) = New List(Of SvcInvoicePre)
        ' The early return also guarantees at least one id below, which the removal of the
        ' trailing "Or" depends on.
        If IsNothing(ids) OrElse ids.Length = 0 Then Return objList

        'get invpre
        Dim strSql As StringBuilder = New StringBuilder()
        strSql.Append(" select * from SvcInvoice where InvoiceID <> '' and ( ")
        For Each id In ids
            ' Each id is passed through SB_FormatSQLString and adds " InvoiceID = 'x' Or"; a
            ' repeated id only repeats the condition, so it still yields one row.
            strSql.AppendFormat(" InvoiceID = '{0}' Or", G_objService.SB_FormatSQLString(id))
        Next
        ' Cuts the final "Or"; for {"A","B"} the clause ends up as "( InvoiceID = 'A' Or InvoiceID
        ' = 'B' )".
        strSql.Remove(strSql.Length - 2, 2)
        strSql.Append(" )")

        ' The query has no ORDER BY, so the list comes back in whatever order the database
        ' returns.
        objList = SvcCommm.ConvertDataTableToList(Of SvcInvoicePre)(G_objService, G_objService.DB_ExecSelectSQLTable(strSql.ToString, False))

        ' init dict for each invoice
        objList.ForEach(Sub(invpre) invpre.InitDictDataItem(G_objService, ))

        Return objList
    End Function

    ''' <summary>
    ''' The single-argument form treats the list as a non-batch request, so every grouping rule
    ''' applies.
    ''' </summary>
    Public Function CheckCreateInvPreToReal(ByVal invList As List(Of SvcInvoicePre)) As Boolean
        Return CheckCreateInvPreToReal(False, invList)
    End Function

    Public Function CheckCreateInvPreToReal(ByVal batch As Boolean, ByVal invList As List(Of SvcInvoicePre)) As Boolean
        ' Rules run in this order: empty list, unsubmitted items, single invoice, then the
        ' grouping rules that only a non-batch call applies.
        If IsNothing(invList) OrElse invList.Count = 0 Then
            strErrorMsg = "未指定发票"
            Return False
        End If

        'check invpre  valid : not approve (validfalg=0)
        If invList.Where(Function(item) item.CheckInvItem(InvCheckItem.ApplyFlag0)).Count > 0 Then
            ' One item flagged by the ApplyFlag0 check rejects the whole list, even when the other
            ' items would pass.
            strErrorMsg = "存在未提交的预开票不能生成实体票"
            Return False
        End If

        ' A lone submitted invoice has nothing to conflict with, so it passes without the grouping
        ' rules.
        If invList.Count = 1 Then
            Return True
        End If

        If Not batch Then
            'invoice split from an object
            Dim objNolist = invList.GroupBy(Function(objInv) LCase(objInv.AccountObjectNo), Function(objNo, v) New With {.ObjectNo = objNo, .InvCount = v.Count})
            ' Object numbers are compared after LCase, so "ab01" and "AB01" count as the same
            ' object.
            If (objNolist.Count > 1) Then
                strErrorMsg = "不同费用对象的发票不允许开到一起"
                Return False
            End If

            With invList
                Dim cnt = .Count
                ' Each count is the number of invoices that pass the given check; the rules below
                ' only test whether a count is zero, not its size.
                Dim cntInvType0 = .AsEnumerable.Count(Function(objInv) objInv.CheckInvItem(InvCheckItem.InvoiceType0)),
                    cntInvType1 = .AsEnumerable.Count(Function(objInv) objInv.CheckInvItem(InvCheckItem.InvoiceType1)),
                    cntInvType2 = .AsEnumerable.Count(Function(objInv) objInv.CheckInvItem(InvCheckItem.InvoiceType2)),
                    cntSpecies0 = .AsEnumerable.Count(Function(objInv) objInv.CheckInvItem(InvCheckItem.InvoiceSpecies0)),
                    cntSpecies1 = .AsEnumerable.Count(Function(objInv) objInv.CheckInvItem(InvCheckItem.InvoiceSpecies1))

                ' field; InvoiceType
                If cntInvType2 > 0 AndAlso (cntInvType0 > 0 OrElse cntInvType1 > 0) Then
                    ' Type 2 mixed with type 0 or 1 is rejected; for types {0,0,2}, cntInvType2=1
                    ' and cntInvType0=2, so this rule fires before the type 0/1 rule is reached.
                    strErrorMsg = "国内发票不允许与国外发票开到一起"
                    Return False
                End If

                If cntInvType0 > 0 AndAlso cntInvType1 > 0 Then
                    strErrorMsg = "专票与普票不允许开到一起"
                    Return False
                End If

                ' Species 0 and species 1 may not be mixed in one invoice.
                If cntSpecies0 > 0 AndAlso cntSpecies1 > 0 Then
                    strErrorMsg = "纸票与电票不允许开到一起"
                    Return False
                End If

                ' The currency rule runs only when some type 0 or 1 invoice is present, and then
                ' it groups the whole list by CurrencyType; any two distinct values fail.
                If cntInvType0 > 0 OrElse cntInvType1 > 0 Then
                    Dim currencys = invList.GroupBy(Function(objInv) objInv.CurrencyType, Function(currency, v) New With {.CurrencyType = currency, .InvCount = v.Count})
                    If currencys.Count > 1 Then
                        strErrorMsg = "国内发票，不同币制不允许开到一起"
                        Return False
                    End If
                End If
            End With
        End If

        ' Batch requests skip every grouping rule and pass once the unsubmitted check is cleared.
        Return True
    End Function

    Private Sub CreateRetMsgOfRedHedg(ByVal oRet As SysScript.SysBaseAjax, ByVal invDic As IDictionary(Of SvcInvoice, IEnumerable(Of SvcInvoice)), ByVal errmsg As String)
        Dim tbl As DataTable = New DataTable()
        Dim tableColumn As DataColumnCollection = tbl.Columns
        ' Every column is a string defaulting to empty, so cells left unset serialize as "" and
        ' the integer ResultType values are stored as text.
        tableColumn.AddRange(New DataColumn() {
            New DataColumn() With {.ColumnName = "ResultType", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "InvoiceId", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "InvoiceCodeShow", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "InvoiceType", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "CreditDebitType", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "InvoiceTypeName", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "ObjectName", .DataType = GetType(String), .DefaultValue = String.Empty},
            New DataColumn() With {.ColumnName = "msg", .DataType = GetType(String), .DefaultValue = String.Empty}
        })

        ' A Nothing dictionary means the whole operation failed, and only one row with ResultType
        ' -1 and errmsg is produced.
        If Not IsNothing(invDic) Then
            For Each kvpair In invDic
                Dim invOld As SvcInvoice = kvpair.Key, lstInvNew As IEnumerable(Of SvcInvoice) = kvpair.Value

                Dim newRow As DataRow

                newRow = tbl.NewRow()
                tbl.Rows.Add(newRow)
                ' ResultType 1 marks an original invoice whose offset produced new invoices; it
                ' becomes 0 below when the value is Nothing, with the invoice's own ErrorMessage
                ' as msg.
                newRow("ResultType") = 1
                newRow("InvoiceId") = invOld.InvoiceID
                newRow("InvoiceCodeShow") = invOld.InvoiceCode
                newRow("InvoiceType") = invOld.InvoiceType
                newRow("CreditDebitType") = invOld.CreditDebitType
                newRow("ObjectName") = invOld.ObjectName
                newRow("msg") = invOld.ErrorMessage

                If IsNothing(lstInvNew) Then
                    newRow("ResultType") = 0
                Else
                    ' The value list must hold at least two invoices: index 0 is written as the
                    ' offset invoice and index 1 as the new one.
                    Dim lst As List(Of SvcInvoice) = lstInvNew.ToList
                    ' show red invoice
                    ' show paired invoice
                    ' add red invoice
                    newRow = tbl.NewRow()
                    ' Rows are added before they are filled; edits made to a DataRow after Add
                    ' still land in the table.
                    tbl.Rows.Add(newRow)
                    invOld = lst(0)
                    newRow("ResultType") = 2
                    newRow("InvoiceId") = invOld.InvoiceID
                    newRow("InvoiceCodeShow") = invOld.InvoiceCode
                    newRow("InvoiceType") = invOld.InvoiceType
                    newRow("CreditDebitType") = invOld.CreditDebitType
                    newRow("ObjectName") = invOld.ObjectName
                    newRow("msg") = "对冲发票"

                    ' add paird invoice
                    newRow = tbl.NewRow()
                    tbl.Rows.Add(newRow)
                    invOld = lst(1)
                    newRow("ResultType") = 2
                    newRow("InvoiceId") = invOld.InvoiceID
                    newRow("InvoiceCodeShow") = invOld.InvoiceCode
                    newRow("InvoiceType") = invOld.InvoiceType
                    newRow("CreditDebitType") = invOld.CreditDebitType
                    ' Only the new-invoice row gets InvoiceTypeName, converted from InvoiceType
                    ' through DB_ConstConvert; the other rows keep the empty default.
                    newRow("InvoiceTypeName") = G_objService.DB_ConstConvert(False, 7000028, invOld.InvoiceType)
                    newRow("ObjectName") = invOld.ObjectName
                    newRow("msg") = "新发票"
                End If
            Next
        Else
            Dim newRow As DataRow
            newRow = tbl.NewRow()
            tbl.Rows.Add(newRow)
            ' Only in this branch is errmsg returned; when a dictionary is given, errmsg is
            ' ignored.
            newRow("ResultType") = -1
            newRow("msg") = errmsg

        End If

        'return msg 
        oRet.AddRetPara("msginfo", Newtonsoft.Json.JsonConvert.SerializeObject(tbl))
    End Sub
#End Region


End Class
