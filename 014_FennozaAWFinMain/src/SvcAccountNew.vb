' Extends SvcAccount with lookups of account rows by invoice identifiers and with a flag check
' that forwards to SvcAccountService. Each lookup builds one SELECT that ORs together equality
' tests on a single column, escaping each id with SB_FormatSQLString. The result table is
' converted to objects by SvcCommm.ConvertDataTableToList. CheckAccItem passes the current object
' to the AccService field.
Imports CalvoBex
Imports DorneZo
Imports LanleTec

Public Class SvcAccountNew
    Inherits SvcAccount


    ''' <summary>
    ''' Kept apart from the base class's error text, and exposed by the ErrorMessage property below.
    ''' </summary>
    Private strErrorMsg As String


    Private AccService As SvcAccountService = Nothing


    ''' <summary>
    ''' Overloads hides the base property, so through this type ErrorMessage returns this class's
    ''' own field.
    ''' </summary>
    Public Overloads ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Matches InvPreID and returns plain SvcAccount objects. A Nothing or empty array returns an
    ''' empty list without a query. For {"A1","B2"} the SQL is "select * from SvcAccount where
    ''' InvPreID &lt;&gt; '' and ( InvPreID = 'A1' Or InvPreID = 'B2' )".
    ''' </summary>
    Public Shared Function GetAccByInvPre(G_objService As SysServer, invoiceIds As String()) As List(Of SvcAccount)

        Dim ret As New List(Of SvcAccount)

        If IsNothing(invoiceIds) OrElse invoiceIds.Length = 0 Then
            Return ret
        End If

        Dim sql As New Text.StringBuilder
        sql.Append("select * from SvcAccount where InvPreID <> '' and (")
        For Each Id In invoiceIds
            sql.AppendFormat(" InvPreID = '{0}' Or", G_objService.SB_FormatSQLString(Id))
        Next

        ' Drops the "Or" left after the last term before the closing parenthesis is appended.
        sql.Remove(sql.Length - 2, 2)
        sql.Append(" )")

        ret = SvcCommm.ConvertDataTableToList(Of SvcAccount)(G_objService, G_objService.DB_ExecSelectSQLTable(sql.ToString))
        ret.ForEach(
            Sub(s)

            End Sub
        )

        Return ret

    End Function


    ''' <summary>
    ''' Evaluates the selected conditions against this account itself.
    ''' </summary>
    Public Function CheckAccItem(items As AccCheckItem) As Boolean
        Return AccService.CheckAccItem(items, Me)
    End Function

    ''' <summary>
    ''' Splits a comma-separated list and drops empty entries, so "1,,2" gives {"1","2"} and ","
    ''' gives an empty array and an empty list. Entries are not trimmed here.
    ''' </summary>
    Public Shared Function GetAccByInvReal(G_objService As SysServer, invoiceIds As String) As List(Of SvcAccountNew)
        Dim ret As New List(Of SvcAccountNew)
        If String.IsNullOrEmpty(invoiceIds) Then
            Return ret
        End If

        Return GetAccByInvReal(G_objService, invoiceIds.Split({","c}, StringSplitOptions.RemoveEmptyEntries))
    End Function

    ''' <summary>
    ''' Same query shape as GetAccByInvPre, but matches the InvoID column and returns SvcAccountNew
    ''' objects.
    ''' </summary>
    Public Shared Function GetAccByInvReal(G_objService As SysServer, invoiceIds As String()) As List(Of SvcAccountNew)
        Dim ret As New List(Of SvcAccountNew)

        If IsNothing(invoiceIds) OrElse invoiceIds.Length = 0 Then
            Return ret
        End If

        Dim sql As New Text.StringBuilder
        sql.Append("select * from SvcAccount where InvoID <> '' and (")
        For Each Id In invoiceIds
            sql.AppendFormat(" InvoID = '{0}' Or", G_objService.SB_FormatSQLString(Id))
        Next

        sql.Remove(sql.Length - 2, 2)
        sql.Append(" )")

        ret = SvcCommm.ConvertDataTableToList(Of SvcAccountNew)(G_objService, G_objService.DB_ExecSelectSQLTable(sql.ToString))
        ret.ForEach(
            Sub(s)

            End Sub
        )

        Return ret
    End Function

    ''' <summary>
    ''' Mirrors SvcAccountService.AccCheckItem value for value, and CheckAccItem passes it on by its
    ''' number, so both lists must stay identical. Each member is a distinct power of two so members
    ''' can be combined with Or. Values above Int32 need the Long base type.
    ''' </summary>
    Public Enum AccCheckItem As Long
        None = -1

        ConfirmFlag0 = 1
        ConfirmFlag1 = 2
        CheckFlag0 = 4
        CheckFlag1 = 8
        PrintFlag0 = 16
        PrintFlag1 = 32
        FinOverFlag0 = 64
        FinOverFlag1 = 128
        FinCloseFlag0 = 256
        FinCloseFlag1 = 512
        OverFlag0 = 1024
        OverFlag1 = 2048
        OverFlag2 = 4096
        PayFlag0 = 8192
        PayFlag1 = 16384
        RedFlag0 = 32768
        RedFlag1 = 65536
        AccProFlag0 = 131072
        AccProFlag1 = 262144

        FatherIDNotExists = 524288
        FatherIDExists = 1048576

        AccProState0 = 2097152
        AccProState1 = 4194304

        AccVoucherIDNotExists = 8388608
        AccVoucherIDExists = 16777216

        StatementFlag0 = 33554432
        StatementFlag1 = 67108864

        SuperChangeFlag0 = 134217728
        SuperChangeFlag1 = 268435456

        ProfitShareFlag0 = 536870912
        ProfitShareFlag1 = 1073741824

        AccChkType0 = 2147483648
        AccChkType1 = 4294967296

        CheckAmountNotExists = 8589934592
        CheckAmountExists = 17179869184

        FeeConfirmCodeNotExists = 34359738368
        FeeConfirmCodeExists = 68719476736

        AccOutVoucherIDNotExists = 137438953472
        AccOutVoucherIDExists = 274877906944

        AccumulatedIDNotExists = 549755813888
        AccumulatedIDExists = 1099511627776

        ProfitShareExportFlag0 = 2199023255552
        ProfitShareExportFlag1 = 4398046511104

        PrintPreFlag0 = 8796093022208
        PrintPreFlag1 = 17592186044416

        SplitFlag0 = 35184372088832
        SplitFlag1 = 70368744177664

        ProfitSharedFeeFlag0 = 140737488355328
        ProfitSharedFeeFlag1 = 281474976710656

        PayFlag2 = 562949953421312

        StatementFlag2 = 1125899906842624

        AdjustFlag0 = 2251799813685248
        AdjustFlag1 = 4503599627370496
    End Enum

End Class
