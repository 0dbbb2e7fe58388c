''' <summary>
''' 银行流水单: one FinBankCash row, a bank receipt or payment line. BankAmount is the amount of the
''' line, OverFeeAmount what vouchers have written off against it and OccupyAmount what
''' unvouchered FinBankCashDtl lines hold. SaveToDB inserts while BankCashID is not positive and
''' updates otherwise.
''' </summary>
Public Class FinBankCash
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Column order shared by the insert, the update and the value array in SaveToDB; a column
    ''' added here needs its value at the same position in oValues. The update turns "A,B" into
    ''' "A=?,B" and appends "=?", giving "A=?,B=?".
    ''' </summary>
    Private Const strFields As String = "BankCashCode,BankDate,BankNo,BankName,BankAmount,BankCurrency,SettledType,CdtDbtObjectNo,CdtDbtObjectName,OverFeeAmount,OccupyAmount,DepartmentNo,SectionNo,MakingDate,MakingPersonNo,LatestDate,LatestPersonNo"

    Public Property ErrorMessage As String = ""
    ''' <summary>
    ''' -1 marks a row not yet stored. SaveToDB inserts for any value of 0 or less and then replaces
    ''' it with the new identity.
    ''' </summary>
    Public Property BankCashID As Integer = -1
    Public Property BankCashCode As String = ""               '流水单号
    Public Property BankDate As Date = CDate("1900-01-01")     '银行日期
    Public Property BankNo As String = ""                     '银行账号
    Public Property BankName As String = ""                   '银行名称
    Public Property BankAmount As Decimal                     '流水金额
    Public Property BankCurrency As Integer                   '币种
    Public Property SettledType As Integer                    '结算方式
    Public Property CdtDbtObjectNo As String = ""             '收付对象
    Public Property CdtDbtObjectName As String = ""
    Public Property OverFeeAmount As Decimal                  '已核销金额
    Public Property OccupyAmount As Decimal                   '占用金额
    Public Property DepartmentNo As String = ""
    Public Property SectionNo As String = ""
    Public Property MakingDate As Date = CDate("1900-01-01")
    Public Property MakingPersonNo As String = ""
    Public Property LatestDate As Date = CDate("1900-01-01")
    Public Property LatestPersonNo As String = ""

    ''' <summary>
    ''' Stores the service only when its connection is open; on False, G_objService keeps its
    ''' previous value. LoadFromDB, SaveToDB and NewCommand all run on G_objService.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Empties every field; BankCashID goes back to -1 so the next SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        BankCashID = -1 : BankCashCode = "" : BankDate = CDate("1900-01-01") : BankNo = "" : BankName = ""
        BankAmount = 0 : BankCurrency = 0 : SettledType = 0 : CdtDbtObjectNo = "" : CdtDbtObjectName = ""
        OverFeeAmount = 0 : OccupyAmount = 0 : DepartmentNo = "" : SectionNo = ""
        MakingDate = CDate("1900-01-01") : MakingPersonNo = "" : LatestDate = CDate("1900-01-01") : LatestPersonNo = ""
        ErrorMessage = ""
    End Sub

    ''' <summary>
    ''' Reads one row by key. When no row matches, it sets ErrorMessage and returns False with every
    ''' property left as it was. Otherwise each column passes through SB_MyVal, SB_MyTrim or
    ''' DB_MyDate before it is assigned.
    ''' </summary>
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As ADODB.Recordset = NewCommand("Select BankCashID," & strFields & " From FinBankCash Where BankCashID=?", lKey).Execute()
        If rsData.EOF Then
            ErrorMessage = "银行流水单不存在！"
            Return False
        End If
        With rsData.Fields
            BankCashID = G_objService.SB_MyVal(.Item("BankCashID").Value)
            BankCashCode = G_objService.SB_MyTrim(.Item("BankCashCode").Value)
            BankDate = G_objService.DB_MyDate(.Item("BankDate").Value)
            BankNo = G_objService.SB_MyTrim(.Item("BankNo").Value)
            BankName = G_objService.SB_MyTrim(.Item("BankName").Value)
            BankAmount = G_objService.SB_MyVal(.Item("BankAmount").Value)
            BankCurrency = G_objService.SB_MyVal(.Item("BankCurrency").Value)
            SettledType = G_objService.SB_MyVal(.Item("SettledType").Value)
            CdtDbtObjectNo = G_objService.SB_MyTrim(.Item("CdtDbtObjectNo").Value)
            CdtDbtObjectName = G_objService.SB_MyTrim(.Item("CdtDbtObjectName").Value)
            OverFeeAmount = G_objService.SB_MyVal(.Item("OverFeeAmount").Value)
            OccupyAmount = G_objService.SB_MyVal(.Item("OccupyAmount").Value)
            DepartmentNo = G_objService.SB_MyTrim(.Item("DepartmentNo").Value)
            SectionNo = G_objService.SB_MyTrim(.Item("SectionNo").Value)
            MakingDate = G_objService.DB_MyDate(.Item("MakingDate").Value)
            MakingPersonNo = G_objService.SB_MyTrim(.Item("MakingPersonNo").Value)
            LatestDate = G_objService.DB_MyDate(.Item("LatestDate").Value)
            LatestPersonNo = G_objService.SB_MyTrim(.Item("LatestPersonNo").Value)
        End With
        Return True
    End Function

    ''' <summary>
    ''' Returns False with ErrorMessage set on any exception, or when the insert yields no positive
    ''' identity. If an exception occurs before the identity is read, BankCashID keeps its old
    ''' value.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Same order as strFields: 17 values, one per ? placeholder.
        Dim oValues() As Object = {BankCashCode, BankDate, BankNo, BankName, BankAmount, BankCurrency, SettledType, CdtDbtObjectNo, CdtDbtObjectName,
                                   OverFeeAmount, OccupyAmount, DepartmentNo, SectionNo, MakingDate, MakingPersonNo, LatestDate, LatestPersonNo}
        Try
            If BankCashID <= 0 Then
                ' One ? per value, then SCOPE_IDENTITY returns the new BankCashID in the same
                ' batch. SET NOCOUNT ON stops the insert's row count from coming back ahead of
                ' that result, so Fields(0) reads the identity.
                Dim rsID As ADODB.Recordset = NewCommand("SET NOCOUNT ON;Insert Into FinBankCash (" & strFields & ") Values (" & String.Join(",", Enumerable.Repeat("?", oValues.Length)) & ");SELECT SCOPE_IDENTITY()", oValues).Execute()
                BankCashID = G_objService.SB_MyVal(rsID.Fields(0).Value)
                If BankCashID <= 0 Then ErrorMessage = "新增数据错误!" : Return False
            Else
                ' BankCashID is appended after the 17 values so that it binds to the final ? in
                ' the Where clause.
                NewCommand("Update FinBankCash Set " & strFields.Replace(",", "=?,") & "=? Where BankCashID=?", oValues.Concat({BankCashID}).ToArray()).Execute()
            End If
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ' A text command on the service's connection with one ? parameter per value, in order.
    Private Function NewCommand(ByVal strSQL As String, ByVal ParamArray oValues() As Object) As ADODB.Command
        ' Parameters are unnamed adVariant inputs bound by position, so the count and order of
        ' oValues must match the ? marks in strSQL.
        Dim cmdSQL As New ADODB.Command
        cmdSQL.ActiveConnection = G_objService.DBConnection
        cmdSQL.CommandText = strSQL
        For Each oValue As Object In oValues
            cmdSQL.Parameters.Append(cmdSQL.CreateParameter("", ADODB.DataTypeEnum.adVariant, ADODB.ParameterDirectionEnum.adParamInput, 0, oValue))
        Next
        Return cmdSQL
    End Function
End Class
