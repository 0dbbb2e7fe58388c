' Builds and maintains service invoices by wrapping one SvcInvoice object and linking account rows
' (SvcAccount) and order fee rows (SvcOrderFee) to it. A caller first hands over a connected
' server with SetService, then either loads an existing invoice or works on a fresh one in Origin
' status. CombineAccount and MakeFeeToInvoice require Origin status, while AddAccount, AddOrderFee
' and the ReMake methods refuse it. Invoice creation follows one path: copy header fields from the
' first account or fee and its order bill, save the invoice to obtain its InvoiceID, then run SQL
' batches that stamp the source rows with that ID and insert SvcInvoiceFee rows copied from
' SvcOrderFee. ErrorMessage exposes the text left by the last failure.
Imports CalvoBex
Imports ADODB
Public Class SvcCBInvoice
    Inherits SysBaseCargo
#Region "类实体"
    ''' <summary>
    ''' Holds the last failure text; LoadFromDB appends to it, while the other methods overwrite it.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' The wrapped invoice, created in the constructor; every header field, status and save goes
    ''' through it.
    ''' </summary>
    Private objInvo As SvcInvoice
#End Region
#Region "类属性"
    Public ReadOnly Property Obj_Invoice() As SvcInvoice
        Get
            Return objInvo
        End Get
    End Property
    '有效-Effective/无效-Invalid/初始-Origin/锁定-Locked
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Dim bStatus As Boolean
            ' Every branch returns the wrapped invoice's status unchanged.
            If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin Then
                Return objInvo.ObjStatus
            Else
                bStatus = False
                If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Locked Then
                    bStatus = True
                End If
            End If
            Return objInvo.ObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Only writes to the invoice when the value differs.
            If objInvo.ObjStatus <> Value Then
                objInvo.ObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region
#Region "方法"
#Region "公有方法"
    '构造函数
    Public Sub New()
        MyBase.New()
        objInvo = New SvcInvoice
        SetDefaultNew()
    End Sub
    '指派服务器
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The server is stored only when it reports a live connection; otherwise nothing changes
        ' and False is returned.
        If objSvc.DB_IsConnect = True Then
            ' Every database call in this class goes through G_objService, so this must run before
            ' any load, save or combine.
            G_objService = objSvc
            SetServiceOther()
            Return True
        Else
            Return False
        End If
    End Function
    '读取数据
    Public Function LoadFromDB(ByVal lKey As Integer) As Boolean
        '预计出错时转到的行
        On Error GoTo L1
        ' Negative keys are rejected before any database access.
        If lKey < 0 Then Return False
        Dim bFound As Boolean : bFound = False
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                bFound = True
            Else
                ' A failed load leaves through here with the default False and keeps the current
                ' data and message.
                Exit Function
            End If
        Else '无连接
            strErrorMsg = "没有数据库联结!"
            ' Jumps to the error block so the data is cleared and the message is kept.
            GoTo L1
        End If
        Return bFound
L1:     '出错时转到
        ' Reached on a missing connection or on any runtime error, including an unassigned server;
        ' the invoice data is cleared and the error text is appended to any message already set.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '保存数据-
    Public Function SaveToDB() As Boolean
        ' Origin status marks an invoice not yet in the database; only that path runs the
        ' post-save step.
        If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin Then
            If objInvo.SaveToDB = True Then
                '新积载处理
                AfterSaveNew()
                Return True
            Else
                strErrorMsg = objInvo.ErrorMessage
                Return False
            End If
        Else
            If objInvo.SaveToDB = True Then Return True
            strErrorMsg = objInvo.ErrorMessage
            Return False
        End If
    End Function
    '拷贝数据
    Public Function CopyFromDB(Optional ByVal lBillKey As Integer = -1) As Boolean
        ' With no argument, the currently loaded invoice's ID is used; if that is also negative,
        ' nothing is loaded.
        If lBillKey < 0 Then lBillKey = objInvo.InvoiceID
        If lBillKey < 0 Then Return False
        If LoadFromDB(lBillKey) = True Then
            '拷贝数据处理
            CopyOrderBill()
            Return True
        Else
            Return False
        End If
    End Function
#End Region
#Region "私有方法"
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo L0
        Dim bFound As Boolean
        bFound = False
        If objInvo.LoadFromDB(lOrderBillKey) = True Then
            bFound = True
        Else
            ' A False result from the invoice's own load is returned directly instead of going to
            ' the error block, so no error text is appended.
            Return bFound '装载出错时退出，而不是出错转到
        End If
        Return bFound
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '清除数据
    Public Sub ClearData()
        ' Passes False, which differs from the True used when preparing a copy.
        objInvo.ClearData(False)
    End Sub
    '新积载:默认数据
    Private Sub SetDefaultNew()
        '清空变量
        ClearData()
    End Sub
    '设置类服务其它设置
    Private Sub SetServiceOther()
        ' Passes the current server down to the wrapped invoice so its own loads and saves use the
        ' same connection.
        objInvo.SetService(G_objService)
    End Sub
    '拷贝提单:默认数据
    Private Sub CopyOrderBill()
        '将状态设置为新单
        objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin
        '清除一些不应该copy的值
        objInvo.ClearData(True) '最终清除的值(要仔细设置)
    End Sub

    '新积载:保存后
    Private Sub AfterSaveNew()
        ' Runs only after a successful save of an Origin invoice and saves the invoice once more.
        objInvo.SaveToDB()
    End Sub
#End Region
#Region "选择的"
    '并票时只能选择
    Public Function AddAccount(ByVal bAdd As Boolean, ByVal strAccIDs As String, ByVal bAccToInvo As Boolean) As Boolean
        ' Adds or removes accounts on an invoice that already exists (status not Origin), and
        ' returns True once the work is issued.
        Dim bSigle As Boolean
        Dim i As Integer, lAccID As Integer
        Dim objAcc As New SvcAccount
        Dim strSQL As String = ""
        If strAccIDs = "" Then Return False
        If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin Then
            strErrorMsg = "当前状态错误,不能为初始！"
            Return False
        End If
        ' Removal path: for each ID it deletes the SvcInvoAcc link and resets SvcAccount.InvoID to
        ' -1, all in one batch; Val turns a non-numeric item into 0.
        If bAdd = False Then '删除
            Dim strAccID As String
            For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                strAccID = G_objService.SB_SeperateGetItem(strAccIDs, i, ",")
                strSQL = strSQL & "Delete SvcInvoAcc Where AccountID=" & Val(strAccID) & vbCrLf
                strSQL = strSQL & "Update SvcAccount Set InvoID=-1 Where AccountID=" & Val(strAccID) & vbCrLf
            Next
            If strSQL <> "" Then
                G_objService.DB_ExecSelectSQL(strSQL, False)
            End If
            Return True
        End If
        '------------------------------------------
        objAcc.SetService(G_objService)
        objInvo.SetService(G_objService)
        ' The first ID in the list supplies the header fields copied below.
        lAccID = G_objService.SB_SeperateGetItem(strAccIDs, 1, ",")
        '添加费用到发票费用表中
        If bAccToInvo = True Then
            If objAcc.LoadFromDB(lAccID) = True Then
                bSigle = True
                objInvo.AccountObjectNo = objAcc.AccountObjectNo
                objInvo.AccountType = objAcc.AccountType
                objInvo.CurrencyType = objAcc.CurrencyType
                objInvo.ObjectName = objAcc.ObjectName
                objInvo.DepartmentNo = objAcc.DepartmentNo
                objInvo.TitleObjectNo = objAcc.TitleObjectNo
                objInvo.OrderBillID = objAcc.OrderBillID
                objInvo.HBillID = objAcc.HBillID
                CombineOBL(objAcc.OrderBillID, objAcc.HBillID, bSigle)
                If SaveToDB() = True Then
                    '拆消对应的应收/应付账单
                    Dim strAccID As String : strSQL = ""
                    For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                        lAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
                        strSQL = strSQL & "Update SvcAccount Set InvoID=" & objInvo.InvoiceID & " Where AccountID=" & lAccID & vbCrLf
                    Next
                    If strSQL.Length > 0 Then
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                    End If
                End If
            End If
        End If
        '添加费用到发票费用表中
        CombineFees(strAccIDs, bSigle)
        objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
        ExecProcedure(G_objService, SysConst.SysProcedureConstants.BLInvoNoRec, 0, objInvo.InvoiceID, 0, "", "")
        Return True
    End Function
#End Region
#Region "拼票"
    ''' <summary>
    ''' Creates a new invoice from a comma-separated list of account IDs and returns its InvoiceID,
    ''' or -1 on an empty list, wrong status, failed checks, an unloadable first account or a failed
    ''' save.
    ''' </summary>
    Public Function CombineAccount(ByVal strAccIDs As String, ByVal lOperateType As Integer) As Integer
        '拼票到发票
        Dim bSigle As Boolean
        Dim i As Integer
        Dim lAccID As Integer
        Dim objAcc As New SvcAccount
        If strAccIDs = "" Then Return -1
        '单据状态不等于初始时，不能修改
        If objInvo.ObjStatus <> SysConst.SysObjStatusConstants.SysObj_Origin Then
            strErrorMsg = "当前状态错误,必须为初始！"
            Return -1
        End If
        '检测时,可将未拆票的选择出来,得到可以拼票的条件单据.
        If CanCombine(strAccIDs) = False Then Return -1
        objAcc.SetService(G_objService)
        objInvo.SetService(G_objService)
        ' A single ID (count 1 or less) selects the single-bill detail in CombineOBL; for example
        ' "15" gives True and "15,16" gives False.
        If G_objService.SB_SeperateGetCount(strAccIDs, ",") <= 1 Then
            bSigle = True
        Else
            bSigle = False
        End If
        lAccID = G_objService.SB_SeperateGetItem(strAccIDs, 1, ",")
        If objAcc.LoadFromDB(lAccID) = True Then
            '拼账单:组合成为发票
            objInvo.AccountObjectNo = objAcc.AccountObjectNo
            objInvo.TitleObjectNo = objAcc.TitleObjectNo
            objInvo.AccountType = objAcc.AccountType
            objInvo.CurrencyType = objAcc.CurrencyType
            objInvo.ObjectName = objAcc.ObjectName
            objInvo.DepartmentNo = objAcc.DepartmentNo
            objInvo.OrderBillID = objAcc.OrderBillID
            objInvo.HBillID = objAcc.HBillID
            ' The making date and person come from today and the PublicUser parameter, not from
            ' the account.
            objInvo.MakingDate = Today
            objInvo.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParameterConstants.PublicUser)
            objInvo.TaxRate = objAcc.TaxRate
            ' The exchange rate is looked up for the invoice currency with a filter of dates up to
            ' today, formatted as yyyy-MM-dd.
            objInvo.USDExchangeRate = G_objService.SV_GetDefTsExchRate(objInvo.CurrencyType, 0, " And ExchDate<='" & Format(Now, "yyyy-MM-dd") & "'") '当利率发生变化的时候就出错
            CombineOBL(objAcc.OrderBillID, objAcc.HBillID, bSigle)
            '------------------------------------------
            '在并票前将strSQl值从新获取一次.在并票过程中把原来已经并过票的记录看不见.就不会在新并票的账单记录中的sql语句中加入原来账单的FeeID,
            '------------------------------------------
            Dim strSQL As String
            ' The batch is built with invoice ID -100 while the new invoice has no ID yet;
            ' building it before the save keeps the queries from seeing rows this save touches.
            strSQL = GetComibineAccSQL(strAccIDs)
            If objInvo.SaveToDB = True Then
                '添加未累加的OBL
                '添加账单对应的费用
                strSQL = Replace(strSQL, "(-100", "(" & objInvo.InvoiceID)
                G_objService.DB_ExecUpdateSQL(strSQL, True)
                objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
                '添加费用前，得到并票到发票账单对应的标题应收账单Code
                Dim objHBll As SvcCBWholeBill = New SvcCBWholeBill
                objHBll.SetService(G_objService)
                If objHBll.LoadFromDB(objAcc.OrderBillID) = True Then
                    ' All fee rows of the new invoice get the order bill code of the first
                    ' account's bill as BLCode; single quotes are doubled so the code fits inside
                    ' the SQL literal.
                    G_objService.DB_ExecUpdateSQL("Update SvcInvoiceFee set BLCode='" & Replace(objHBll.Obj_OrderBill.OrderBillCode, "'", "''") & "' From SvcInvoiceFee Where InvoiceID=" & objInvo.InvoiceID, False)
                End If
                '拆消对应的应收/应付账单
                Dim strAccID As String : strSQL = ""
                For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
                    lAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
                    ' Each listed account gets InvoID set to the new invoice, which is what
                    ' CanCombine later checks to block a second combine.
                    strSQL = strSQL & "Update SvcAccount Set InvoID=" & objInvo.InvoiceID & " Where AccountID=" & lAccID & vbCrLf
                Next
                If strSQL.Length > 0 Then
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If
                ExecProcedure(G_objService, SysConst.SysProcedureConstants.BLInvoNoRec, 0, objInvo.InvoiceID, 0, "", "")
                Return objInvo.InvoiceID
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function
    '能否拼票
    Private Function CanCombine(ByVal strAccIDs As String) As Boolean
        ' Checks that none of the accounts is already on an invoice and that all share one
        ' receiving/paying object and one currency; on failure it sets the message and returns
        ' False.
        Dim strSQL As String = ""
        Dim strIDs As String = ""
        Dim i, lAccID As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            lAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
            ' This OR list is assembled but not used by the queries below.
            If lAccID > 0 Then strSQL = strSQL & " Or AccountID=" & lAccID
            strIDs = strIDs & "," & lAccID
        Next
        ' Drops the leading comma; for example "12,x,7" becomes "12,0,7" because Val turns "x"
        ' into 0.
        If strIDs <> "" Then strIDs = Mid(strIDs, 2)
        Dim rd As Recordset
        If strAccIDs.Length > 0 Then
            '不应该选择已拼票的账单(可能重复)
            rd = G_objService.DB_ExecSelectSQL("Select InvoID From SvcAccount Where InvoID>=1 And AccountID in (" & strIDs & ")", False)
            If rd.EOF = False Then
                CanCombine = False
                strErrorMsg = "某个账单已经并票过，不可重复并票！"
                rd.Close()
                Exit Function
            Else
                rd.Close()
            End If
            '不应该选择不同的收付对象(可能错误)
            rd = G_objService.DB_ExecSelectSQL("Select AccountObjectNo From SvcAccount Where AccountID in (" & strIDs & ") Group By AccountObjectNo", False)
            ' Grouping by AccountObjectNo must give exactly one row; two different objects give
            ' two rows and fail.
            If rd.RecordCount <> 1 Then
                CanCombine = False
                strErrorMsg = "所选账单的收付对象不一致，请重新选择！"
                rd.Close()
                Exit Function
            Else
                rd.Close()
            End If
            '不应该选择不同的币制(可能错误)
            rd = G_objService.DB_ExecSelectSQL("Select CurrencyType From SvcAccount Where AccountID in (" & strIDs & ") Group By CurrencyType", False)
            ' Uses the same one-group rule for currency.
            If rd.RecordCount <> 1 Then
                CanCombine = False
                strErrorMsg = "所选账单的币制不一致，请重新选择！"
                rd.Close()
                Exit Function
            End If
            rd.Close()
        Else
            ' Reached only when the list is empty; CombineAccount already returns -1 for an empty
            ' string before calling this.
            CanCombine = False
            strErrorMsg = "未有对应账单!"
            Exit Function
        End If
        Return True
    End Function
    ''' <summary>
    ''' Copies shipping, cargo and port data from the whole order bill into the invoice header; an
    ''' order bill ID below 1 leaves the header untouched.
    ''' </summary>
    Private Sub CombineOBL(ByVal lOBLID As Integer, ByVal lHBLID As Integer, ByVal bSigle As Boolean)
        If lOBLID < 1 Then Exit Sub
        Dim objOBL As New SvcCBWholeBill
        Dim objHBL As New SvcHBill
        objOBL.SetService(G_objService)
        objHBL.SetService(G_objService)
        If objOBL.LoadFromDB(lOBLID) = True Then
            '暂时不考虑分摊复制的问题
            objInvo.DRCode = objOBL.Obj_OrderBill.DRCode
            objInvo.BLCode = objOBL.Obj_HBill.BLCode
            objInvo.VessleName = objOBL.Obj_OrderBill.VessleName
            objInvo.Voyage = objOBL.Obj_OrderBill.Voyage
            objInvo.ShippingDate = objOBL.Obj_OrderBill.ShippingDate
            objInvo.ConNote = objOBL.Obj_Sea.AllContainerChar
            objInvo.CargoNameC = objOBL.Obj_Quantity.CargoNameC
            objInvo.LoadingPortName = objOBL.Obj_Port.LoadingPortName
            objInvo.DeliveryPortName = objOBL.Obj_Port.DeliveryPortName
            objInvo.QtyCount = objOBL.Obj_Quantity.QuantityCount
            objInvo.WTCount = objOBL.Obj_Quantity.WeightCount
            objInvo.VolCount = objOBL.Obj_Quantity.VolumnCount
            objInvo.Package = objOBL.Obj_Quantity.Package
            ' With a single bill, the customer code, bill code and department are also taken, and
            ' the department overrides the one copied from the account.
            If bSigle = True Then '其它信息
                objInvo.SubAccountCode = objOBL.Obj_OrderBill.OrderBillCode
                objInvo.CustomerCode = objOBL.Obj_Customer.CustomerCode
                objInvo.DepartmentNo = objOBL.Obj_OrderBill.DepartmentNo
                If objOBL.Obj_OrderBill.AirCarrierCode.Length > 0 Then
                    ' Prefixes the carrier code when there is one; carrier "CA" and DR "123" give
                    ' "CA-123".
                    objInvo.DRCode = objOBL.Obj_OrderBill.AirCarrierCode & "-" & objOBL.Obj_OrderBill.DRCode
                Else
                    objInvo.DRCode = objOBL.Obj_OrderBill.DRCode
                End If
                objInvo.InvoHBLCode = objOBL.Obj_HBill.BLCode
                '如果没有OBL,则取HBL时，要得到对应的HBL号
                If objOBL.Obj_OrderBill.HBillID < 1 And lHBLID > 0 Then
                    objHBL.SetService(G_objService)
                    If objHBL.LoadFromDB(lHBLID) = True Then
                        objInvo.InvoHBLCode = objHBL.BLCode
                    End If
                End If
            End If
        End If
    End Sub
    '只有一个账单时取个性时,多个时取其共性
    Private Function CombineFees(ByVal strAccIDs As String, ByVal bSigle As Boolean) As Boolean
        Dim i As Integer
        Dim lAccID As Integer
        Dim objFee As New SvcInvoiceFee
        Dim objInvoAcc As New SvcInvoAcc
        Dim strSQL As String : strSQL = ""
        Dim strSQL2 As String : strSQL2 = ""
        CombineFees = True
        objFee.SetService(G_objService)
        objInvoAcc.SetService(G_objService)
        For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            lAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
            '添加账单到InvoAcc中
            objInvoAcc.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin
            objInvoAcc.AccountID = lAccID
            objInvoAcc.InvoiceID = objInvo.InvoiceID
            objInvoAcc.SaveToDB()
            '添加账单所有费用
            If lAccID > 0 Then
                strSQL = " And (AccountID=" & lAccID & ")"
                ' Passes an empty note, so the note written comes from GetFeeNote for each order
                ' bill.
                AddOBLFeeToInvoFee(objInvo.InvoiceID, strSQL, strSQL2)
            End If
        Next
    End Function
    ''' <summary>
    ''' Copies every SvcOrderFee row that matches strAttach into SvcInvoiceFee rows for lInvoID,
    ''' sending all inserts as one batch; it returns True even when nothing matched.
    ''' </summary>
    Private Function AddOBLFeeToInvoFee(ByVal lInvoID As Integer, ByVal strAttach As String, Optional ByVal strFeeNote As String = "") As Boolean
        Dim objFee As New SvcInvoiceFee
        Dim rd As New Recordset
        Dim lOLBID As Integer
        Dim strSQL, strField As String
        strSQL = "" : strField = ""
        objFee.SetService(G_objService)
        ' Sorting by OrderBillID groups fees of the same bill together, which the note logic below
        ' depends on.
        strSQL = G_objService.SB_AddSQLString("Select * from SvcOrderFee ", strAttach) & " Order By OrderBillID"
        rd = G_objService.DB_ExecSelectSQL(strSQL, False)
        lOLBID = -1
        Do While rd.EOF = False
            objFee.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin
            objFee.ClearData(False)
            objFee.InvoiceID = lInvoID
            objFee.FeeTypeNo = G_objService.SB_MyTrim(rd.Fields("FeeTypeNo").Value)
            objFee.Unit = G_objService.SB_MyVal(rd.Fields("Unit").Value)
            objFee.UnitPrice = G_objService.SB_MyVal(rd.Fields("UnitPrice").Value)
            objFee.FeeAmount = G_objService.SB_MyVal(rd.Fields("FeeAmount").Value)
            objFee.CreditDebitType = G_objService.SB_MyVal(rd.Fields("CreditDebitType").Value)
            ' This value is overwritten by the note assigned a few lines below.
            objFee.FeeNote = G_objService.SB_MyTrim(rd.Fields("FeeNote").Value)
            objFee.PrintAmount = G_objService.SB_MyVal(rd.Fields("PrintAmount").Value)
            objFee.MakingDate = Today
            objFee.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParameterConstants.PublicUser)
            objFee.TaxAmount = G_objService.SB_MyVal(rd.Fields("TaxAmount").Value)
            objFee.PrintFeeName = G_objService.SB_MyTrim(rd.Fields("PrintFeeName").Value)
            ' The note is rebuilt only when the bill changes, so for bills 7, 7, 9 GetFeeNote runs
            ' on the first fee of 7 and on the first fee of 9; the passed-in note survives only on
            ' rows whose OrderBillID is -1.
            If lOLBID <> rd.Fields("OrderBillID").Value Then
                strFeeNote = GetFeeNote(rd.Fields("OrderFeeID").Value)
                lOLBID = rd.Fields("OrderBillID").Value
            End If
            ' Notes are cut to 255 characters.
            objFee.FeeNote = Left(strFeeNote, 255)
            strField = strField & objFee.GetInsertSQL & vbCrLf
            rd.MoveNext()
        Loop
        rd.Close()
        If Len(strField) > 0 Then
            G_objService.DB_ExecUpdateSQL(strField, True)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds a one-line description of the fee's bill, quantities and cargo; it returns an empty
    ''' string when the joined row is missing.
    ''' </summary>
    Private Function GetFeeNote(ByVal lFeeID As Integer) As String
        Dim rd As Recordset
        Dim strNote As String = ""
        Dim strSQL As String = ""
        strSQL = "Select OrderBillCode,AirCarrierCode,DRCode,AllContainerChar,QuantityCount,WeightCount,VolumnCount,CargoNameC,NewWtCount  From SvcOrderFee,SvcOrderBill,SvcOrderQuantity,SvcOrderSea,SvcHBill "
        strSQL = strSQL & " Where SvcOrderFee.OrderBillID =SvcOrderBill.OrderBillID"
        ' These are inner joins, so a fee without a house bill, quantity record or sea record
        ' yields no row and an empty note.
        strSQL = strSQL & " And SvcOrderFee.HBillID =SvcHBill.HBillID"
        strSQL = strSQL & " and SvcHBill.OrderQuantityID =SvcOrderQuantity.OrderQuantityID"
        strSQL = strSQL & " and SvcOrderBill.OrderSeaID =SvcOrderSea.OrderSeaID"
        strSQL = strSQL & " and (OrderFeeID=" & lFeeID & ")"
        rd = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rd.EOF = False Then
            strNote = G_objService.SB_MyTrim(rd.Fields("OrderBillCode").Value) & "  "
            strNote = strNote & IIf(G_objService.SB_MyTrim(rd.Fields("AirCarrierCode").Value) <> "", G_objService.SB_MyTrim(rd.Fields("AirCarrierCode").Value) & "-", "") & G_objService.SB_MyTrim(rd.Fields("DRCode").Value) & "  "
            ' For example, bill "B001" with carrier "CA", DR "123", quantity 10, net weight 500
            ' and fee weight 520 gives "B001  CA-123  QTY:10件 Net-WT:500KGS Fee-WT:520KGS "
            ' followed by the volume and cargo name.
            strNote = strNote & "QTY:" & G_objService.SB_MyTrim(rd.Fields("QuantityCount").Value) & "件" & " "
            strNote = strNote & "Net-WT:" & G_objService.SB_MyTrim(rd.Fields("WeightCount").Value) & "KGS" & " "
            strNote = strNote & "Fee-WT:" & G_objService.SB_MyTrim(rd.Fields("NewWtCount").Value) & "KGS" & " "
            strNote = strNote & "VOL:" & Format(G_objService.SB_MyTrim(rd.Fields("VolumnCount").Value), "0.00") & "M3" & " "
            strNote = strNote & G_objService.SB_MyTrim(rd.Fields("CargoNameC").Value)
        End If
        rd.Close()
        Return strNote
    End Function
#End Region
    Public Function ReInvoice(ByVal lInvoID As Integer) As Boolean
        '从原发票中复制所有的发票费用输入到发票中
        '1.将原发票选入
        '2.添加所有费用
        Return CopyInvoice(lInvoID)
    End Function
    ''' <summary>
    ''' Reissues an invoice as a new one carrying the old invoice's order fees.
    ''' </summary>
    Private Function CopyInvoice(ByVal lInvoID As Integer) As Boolean
        Dim strFeeIDs As String
        objInvo.ClearData(False)
        ' The fee IDs are read before anything else changes, while they still point at the old
        ' invoice.
        strFeeIDs = GetOBLFeeIDs(lInvoID)
        objInvo.OverAccount(1, lInvoID, 5, "1900-01-01", -1)
        ' Loads the old invoice and switches it to Origin status, so the save below creates a new
        ' invoice.
        If CopyFromDB(lInvoID) = True Then
            objInvo.ClearData(True)
            objInvo.MakingDate = Today
            objInvo.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParameterConstants.PublicUser)
            If SaveToDB() = True Then
                ' Moves the collected order fees to the new invoice and creates its fee rows.
                AddOrderFee(True, strFeeIDs, False)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function GetOBLFeeIDs(ByVal lFromInvoID As Integer) As String
        Dim rd As Recordset
        Dim strFeeIDs As String = ""
        rd = G_objService.DB_ExecSelectSQL("Select OrderFeeID from SvcOrderFee Where InvoiceID=" & lFromInvoID, False)
        Do While rd.EOF = False
            strFeeIDs = strFeeIDs & rd.Fields(0).Value & ","
            rd.MoveNext()
        Loop
        rd.Close()
        ' Trims the trailing comma; for example "5,9," becomes "5,9", and the result is "" when
        ' the invoice has no fees.
        If strFeeIDs <> "" Then strFeeIDs = Left(strFeeIDs, Len(strFeeIDs) - 1)
        Return strFeeIDs
    End Function
    ''' <summary>
    ''' Attaches order fees to, or detaches them from, an invoice that is not in Origin status; the
    ''' list is comma-separated fee IDs.
    ''' </summary>
    Public Function AddOrderFee(ByVal bAdd As Boolean, ByVal strFeeIDs As String, ByVal bAccToInvo As Boolean) As Boolean
        Dim lFeeID As Integer
        Dim strSQL As String
        Dim strAttch As String : strAttch = ""
        Dim strFeeNote As String : strFeeNote = ""
        If strFeeIDs = "" Then Return False
        If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin Then
            strErrorMsg = "当前状态错误,不能为初始！"
            Return False
        End If
        '删除费用
        strSQL = ""
        If bAdd = False Then
            ' Detaching only resets SvcOrderFee.InvoiceID to -1; existing SvcInvoiceFee rows are
            ' not touched here.
            For lFeeID = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
                strSQL = strSQL & "Update SvcOrderFee Set InvoiceID=-1 Where OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, lFeeID, ",")) & vbCrLf
            Next
            If strSQL <> "" Then
                G_objService.DB_ExecSelectSQL(strSQL, False)
            End If
            Return True
        End If
        '添加费用
        For lFeeID = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
            If lFeeID = 1 Then
                ' The note is taken from the first fee in the list only.
                strFeeNote = GetFeeNote(G_objService.SB_SeperateGetItem(strFeeIDs, lFeeID, ","))
            End If
            strSQL = strSQL & "Update SvcOrderFee Set InvoiceID=" & objInvo.InvoiceID & " Where OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, lFeeID, ",")) & vbCrLf
        Next
        If strSQL <> "" Then
            G_objService.DB_ExecSelectSQL(strSQL, False)
        End If
        For lFeeID = 1 To G_objService.SB_SeperateGetCount(strFeeIDs, ",")
            strAttch = strAttch & " Or OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, lFeeID, ","))
        Next
        ' Strips the leading " Or " to give a filter; for example "1,2" becomes "And (OrderFeeID=1
        ' Or OrderFeeID=2)".
        If strAttch <> "" Then strAttch = "And (" & Right(strAttch, Len(strAttch) - 4) & ")"
        '添加费用到发票费用表中
        AddOBLFeeToInvoFee(objInvo.InvoiceID, strAttch, strFeeNote)
        objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
        Return True
    End Function
    ''' <summary>
    ''' Creates a new invoice from a list of order fee IDs; the first fee supplies the note, header
    ''' and bill data, and the fees are attached only if the save succeeds.
    ''' </summary>
    Public Function MakeFeeToInvoice(ByVal strFeeIDs As String) As Boolean
        Dim lOBLID As Integer
        Dim bResult As Boolean
        Dim rd As Recordset
        If strFeeIDs = "" Then Return False
        '单据状态不等于初始时，不能修改
        If objInvo.ObjStatus <> SysConst.SysObjStatusConstants.SysObj_Origin Then
            strErrorMsg = "当前状态错误,必须为初始！"
            Return False
        End If
        objInvo.InvoiceNote = GetFeeNote(G_objService.SB_SeperateGetItem(strFeeIDs, 1, ","))
        LoadFromFee(G_objService.SB_SeperateGetItem(strFeeIDs, 1, ","))
        ' Uses Now, which includes the time, unlike the Today used elsewhere in this class.
        objInvo.MakingDate = Now()
        objInvo.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParameterConstants.PublicUser)
        rd = G_objService.DB_ExecSelectSQL("Select OrderBillID,HBillID from SvcOrderFee Where OrderFeeID=" & Val(G_objService.SB_SeperateGetItem(strFeeIDs, 1, ",")), False)
        If rd.EOF = False Then
            lOBLID = G_objService.SB_MyVal(rd.Fields("OrderBillID").Value)
            If lOBLID > 0 Then
                ' Always passes the single-bill flag, since the header comes from one fee's bill.
                CombineOBL(lOBLID, G_objService.SB_MyVal(rd.Fields("HBillID").Value), True)
            End If
            rd.Close()
        End If
        bResult = False
        bResult = SaveToDB()
        If bResult = True Then
            AddOrderFee(True, strFeeIDs, False)
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Fills the invoice header from one order fee; the fee object number serves as both the
    ''' account object and the title object, and the name is looked up from customer maintenance
    ''' data.
    ''' </summary>
    Private Sub LoadFromFee(ByVal lFeeID As Integer)
        Dim objFee As New SvcOrderFee
        objFee.SetService(G_objService)
        If objFee.LoadFromDB(lFeeID) = True Then
            objInvo.AccountObjectNo = objFee.FeeObjectNo
            objInvo.AccountType = objFee.AccountType
            objInvo.CurrencyType = objFee.CurrencyType
            objInvo.ObjectName = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.Customer, objFee.FeeObjectNo)
            objInvo.DepartmentNo = objFee.DepartmentNo
            objInvo.TitleObjectNo = objFee.FeeObjectNo
            objInvo.OrderBillID = objFee.OrderBillID
            objInvo.HBillID = objFee.HBillID
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds an existing invoice's fee rows from the order fees currently linked to it through
    ''' SvcOrderFee.InvoiceID.
    ''' </summary>
    Public Function ReMakeInvoFee() As Boolean
        '从发票中再生成发票费用
        Dim rd As Recordset
        Dim strSQL As String
        If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin Then
            strErrorMsg = "当前状态错误,不能为初始！"
            Return False
        End If
        '删除发票下所有的发票费用
        strSQL = "Delete SvcInvoiceFee Where InvoiceID=" & objInvo.InvoiceID
        G_objService.DB_ExecSelectSQL(strSQL, False)
        '添加发票下所有的单据费用
        strSQL = "Select OrderFeeID From SvcOrderFee Where InvoiceID=" & objInvo.InvoiceID & " Order By OrderBillID"
        Dim strFeeIDs As String = ""
        rd = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While rd.EOF = False
            ' Collects " Or OrderFeeID=n" terms; for example fees 3 and 8 become "And
            ' (OrderFeeID=3 Or OrderFeeID=8)" after the strip below.
            strFeeIDs = strFeeIDs & " Or OrderFeeID=" & rd.Fields(0).Value
            rd.MoveNext()
        Loop
        rd.Close()
        ' With no linked fees, the invoice is left with no fee rows and totals are not rechecked.
        If strFeeIDs <> "" Then
            strFeeIDs = "And (" & Right(strFeeIDs, Len(strFeeIDs) - 4) & ")"
            AddOBLFeeToInvoFee(objInvo.InvoiceID, strFeeIDs, "")
            objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rebuilds fee rows and account links from the accounts whose InvoID points at this invoice.
    ''' </summary>
    Public Function ReMakeAccFee() As Boolean
        '注:改方法只适用于并票时已将对应ID写入账单中.
        '从发票中再生成账单费用
        Dim rd As Recordset
        Dim strAccIDs As String = ""
        Dim strSQL As String
        If objInvo.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin Then
            strErrorMsg = "当前状态错误,不能为初始！"
            Return False
        End If
        '删除发票下所有的发票费用
        strSQL = "Delete SvcInvoiceFee Where InvoiceID=" & objInvo.InvoiceID
        G_objService.DB_ExecSelectSQL(strSQL, False)
        ' The links are removed because the rebuilt batch inserts them again; without this step
        ' each link would appear twice.
        Dim cmdDel As New ADODB.Command
        cmdDel.ActiveConnection = G_objService.DBConnection
        cmdDel.CommandText = "Delete SvcInvoAcc Where InvoiceID=?"
        cmdDel.Parameters.Append(cmdDel.CreateParameter("@InvoiceID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, objInvo.InvoiceID))
        cmdDel.Execute()
        '添加发票下所有的单据费用
        strSQL = "Select AccountID From SvcAccount Where InvoID=" & objInvo.InvoiceID
        rd = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While rd.EOF = False
            strAccIDs = strAccIDs & rd.Fields("AccountID").Value.ToString() & ","
            rd.MoveNext()
        Loop
        rd.Close()
        If strAccIDs.Length() > 0 Then
            ' Trims the trailing comma before the list is split again by GetComibineAccSQL.
            strAccIDs = Left(strAccIDs, Len(strAccIDs) - 1)
            strSQL = GetComibineAccSQL(strAccIDs)
            ' Rewrites the -100 invoice ID in the batch to this invoice's ID, the same way
            ' CombineAccount does.
            strSQL = Replace(strSQL, "(-100", "(" & objInvo.InvoiceID)
            G_objService.DB_ExecUpdateSQL(strSQL, True)
            objInvo.CheckAccountTotalFee(objInvo.InvoiceID)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Returns, without executing anything, a batch of SvcInvoAcc link inserts and fee inserts for
    ''' each account, all carrying invoice ID -100.
    ''' </summary>
    Private Function GetComibineAccSQL(ByVal strAccIDs As String) As String
        Dim i As Integer
        Dim lAccID As Integer
        Dim objFee As New SvcInvoiceFee
        Dim objInvoAcc As New SvcInvoAcc
        Dim strSQL As String : strSQL = ""
        Dim strSQL2 As String : strSQL2 = ""
        Dim strSQL1 As String : strSQL1 = ""
        objFee.SetService(G_objService)
        objInvoAcc.SetService(G_objService)
        For i = 1 To G_objService.SB_SeperateGetCount(strAccIDs, ",")
            lAccID = Val(G_objService.SB_SeperateGetItem(strAccIDs, i, ","))
            '添加账单到InvoAcc中
            objInvoAcc.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin
            objInvoAcc.AccountID = lAccID
            objInvoAcc.InvoiceID = -100
            strSQL2 = strSQL2 & objInvoAcc.GetInsertSQL() & vbCrLf
            '添加账单所有费用
            If lAccID > 0 Then
                strSQL = " And (AccountID=" & lAccID & ")"
                strSQL2 = strSQL2 & GetCombineFeeSQL(-100, strSQL, strSQL1) & vbCrLf
            End If
        Next
        GetComibineAccSQL = strSQL2
    End Function
    ''' <summary>
    ''' Returns fee insert text for the matching order fees, without executing it, with each fee's
    ''' BLCode taken from its joined order bill.
    ''' </summary>
    Private Function GetCombineFeeSQL(ByVal lInvoID As Integer, ByVal strAttach As String, Optional ByVal strFeeNote As String = "") As String
        Dim objFee As New SvcInvoiceFee
        Dim rd As New Recordset
        Dim lOLBID As Integer
        Dim strSQL, strField As String
        strSQL = "" : strField = ""
        objFee.SetService(G_objService)
        strSQL = G_objService.SB_AddSQLString("Select SvcOrderFee.*,SvcOrderBill.OrderBillCode from SvcOrderFee,SvcOrderBill Where SvcOrderFee.OrderBillID=SvcOrderBill.OrderBillID", strAttach) & " Order By SvcOrderFee.OrderBillID"
        rd = G_objService.DB_ExecSelectSQL(strSQL, False)
        lOLBID = -1
        Do While rd.EOF = False
            objFee.ObjStatus = SysConst.SysObjStatusConstants.SysObj_Origin
            objFee.ClearData(False)
            objFee.InvoiceID = lInvoID
            objFee.FeeTypeNo = G_objService.SB_MyTrim(rd.Fields("FeeTypeNo").Value)
            objFee.Unit = G_objService.SB_MyVal(rd.Fields("Unit").Value)
            objFee.UnitPrice = G_objService.SB_MyVal(rd.Fields("UnitPrice").Value)
            objFee.FeeAmount = G_objService.SB_MyVal(rd.Fields("FeeAmount").Value)
            objFee.CreditDebitType = G_objService.SB_MyVal(rd.Fields("CreditDebitType").Value)
            objFee.FeeNote = G_objService.SB_MyTrim(rd.Fields("FeeNote").Value)
            objFee.PrintAmount = G_objService.SB_MyVal(rd.Fields("PrintAmount").Value)
            objFee.MakingDate = Today
            objFee.MakingPersonNo = G_objService.LG_GetParaStr(SysConst.SysParameterConstants.PublicUser)
            objFee.TaxAmount = G_objService.SB_MyVal(rd.Fields("TaxAmount").Value)
            objFee.PrintFeeName = G_objService.SB_MyTrim(rd.Fields("PrintFeeName").Value)
            objFee.BLCode = G_objService.SB_MyTrim(rd.Fields("OrderBillCode").Value)
            If lOLBID <> rd.Fields("OrderBillID").Value Then
                lOLBID = rd.Fields("OrderBillID").Value
            End If
            ' The note always comes from the parameter, which GetComibineAccSQL passes as empty,
            ' truncated to 255 characters.
            objFee.FeeNote = Left(strFeeNote, 255)
            strField = strField & objFee.GetInsertSQL & vbCrLf
            rd.MoveNext()
        Loop
        rd.Close()
        GetCombineFeeSQL = strField
    End Function
#End Region
End Class
