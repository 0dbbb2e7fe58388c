' Builds the empty column layout of a report table: five text columns describing an item, twelve
' Double amount columns in Before, Current and Last groups of debit and credit figures, and six
' further text columns. The private function creates each DataColumn, places it in a fixed-size
' array at the slot that becomes its ordinal, and adds the whole array to a new DataTable in one
' call. Each call returns a fresh table with no rows and no shared state, and every column
' defaults to an empty string or zero.
Imports System.Data
Imports System.Data.SqlClient
Imports AWSysPrevlige.CPUserPrevlige
Imports Fennoza.AWFinMain.FunComm.CPMain
Imports Fennoza.AWFinMain.FunComm
Imports LanleTec.Main


Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill


    ''' <summary>
    ''' A new table and new columns are made on every call because a DataColumn can belong to only
    ''' one DataTable; reusing column objects across calls would make the second AddRange throw.
    ''' </summary>
    Private Function _GETReport_BMS_ShowDataStructure() As DataTable
        Dim dtShowDataStructure As New DataTable
        Dim Col_FinItemLevel As DataColumn
        Dim Col_FinItemNo As DataColumn
        Dim Col_FinItemName_C As DataColumn
        Dim Col_FinItemCDType_C As DataColumn
        Dim Col_CurrencyType_C As DataColumn
        Dim Col_FeeAmount_Debit_Before As DataColumn
        Dim Col_VouDebitFee_Before As DataColumn
        Dim Col_FeeAmount_Credit_Before As DataColumn
        Dim Col_VouCreditFee_Before As DataColumn
        Dim Col_FeeAmount_Debit_Current As DataColumn
        Dim Col_VouDebitFee_Current As DataColumn
        Dim Col_FeeAmount_Credit_Current As DataColumn
        Dim Col_VouCreditFee_Current As DataColumn
        Dim Col_FeeAmount_Debit_Last As DataColumn
        Dim Col_VouDebitFee_Last As DataColumn
        Dim Col_FeeAmount_Credit_Last As DataColumn
        Dim Col_VouCreditFee_Last As DataColumn
        Dim Col_VouCostCenterNo_C As DataColumn
        Dim Col_VouObjectNo_C As DataColumn
        Dim Col_VouDepartmentNo_C As DataColumn
        Dim Col_VouSessionNo_C As DataColumn
        Dim Col_VouUserNo_C As DataColumn
        Dim Col_FinItemProjectType_C As DataColumn

        ' An upper bound of 22 gives 23 slots, 0 to 22, one per column declared above, and each
        ' index below is the column's final ordinal. The array is only passed to AddRange and no
        ' PrimaryKey is assigned, so the table accepts duplicate rows.
        Dim AR_PKs(22) As DataColumn
        Dim arTemp As DataColumn()

        ' Text columns default to an empty string, so a row created from this table reads ""
        ' instead of DBNull for any field left unset.
        Col_FinItemLevel = New DataColumn()
        Col_FinItemLevel.ColumnName = "FinItemLevel"
        Col_FinItemLevel.DataType = GetType(String)
        Col_FinItemLevel.DefaultValue = ""
        AR_PKs(0) = Col_FinItemLevel

        Col_FinItemNo = New DataColumn()
        Col_FinItemNo.ColumnName = "FinItemNo"
        Col_FinItemNo.DataType = GetType(String)
        Col_FinItemNo.DefaultValue = ""
        AR_PKs(1) = Col_FinItemNo

        Col_FinItemName_C = New DataColumn()
        Col_FinItemName_C.ColumnName = "FinItemName_C"
        Col_FinItemName_C.DataType = GetType(String)
        Col_FinItemName_C.DefaultValue = ""
        AR_PKs(2) = Col_FinItemName_C

        Col_FinItemCDType_C = New DataColumn()
        Col_FinItemCDType_C.ColumnName = "FinItemCDType_C"
        Col_FinItemCDType_C.DataType = GetType(String)
        Col_FinItemCDType_C.DefaultValue = ""
        AR_PKs(3) = Col_FinItemCDType_C

        Col_CurrencyType_C = New DataColumn()
        Col_CurrencyType_C.ColumnName = "CurrencyType_C"
        Col_CurrencyType_C.DataType = GetType(String)
        Col_CurrencyType_C.DefaultValue = ""
        AR_PKs(4) = Col_CurrencyType_C

        ' Twelve Double columns follow in three blocks of four: Before at 5 to 8, Current at 9 to
        ' 12 and Last at 13 to 16. Each block runs debit amount, debit voucher fee, credit amount,
        ' credit voucher fee, and any access by ordinal depends on this order.
        Col_FeeAmount_Debit_Before = New DataColumn()
        Col_FeeAmount_Debit_Before.ColumnName = "FeeAmount_Debit_Before"
        Col_FeeAmount_Debit_Before.DataType = GetType(Double)
        ' The Integer literal 0 is converted to the column's Double type on assignment, so new
        ' rows start at 0.0 and a sum over untouched rows stays zero.
        Col_FeeAmount_Debit_Before.DefaultValue = 0
        AR_PKs(5) = Col_FeeAmount_Debit_Before

        Col_VouDebitFee_Before = New DataColumn()
        Col_VouDebitFee_Before.ColumnName = "VouDebitFee_Before"
        Col_VouDebitFee_Before.DataType = GetType(Double)
        Col_VouDebitFee_Before.DefaultValue = 0
        AR_PKs(6) = Col_VouDebitFee_Before

        Col_FeeAmount_Credit_Before = New DataColumn()
        Col_FeeAmount_Credit_Before.ColumnName = "FeeAmount_Credit_Before"
        Col_FeeAmount_Credit_Before.DataType = GetType(Double)
        Col_FeeAmount_Credit_Before.DefaultValue = 0
        AR_PKs(7) = Col_FeeAmount_Credit_Before

        Col_VouCreditFee_Before = New DataColumn()
        Col_VouCreditFee_Before.ColumnName = "VouCreditFee_Before"
        Col_VouCreditFee_Before.DataType = GetType(Double)
        Col_VouCreditFee_Before.DefaultValue = 0
        AR_PKs(8) = Col_VouCreditFee_Before

        ' The Current block repeats the Before pattern exactly, shifted by four. For example,
        ' debit amount moves from ordinal 5 to 9.
        Col_FeeAmount_Debit_Current = New DataColumn()
        Col_FeeAmount_Debit_Current.ColumnName = "FeeAmount_Debit_Current"
        Col_FeeAmount_Debit_Current.DataType = GetType(Double)
        Col_FeeAmount_Debit_Current.DefaultValue = 0
        AR_PKs(9) = Col_FeeAmount_Debit_Current

        Col_VouDebitFee_Current = New DataColumn()
        Col_VouDebitFee_Current.ColumnName = "VouDebitFee_Current"
        Col_VouDebitFee_Current.DataType = GetType(Double)
        Col_VouDebitFee_Current.DefaultValue = 0
        AR_PKs(10) = Col_VouDebitFee_Current

        Col_FeeAmount_Credit_Current = New DataColumn()
        Col_FeeAmount_Credit_Current.ColumnName = "FeeAmount_Credit_Current"
        Col_FeeAmount_Credit_Current.DataType = GetType(Double)
        Col_FeeAmount_Credit_Current.DefaultValue = 0
        AR_PKs(11) = Col_FeeAmount_Credit_Current

        Col_VouCreditFee_Current = New DataColumn()
        Col_VouCreditFee_Current.ColumnName = "VouCreditFee_Current"
        Col_VouCreditFee_Current.DataType = GetType(Double)
        Col_VouCreditFee_Current.DefaultValue = 0
        AR_PKs(12) = Col_VouCreditFee_Current

        ' The Last block continues the same pattern, so for example its credit voucher fee lands
        ' at 12 + 4 = 16.
        Col_FeeAmount_Debit_Last = New DataColumn()
        Col_FeeAmount_Debit_Last.ColumnName = "FeeAmount_Debit_Last"
        Col_FeeAmount_Debit_Last.DataType = GetType(Double)
        Col_FeeAmount_Debit_Last.DefaultValue = 0
        AR_PKs(13) = Col_FeeAmount_Debit_Last

        Col_VouDebitFee_Last = New DataColumn()
        Col_VouDebitFee_Last.ColumnName = "VouDebitFee_Last"
        Col_VouDebitFee_Last.DataType = GetType(Double)
        Col_VouDebitFee_Last.DefaultValue = 0
        AR_PKs(14) = Col_VouDebitFee_Last

        Col_FeeAmount_Credit_Last = New DataColumn()
        Col_FeeAmount_Credit_Last.ColumnName = "FeeAmount_Credit_Last"
        Col_FeeAmount_Credit_Last.DataType = GetType(Double)
        Col_FeeAmount_Credit_Last.DefaultValue = 0
        AR_PKs(15) = Col_FeeAmount_Credit_Last

        Col_VouCreditFee_Last = New DataColumn()
        Col_VouCreditFee_Last.ColumnName = "VouCreditFee_Last"
        Col_VouCreditFee_Last.DataType = GetType(Double)
        Col_VouCreditFee_Last.DefaultValue = 0
        AR_PKs(16) = Col_VouCreditFee_Last

        ' The last six text columns fill ordinals 17 to 22 and default to empty strings.
        Col_VouCostCenterNo_C = New DataColumn()
        Col_VouCostCenterNo_C.ColumnName = "VouCostCenterNo_C"
        Col_VouCostCenterNo_C.DataType = GetType(String)
        Col_VouCostCenterNo_C.DefaultValue = ""
        AR_PKs(17) = Col_VouCostCenterNo_C

        Col_VouObjectNo_C = New DataColumn()
        Col_VouObjectNo_C.ColumnName = "VouObjectNo_C"
        Col_VouObjectNo_C.DataType = GetType(String)
        Col_VouObjectNo_C.DefaultValue = ""
        AR_PKs(18) = Col_VouObjectNo_C

        Col_VouDepartmentNo_C = New DataColumn()
        Col_VouDepartmentNo_C.ColumnName = "VouDepartmentNo_C"
        Col_VouDepartmentNo_C.DataType = GetType(String)
        Col_VouDepartmentNo_C.DefaultValue = ""
        AR_PKs(19) = Col_VouDepartmentNo_C

        Col_VouSessionNo_C = New DataColumn()
        Col_VouSessionNo_C.ColumnName = "VouSessionNo_C"
        Col_VouSessionNo_C.DataType = GetType(String)
        Col_VouSessionNo_C.DefaultValue = ""
        AR_PKs(20) = Col_VouSessionNo_C

        Col_VouUserNo_C = New DataColumn()
        Col_VouUserNo_C.ColumnName = "VouUserNo_C"
        Col_VouUserNo_C.DataType = GetType(String)
        Col_VouUserNo_C.DefaultValue = ""
        AR_PKs(21) = Col_VouUserNo_C

        Col_FinItemProjectType_C = New DataColumn()
        Col_FinItemProjectType_C.ColumnName = "FinItemProjectType_C"
        Col_FinItemProjectType_C.DataType = GetType(String)
        Col_FinItemProjectType_C.DefaultValue = ""
        ' Index 22 is the array's upper bound, and writing past it throws
        ' IndexOutOfRangeException. Adding a column therefore also means raising the bound in the
        ' Dim above.
        AR_PKs(22) = Col_FinItemProjectType_C

        ' Assigning the array copies only the reference, so arTemp and AR_PKs are the same array.
        arTemp = AR_PKs
        ' AddRange adds the columns in array order, so each ordinal equals its index above. A
        ' repeated ColumnName would make this call throw DuplicateNameException.
        dtShowDataStructure.Columns.AddRange(arTemp)
        ' The table has no rows yet, so it is returned holding only its schema.
        dtShowDataStructure.AcceptChanges()
        Return dtShowDataStructure
    End Function

End Class
