' Loads real invoices from the SvcInvoice table from a comma-separated string or an array of ids,
' maps the rows to objects and initialises each object's dictionary data. It differs from the
' pre-invoice loader only in sorting the rows by account code.
Imports System.Text
Imports Fennoza.CalvoBex
Imports Fennoza.DorneZo


''' <summary>
''' 实体发票  SvcInvoice -- invoiceid
''' </summary>
Public Class SvcInvoiceReal : Inherits SvcInvoice
#Region "类属性"
    ''' <summary>
    ''' Error text exposed through ErrorMessage; none of the members here set it.
    ''' </summary>
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region

#Region "类方法"
    Public Shared Function GetInvByIds(ByVal G_objService As SysServer, ByVal ids As String) As List(Of SvcInvoiceReal)
        ' Empty pieces from repeated or trailing commas are dropped before the array overload
        ' runs.
        Return GetInvByIds(G_objService, ids.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    Public Shared Function GetInvByIds(ByVal G_objService As SysServer, ByVal ids As String()) As List(Of SvcInvoiceReal)
        Dim objList As List(Of SvcInvoiceReal) = New List(Of SvcInvoiceReal)
        If IsNothing(ids) OrElse ids.Length = 0 Then Return objList

        'get invoices
        Dim strSql As StringBuilder = New StringBuilder()
        strSql.Append(" select * from SvcInvoice where InvoiceID <> '' and ( ")
        For Each id In ids
            strSql.AppendFormat(" InvoiceID = '{0}' Or", G_objService.SB_FormatSQLString(id))
        Next
        strSql.Remove(strSql.Length - 2, 2)
        ' Sorting by text length first puts shorter codes ahead, so codes 100, 9 and 10 come back
        ' as 9, 10, 100 rather than in plain text order.
        strSql.Append(" )  order by len(CONVERT(nvarchar(50),AccountCode)) , AccountCode")

        objList = SvcCommm.ConvertDataTableToList(Of SvcInvoiceReal)(G_objService, G_objService.DB_ExecSelectSQLTable(strSql.ToString, False))

        ' init dict for each invoice
        objList.ForEach(Sub(invreal) invreal.InitDictDataItem(G_objService, ))

        Return objList
    End Function

#End Region
End Class
