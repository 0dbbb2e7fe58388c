' Builds a subject balance report as a DataTable from base rows fetched by
' _GETReport_BMS_DataBasic_SubjectBalance. The public entry passes its arguments straight to the
' line builder, and on any exception it returns an empty table with the same layout. The line
' builder groups the base rows by item number, currency, rates, the six dimension columns and
' FinItemType, summing twelve amount columns. It then builds one section per FinItemType in a
' working table: detail rows from _GETReport_BMS_SubjectBalance_Line_Full, optional per-currency
' subtotals and a local subtotal. After the sections it appends grand totals. The working table
' and the result table share one schema function, so their column names match when
' _GETReport_BMS_MatchMT_SubjectBalance is handed both.
Option Explicit On
Option Strict On

Imports VB = Microsoft.VisualBasic

Partial Public Class FunReport


    ''' <summary>
    ''' Public entry for the report. The two SQL strings are passed on to the base-data fetch, the
    ''' six bIsVou flags choose the dimensions, bIsForeignCurrency switches on per-currency rows,
    ''' and lStartLevel, lEndLevel and bIsExpand go to the detail builder. Any exception raised
    ''' while the report is built is caught here.
    ''' </summary>
    Public Function GETReport_BMS_SubjectBalance(ByVal strAttSQL_Before As String, ByVal strAttSQL_Current As String, ByVal bIsVouDepartment As Boolean, ByVal bIsVouSession As Boolean, ByVal bIsVouUser As Boolean, ByVal bIsVouCostObject As Boolean, ByVal bIsVouObject As Boolean, ByVal bIsVouProject As Boolean, ByVal bIsForeignCurrency As Boolean, ByVal lStartLevel As Integer, ByVal lEndLevel As Integer, ByVal bIsExpand As Boolean) As DataTable
        Try
            Dim myDataTable As DataTable
            myDataTable = _GETReport_BMS_SubjectBalance_Line(strAttSQL_Before, strAttSQL_Current, bIsVouDepartment, bIsVouSession, bIsVouUser, bIsVouCostObject, bIsVouObject, bIsVouProject, bIsForeignCurrency, lStartLevel, lEndLevel, bIsExpand)

            Return myDataTable
        Catch ex As Exception
            ' Only the exception message is logged, under this method's name. The stack trace is
            ' not kept, so a failure deep in the grouping shows up only as its message text.
            G_objService.Sys_WriteDebug("GETReport_BMS_SubjectBalance", ex.Message)
            ' Returns a fresh empty table built by the schema function. On failure the caller
            ' still gets all 23 columns, with no rows, rather than an exception.
            Return _GETReport_BMS_ShowDataStructure_SubjectBalance()
        End Try
    End Function

    ''' <summary>
    ''' Creates an empty table with 23 columns in a fixed order. Positions 0 to 4 hold descriptive
    ''' text (level, item number, name, debit/credit flag, currency). Positions 5 to 16 hold twelve
    ''' amounts: original and local, debit and credit, each as begin, current and end. Positions 17
    ''' to 22 hold the six dimension values. Every column is typed String, so the numeric values
    ''' written later by the line builder are stored as text.
    ''' </summary>
    Private Function _GETReport_BMS_ShowDataStructure_SubjectBalance() As DataTable
        Dim myDataTable As New DataTable
        ' A VB array bound is the upper index, so 22 gives the 23 slots filled below. Adding a
        ' column means raising this bound and assigning the new column to the next index.
        Dim myDataColumn(22) As DataColumn

        Dim myDataColumn_FinItemLevel As DataColumn
        Dim myDataColumn_FinItemNo As DataColumn
        Dim myDataColumn_FinItemName As DataColumn
        Dim myDataColumn_DebitCreditFlag As DataColumn
        Dim myDataColumn_Currency As DataColumn
        Dim myDataColumn_Original_Debit_Begin As DataColumn
        Dim myDataColumn_Original_Debit_Current As DataColumn
        Dim myDataColumn_Original_Debit_End As DataColumn
        Dim myDataColumn_Original_Credit_Begin As DataColumn
        Dim myDataColumn_Original_Credit_Current As DataColumn
        Dim myDataColumn_Original_Credit_End As DataColumn
        Dim myDataColumn_Local_Debit_Begin As DataColumn
        Dim myDataColumn_Local_Debit_Current As DataColumn
        Dim myDataColumn_Local_Debit_End As DataColumn
        Dim myDataColumn_Local_Credit_Begin As DataColumn
        Dim myDataColumn_Local_Credit_Current As DataColumn
        Dim myDataColumn_Local_Credit_End As DataColumn
        Dim myDataColumn_VouDepartment As DataColumn
        Dim myDataColumn_VouSession As DataColumn
        Dim myDataColumn_VouUser As DataColumn
        Dim myDataColumn_VouCostObject As DataColumn
        Dim myDataColumn_VouObject As DataColumn
        Dim myDataColumn_VouProject As DataColumn


        myDataColumn_FinItemLevel = New DataColumn
        myDataColumn_FinItemLevel.ColumnName = "FinItemLevel"
        myDataColumn_FinItemLevel.DataType = GetType(String)
        myDataColumn_FinItemLevel.DefaultValue = ""
        myDataColumn(0) = myDataColumn_FinItemLevel

        myDataColumn_FinItemNo = New DataColumn
        myDataColumn_FinItemNo.ColumnName = "FinItemNo"
        myDataColumn_FinItemNo.DataType = GetType(String)
        myDataColumn_FinItemNo.DefaultValue = ""
        myDataColumn(1) = myDataColumn_FinItemNo

        myDataColumn_FinItemName = New DataColumn
        myDataColumn_FinItemName.ColumnName = "FinItemName"
        myDataColumn_FinItemName.DataType = GetType(String)
        myDataColumn_FinItemName.DefaultValue = ""
        myDataColumn(2) = myDataColumn_FinItemName

        myDataColumn_DebitCreditFlag = New DataColumn
        myDataColumn_DebitCreditFlag.ColumnName = "DebitCreditFlag"
        myDataColumn_DebitCreditFlag.DataType = GetType(String)
        myDataColumn_DebitCreditFlag.DefaultValue = ""
        myDataColumn(3) = myDataColumn_DebitCreditFlag

        myDataColumn_Currency = New DataColumn
        myDataColumn_Currency.ColumnName = "Currency"
        myDataColumn_Currency.DataType = GetType(String)
        myDataColumn_Currency.DefaultValue = ""
        myDataColumn(4) = myDataColumn_Currency

        myDataColumn_Original_Debit_Begin = New DataColumn
        myDataColumn_Original_Debit_Begin.ColumnName = "Original_Debit_Begin"
        myDataColumn_Original_Debit_Begin.DataType = GetType(String)
        ' Each amount column gets 0 as its default instead of an empty string. Rows that set only
        ' some amounts, such as the local subtotal and total rows, therefore show 0 in the columns
        ' they leave untouched.
        myDataColumn_Original_Debit_Begin.DefaultValue = 0
        myDataColumn(5) = myDataColumn_Original_Debit_Begin

        myDataColumn_Original_Debit_Current = New DataColumn
        myDataColumn_Original_Debit_Current.ColumnName = "Original_Debit_Current"
        myDataColumn_Original_Debit_Current.DataType = GetType(String)
        myDataColumn_Original_Debit_Current.DefaultValue = 0
        myDataColumn(6) = myDataColumn_Original_Debit_Current

        myDataColumn_Original_Debit_End = New DataColumn
        myDataColumn_Original_Debit_End.ColumnName = "Original_Debit_End"
        myDataColumn_Original_Debit_End.DataType = GetType(String)
        myDataColumn_Original_Debit_End.DefaultValue = 0
        myDataColumn(7) = myDataColumn_Original_Debit_End

        myDataColumn_Original_Credit_Begin = New DataColumn
        myDataColumn_Original_Credit_Begin.ColumnName = "Original_Credit_Begin"
        myDataColumn_Original_Credit_Begin.DataType = GetType(String)
        myDataColumn_Original_Credit_Begin.DefaultValue = 0
        myDataColumn(8) = myDataColumn_Original_Credit_Begin

        myDataColumn_Original_Credit_Current = New DataColumn
        myDataColumn_Original_Credit_Current.ColumnName = "Original_Credit_Current"
        myDataColumn_Original_Credit_Current.DataType = GetType(String)
        myDataColumn_Original_Credit_Current.DefaultValue = 0
        myDataColumn(9) = myDataColumn_Original_Credit_Current

        myDataColumn_Original_Credit_End = New DataColumn
        myDataColumn_Original_Credit_End.ColumnName = "Original_Credit_End"
        myDataColumn_Original_Credit_End.DataType = GetType(String)
        myDataColumn_Original_Credit_End.DefaultValue = 0
        myDataColumn(10) = myDataColumn_Original_Credit_End

        myDataColumn_Local_Debit_Begin = New DataColumn
        myDataColumn_Local_Debit_Begin.ColumnName = "Local_Debit_Begin"
        myDataColumn_Local_Debit_Begin.DataType = GetType(String)
        myDataColumn_Local_Debit_Begin.DefaultValue = 0
        myDataColumn(11) = myDataColumn_Local_Debit_Begin

        myDataColumn_Local_Debit_Current = New DataColumn
        myDataColumn_Local_Debit_Current.ColumnName = "Local_Debit_Current"
        myDataColumn_Local_Debit_Current.DataType = GetType(String)
        myDataColumn_Local_Debit_Current.DefaultValue = 0
        myDataColumn(12) = myDataColumn_Local_Debit_Current

        myDataColumn_Local_Debit_End = New DataColumn
        myDataColumn_Local_Debit_End.ColumnName = "Local_Debit_End"
        myDataColumn_Local_Debit_End.DataType = GetType(String)
        myDataColumn_Local_Debit_End.DefaultValue = 0
        myDataColumn(13) = myDataColumn_Local_Debit_End

        myDataColumn_Local_Credit_Begin = New DataColumn
        myDataColumn_Local_Credit_Begin.ColumnName = "Local_Credit_Begin"
        myDataColumn_Local_Credit_Begin.DataType = GetType(String)
        myDataColumn_Local_Credit_Begin.DefaultValue = 0
        myDataColumn(14) = myDataColumn_Local_Credit_Begin

        myDataColumn_Local_Credit_Current = New DataColumn
        myDataColumn_Local_Credit_Current.ColumnName = "Local_Credit_Current"
        myDataColumn_Local_Credit_Current.DataType = GetType(String)
        myDataColumn_Local_Credit_Current.DefaultValue = 0
        myDataColumn(15) = myDataColumn_Local_Credit_Current

        myDataColumn_Local_Credit_End = New DataColumn
        myDataColumn_Local_Credit_End.ColumnName = "Local_Credit_End"
        myDataColumn_Local_Credit_End.DataType = GetType(String)
        myDataColumn_Local_Credit_End.DefaultValue = 0
        myDataColumn(16) = myDataColumn_Local_Credit_End

        ' The dimension columns default to an empty string, so rows that have no dimension value,
        ' including every subtotal and total row, show blank here.
        myDataColumn_VouDepartment = New DataColumn
        myDataColumn_VouDepartment.ColumnName = "VouDepartment"
        myDataColumn_VouDepartment.DataType = GetType(String)
        myDataColumn_VouDepartment.DefaultValue = ""
        myDataColumn(17) = myDataColumn_VouDepartment

        myDataColumn_VouSession = New DataColumn
        myDataColumn_VouSession.ColumnName = "VouSession"
        myDataColumn_VouSession.DataType = GetType(String)
        myDataColumn_VouSession.DefaultValue = ""
        myDataColumn(18) = myDataColumn_VouSession

        myDataColumn_VouUser = New DataColumn
        myDataColumn_VouUser.ColumnName = "VouUser"
        myDataColumn_VouUser.DataType = GetType(String)
        myDataColumn_VouUser.DefaultValue = ""
        myDataColumn(19) = myDataColumn_VouUser

        myDataColumn_VouCostObject = New DataColumn
        myDataColumn_VouCostObject.ColumnName = "VouCostObject"
        myDataColumn_VouCostObject.DataType = GetType(String)
        myDataColumn_VouCostObject.DefaultValue = ""
        myDataColumn(20) = myDataColumn_VouCostObject

        myDataColumn_VouObject = New DataColumn
        myDataColumn_VouObject.ColumnName = "VouObject"
        myDataColumn_VouObject.DataType = GetType(String)
        myDataColumn_VouObject.DefaultValue = ""
        myDataColumn(21) = myDataColumn_VouObject

        myDataColumn_VouProject = New DataColumn
        myDataColumn_VouProject.ColumnName = "VouProject"
        myDataColumn_VouProject.DataType = GetType(String)
        myDataColumn_VouProject.DefaultValue = ""
        myDataColumn(22) = myDataColumn_VouProject

        ' AddRange adds the columns in array order, so a column's position in the table is the
        ' index it was given above.
        myDataTable.Columns.AddRange(myDataColumn)
        myDataTable.AcceptChanges()

        Return myDataTable
    End Function

    ''' <summary>
    ''' Builds the report rows. It creates the result shape, checks and defaults the level range,
    ''' and fetches and groups the base data. It then writes each FinItemType section and the grand
    ''' totals into a working table and passes that table to the matching step, which fills the
    ''' result.
    ''' </summary>
    Private Function _GETReport_BMS_SubjectBalance_Line(ByVal strAttSQL_Before As String, ByVal strAttSQL_Current As String, ByVal bIsVouDepartment As Boolean, ByVal bIsVouSession As Boolean, ByVal bIsVouUser As Boolean, ByVal bIsVouCostObject As Boolean, ByVal bIsVouObject As Boolean, ByVal bIsVouProject As Boolean, ByVal bIsForeignCurrency As Boolean, ByVal lStartLevel As Integer, ByVal lEndLevel As Integer, ByVal bIsExpand As Boolean) As DataTable
        Dim myDataTable_Result As DataTable

        Dim bIsNoVou As Boolean

        Dim myDataTable_Current As DataTable
        Dim myDataTable_Before As DataTable

        ' The result table is created before any check. Every early return below therefore hands
        ' back a correctly shaped empty table rather than Nothing.
        myDataTable_Result = _GETReport_BMS_ShowDataStructure_SubjectBalance()

        ' An inverted range is rejected only when both levels are positive. For example, start 5
        ' and end 2 returns an empty report, while start 5 and end 0 goes on and becomes 5 to 10
        ' through the defaults below.
        If lStartLevel > 0 Then
            If lEndLevel > 0 Then
                If lStartLevel > lEndLevel Then
                    Return myDataTable_Result
                End If
            End If
        End If

        ' A start level of zero or below means "from the top" and becomes 1.
        If lStartLevel <= 0 Then
            lStartLevel = 1
        End If
        ' An end level of zero or below becomes 10. For example, start 3 and end -1 gives the
        ' range 3 to 10.
        If lEndLevel <= 0 Then
            lEndLevel = 10
        End If

        ' Both SQL strings are passed to the base-data fetch. A Nothing result is logged as a
        ' failure, while a table with zero rows is not logged; either way the empty result is
        ' returned, with no subtotal or total rows.
        myDataTable_Before = _GETReport_BMS_DataBasic_SubjectBalance(strAttSQL_Before, strAttSQL_Current)

        If myDataTable_Before Is Nothing Then
            G_objService.Sys_WriteDebug("_GETReport_BMS_SubjectBalance_Line", "获取基础数据失败")
            Return myDataTable_Result
        End If

        If myDataTable_Before.Rows.Count = 0 Then
            Return myDataTable_Result
        End If

        ' The working table uses the same schema as the result. It collects the detail, subtotal
        ' and total rows in their final order before they are mapped into the result.
        myDataTable_Current = _GETReport_BMS_ShowDataStructure_SubjectBalance()

        Dim lLength As Integer = GET_FinItemNoLen(lStartLevel)

        ' bIsNoVou becomes True only when all six dimension flags are False. It is passed to the
        ' detail builder for every section.
        bIsNoVou = False
        If Not bIsVouDepartment Then
            If Not bIsVouSession Then
                If Not bIsVouUser Then
                    If Not bIsVouCostObject Then
                        If Not bIsVouObject Then
                            If Not bIsVouProject Then
                                bIsNoVou = True
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Groups the base rows on twelve keys and sums each of the twelve amount columns per
        ' group. For example, two rows with equal keys and Local_Debit_Current of 100 and 50
        ' become one group holding 150. Each key and amount is read with CType, so a DBNull or a
        ' non-numeric value in Currency, Price, a rate, FinItemType or an amount makes the cast
        ' throw. The public entry catches that and returns an empty table.
        Dim query = From vou As DataRow In myDataTable_Before.AsEnumerable
                    Group By FinItemNo = CType(vou("FinItemNo"), String),
                             Currency = CType(vou("Currency"), Double),
                             Price = CType(vou("Price"), Double),
                             ForeignCurrencyExchange = CType(vou("ForeignCurrencyExchange"), Double),
                             LocalExchange = CType(vou("LocalExchange"), Double),
                             VouDepartment = CType(vou("VouDepartment"), String),
                             VouSession = CType(vou("VouSession"), String),
                             VouUser = CType(vou("VouUser"), String),
                             VouCostObject = CType(vou("VouCostObject"), String),
                             VouObject = CType(vou("VouObject"), String),
                             VouProject = CType(vou("VouProject"), String),
                             FinItemType = CType(vou("FinItemType"), Double)
                    Into OnlyVouItem = Group,
                         Original_Debit_Begin = Sum(CType(vou("Original_Debit_Begin"), Double)),
                         Original_Debit_Current = Sum(CType(vou("Original_Debit_Current"), Double)),
                         Original_Debit_End = Sum(CType(vou("Original_Debit_End"), Double)),
                         Original_Credit_Begin = Sum(CType(vou("Original_Credit_Begin"), Double)),
                         Original_Credit_Current = Sum(CType(vou("Original_Credit_Current"), Double)),
                         Original_Credit_End = Sum(CType(vou("Original_Credit_End"), Double)),
                         Local_Debit_Begin = Sum(CType(vou("Local_Debit_Begin"), Double)),
                         Local_Debit_Current = Sum(CType(vou("Local_Debit_Current"), Double)),
                         Local_Debit_End = Sum(CType(vou("Local_Debit_End"), Double)),
                         Local_Credit_Begin = Sum(CType(vou("Local_Credit_Begin"), Double)),
                         Local_Credit_Current = Sum(CType(vou("Local_Credit_Current"), Double)),
                         Local_Credit_End = Sum(CType(vou("Local_Credit_End"), Double))

        ' Keeps the keys and sums but drops Price and the grouped rows. Base rows that differ only
        ' in Price therefore remain separate entries whose visible keys are identical.
        Dim query1 = From vou1 In query
                     Select vou1.FinItemNo, vou1.Currency, vou1.ForeignCurrencyExchange, vou1.LocalExchange,
                            vou1.VouDepartment, vou1.VouSession, vou1.VouUser, vou1.VouCostObject, vou1.VouObject, vou1.VouProject,
                            vou1.FinItemType,
                            vou1.Original_Debit_Begin, vou1.Original_Debit_Current, vou1.Original_Debit_End,
                            vou1.Original_Credit_Begin, vou1.Original_Credit_Current, vou1.Original_Credit_End,
                            vou1.Local_Debit_Begin, vou1.Local_Debit_Current, vou1.Local_Debit_End,
                            vou1.Local_Credit_Begin, vou1.Local_Credit_Current, vou1.Local_Credit_End

        ' Splits the grouped rows by FinItemType. LINQ Group By keeps the order in which each type
        ' first appears, so the report sections follow the order of the base data, not the numeric
        ' order of the types.
        Dim query2 = From v In query1
                     Group By FinItemType = v.FinItemType Into Group

        ' Each pass appends one section to the working table: detail rows, then the per-currency
        ' subtotals if requested, then one local subtotal. The grand totals come only after the
        ' last section.
        For Each v1 In query2

            '添加金额基础数据
            If _GETReport_BMS_SubjectBalance_Line_Full(myDataTable_Current, (v1.Group).ToArray, lStartLevel, lEndLevel, bIsExpand, "", bIsNoVou) = False Then
                Return myDataTable_Result
            End If

            '增加币种小计
            If bIsForeignCurrency = True Then
                ' Adds one subtotal per currency within this section, sorted by the numeric
                ' currency value. For example, a section with currencies 2 and 1 gets two rows,
                ' with currency 1 first.
                Dim query9 = From v3 In v1.Group
                             Group By Currency = v3.Currency
                             Into Original_Debit_Begin = Sum(v3.Original_Debit_Begin),
                                  Original_Debit_Current = Sum(v3.Original_Debit_Current),
                                  Original_Debit_End = Sum(v3.Original_Debit_End),
                                  Original_Credit_Begin = Sum(v3.Original_Credit_Begin),
                                  Original_Credit_Current = Sum(v3.Original_Credit_Current),
                                  Original_Credit_End = Sum(v3.Original_Credit_End),
                                  Local_Debit_Begin = Sum(v3.Local_Debit_Begin),
                                  Local_Debit_Current = Sum(v3.Local_Debit_Current),
                                  Local_Debit_End = Sum(v3.Local_Debit_End),
                                  Local_Credit_Begin = Sum(v3.Local_Credit_Begin),
                                  Local_Credit_Current = Sum(v3.Local_Credit_Current),
                                  Local_Credit_End = Sum(v3.Local_Credit_End)
                             Order By Currency Ascending

                ' Each row is added to the table first and filled afterwards, which works because
                ' Item writes go into a row that is already attached. The marker SubTotal_Currency
                ' in FinItemNo sets these rows apart from detail rows, and DebitCreditFlag carries
                ' the section's FinItemType, written as text.
                For Each v2 In query9
                    Dim myDataRow_Current_SubTotal As DataRow
                    myDataRow_Current_SubTotal = myDataTable_Current.NewRow
                    myDataTable_Current.Rows.Add(myDataRow_Current_SubTotal)
                    myDataRow_Current_SubTotal.Item("FinItemNo") = "SubTotal_Currency"
                    myDataRow_Current_SubTotal.Item("Currency") = v2.Currency
                    myDataRow_Current_SubTotal.Item("FinItemName") = ""
                    myDataRow_Current_SubTotal.Item("DebitCreditFlag") = v1.FinItemType
                    myDataRow_Current_SubTotal.Item("Original_Debit_Begin") = v2.Original_Debit_Begin
                    myDataRow_Current_SubTotal.Item("Original_Debit_Current") = v2.Original_Debit_Current
                    myDataRow_Current_SubTotal.Item("Original_Debit_End") = v2.Original_Debit_End
                    myDataRow_Current_SubTotal.Item("Original_Credit_Begin") = v2.Original_Credit_Begin
                    myDataRow_Current_SubTotal.Item("Original_Credit_Current") = v2.Original_Credit_Current
                    myDataRow_Current_SubTotal.Item("Original_Credit_End") = v2.Original_Credit_End
                    myDataRow_Current_SubTotal.Item("Local_Debit_Begin") = v2.Local_Debit_Begin
                    myDataRow_Current_SubTotal.Item("Local_Debit_Current") = v2.Local_Debit_Current
                    myDataRow_Current_SubTotal.Item("Local_Debit_End") = v2.Local_Debit_End
                    myDataRow_Current_SubTotal.Item("Local_Credit_Begin") = v2.Local_Credit_Begin
                    myDataRow_Current_SubTotal.Item("Local_Credit_Current") = v2.Local_Credit_Current
                    myDataRow_Current_SubTotal.Item("Local_Credit_End") = v2.Local_Credit_End
                Next
            End If

            '增加小计（本位）
            Dim db1 = Aggregate v3 In v1.Group
                      Into Local_Debit_Begin = Sum(v3.Local_Debit_Begin),
                           Local_Debit_Current = Sum(v3.Local_Debit_Current),
                           Local_Debit_End = Sum(v3.Local_Debit_End),
                           Local_Credit_Begin = Sum(v3.Local_Credit_Begin),
                           Local_Credit_Current = Sum(v3.Local_Credit_Current),
                           Local_Credit_End = Sum(v3.Local_Credit_End)

            ' The local subtotal sums only the local amounts across every currency in the section.
            ' Its original-amount columns keep their default of 0, and its Currency is set to -1
            ' instead of a real currency value.
            Dim myDataRow_Current_SubTotal_Local As DataRow
            myDataRow_Current_SubTotal_Local = myDataTable_Current.NewRow
            myDataTable_Current.Rows.Add(myDataRow_Current_SubTotal_Local)
            ' The marker SubTotal_Local identifies the section's closing row. It is added after
            ' any currency subtotals, so it is always the last row of its section.
            myDataRow_Current_SubTotal_Local.Item("FinItemNo") = "SubTotal_Local"
            myDataRow_Current_SubTotal_Local.Item("Currency") = -1
            myDataRow_Current_SubTotal_Local.Item("FinItemName") = ""
            myDataRow_Current_SubTotal_Local.Item("DebitCreditFlag") = v1.FinItemType
            myDataRow_Current_SubTotal_Local.Item("Local_Debit_Begin") = db1.Local_Debit_Begin
            myDataRow_Current_SubTotal_Local.Item("Local_Debit_Current") = db1.Local_Debit_Current
            myDataRow_Current_SubTotal_Local.Item("Local_Debit_End") = db1.Local_Debit_End
            myDataRow_Current_SubTotal_Local.Item("Local_Credit_Begin") = db1.Local_Credit_Begin
            myDataRow_Current_SubTotal_Local.Item("Local_Credit_Current") = db1.Local_Credit_Current
            myDataRow_Current_SubTotal_Local.Item("Local_Credit_End") = db1.Local_Credit_End
        Next

        '增加合计

        '增加币种合计
        If bIsForeignCurrency = True Then
            ' The grand per-currency totals group over all entries from every section, not over
            ' the section subtotals. They follow the same ascending currency order as the section
            ' subtotals.
            Dim query8 = From v3 In query1
                         Group By Currency = v3.Currency
                         Into Original_Debit_Begin = Sum(v3.Original_Debit_Begin),
                              Original_Debit_Current = Sum(v3.Original_Debit_Current),
                              Original_Debit_End = Sum(v3.Original_Debit_End),
                              Original_Credit_Begin = Sum(v3.Original_Credit_Begin),
                              Original_Credit_Current = Sum(v3.Original_Credit_Current),
                              Original_Credit_End = Sum(v3.Original_Credit_End),
                              Local_Debit_Begin = Sum(v3.Local_Debit_Begin),
                              Local_Debit_Current = Sum(v3.Local_Debit_Current),
                              Local_Debit_End = Sum(v3.Local_Debit_End),
                              Local_Credit_Begin = Sum(v3.Local_Credit_Begin),
                              Local_Credit_Current = Sum(v3.Local_Credit_Current),
                              Local_Credit_End = Sum(v3.Local_Credit_End)
                         Order By Currency Ascending

            For Each v2 In query8
                Dim myDataRow_Current_Total As DataRow
                myDataRow_Current_Total = myDataTable_Current.NewRow
                myDataTable_Current.Rows.Add(myDataRow_Current_Total)
                ' Total_Currency rows put -1 in DebitCreditFlag because they cover every
                ' FinItemType. The real currency value is kept, so these rows can be told apart
                ' from the local grand total.
                myDataRow_Current_Total.Item("FinItemNo") = "Total_Currency"
                myDataRow_Current_Total.Item("Currency") = v2.Currency
                myDataRow_Current_Total.Item("FinItemName") = ""
                myDataRow_Current_Total.Item("DebitCreditFlag") = -1
                myDataRow_Current_Total.Item("Original_Debit_Begin") = v2.Original_Debit_Begin
                myDataRow_Current_Total.Item("Original_Debit_Current") = v2.Original_Debit_Current
                myDataRow_Current_Total.Item("Original_Debit_End") = v2.Original_Debit_End
                myDataRow_Current_Total.Item("Original_Credit_Begin") = v2.Original_Credit_Begin
                myDataRow_Current_Total.Item("Original_Credit_Current") = v2.Original_Credit_Current
                myDataRow_Current_Total.Item("Original_Credit_End") = v2.Original_Credit_End
                myDataRow_Current_Total.Item("Local_Debit_Begin") = v2.Local_Debit_Begin
                myDataRow_Current_Total.Item("Local_Debit_Current") = v2.Local_Debit_Current
                myDataRow_Current_Total.Item("Local_Debit_End") = v2.Local_Debit_End
                myDataRow_Current_Total.Item("Local_Credit_Begin") = v2.Local_Credit_Begin
                myDataRow_Current_Total.Item("Local_Credit_Current") = v2.Local_Credit_Current
                myDataRow_Current_Total.Item("Local_Credit_End") = v2.Local_Credit_End
            Next
        End If


        '增加合计（本位）

        Dim query7 = Aggregate v3 In query1
                     Into Local_Debit_Begin = Sum(v3.Local_Debit_Begin),
                          Local_Debit_Current = Sum(v3.Local_Debit_Current),
                          Local_Debit_End = Sum(v3.Local_Debit_End),
                          Local_Credit_Begin = Sum(v3.Local_Credit_Begin),
                          Local_Credit_Current = Sum(v3.Local_Credit_Current),
                          Local_Credit_End = Sum(v3.Local_Credit_End)

        ' The final local total sums the local amounts over all grouped entries and is appended
        ' last, so it is the final row of the working table. The base data had at least one row to
        ' reach this point, so this row is always produced.
        Dim myDataRow_Current_Total_Local As DataRow
        myDataRow_Current_Total_Local = myDataTable_Current.NewRow
        myDataTable_Current.Rows.Add(myDataRow_Current_Total_Local)
        ' Total_Local has -1 in both Currency and DebitCreditFlag, and its original-amount columns
        ' stay at 0, matching the local subtotal rows.
        myDataRow_Current_Total_Local.Item("FinItemNo") = "Total_Local"
        myDataRow_Current_Total_Local.Item("Currency") = -1
        myDataRow_Current_Total_Local.Item("FinItemName") = ""
        myDataRow_Current_Total_Local.Item("DebitCreditFlag") = -1
        myDataRow_Current_Total_Local.Item("Local_Debit_Begin") = query7.Local_Debit_Begin
        myDataRow_Current_Total_Local.Item("Local_Debit_Current") = query7.Local_Debit_Current
        myDataRow_Current_Total_Local.Item("Local_Debit_End") = query7.Local_Debit_End
        myDataRow_Current_Total_Local.Item("Local_Credit_Begin") = query7.Local_Credit_Begin
        myDataRow_Current_Total_Local.Item("Local_Credit_Current") = query7.Local_Credit_Current
        myDataRow_Current_Total_Local.Item("Local_Credit_End") = query7.Local_Credit_End

        '匹配客户需要的格式
        _GETReport_BMS_MatchMT_SubjectBalance(myDataTable_Result, myDataTable_Current)

        ' The returned table is the one passed to the matching step. The working table is never
        ' returned itself, so only what that step writes into the result reaches the caller.
        Return myDataTable_Result
    End Function

End Class
