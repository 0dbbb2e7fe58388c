' Treats an order-fee record (SvcOrderFee) and its account record (SvcAccount) as one unit that
' can be loaded, saved, deleted and confirmed or unconfirmed together. SetService must run first,
' because it stores the server connection in G_objService and hands it to both inner objects, and
' every query here goes through it. Loading fills the fee first and then the account by the fee's
' AccountID, or the account first and then the fee found by AccountID. Saving a new pair writes
' the account before the fee so the new AccountID can be linked. Edits and deletes are gated by
' the account's settlement flags. Confirmation changes can create further fees and check notes and
' end with an account log entry, while strErrorMsg carries failure text out through ErrorMessage.
Imports DorneZo
Imports LanleTec

Public Class FinFee
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Some paths overwrite this and others append to it, and ClearData does not reset it, so text
    ''' from an earlier call can remain in front of appended text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Returns the live inner fee object, so callers such as ChangeConfirmFlagNew set fields on it
    ''' directly before saving the pair.
    ''' </summary>
    Public ReadOnly Property Obj_Fee As SvcOrderFee
        Get
            Return objFee
        End Get
    End Property
    ''' <summary>
    ''' Created once per FinFee and never replaced; ClearData resets its contents instead of
    ''' allocating a new one.
    ''' </summary>
    Private objFee As New SvcOrderFee

    ''' <summary>
    ''' Returns the live inner account object, which holds the flags that every save, delete and
    ''' confirmation gate reads.
    ''' </summary>
    Public ReadOnly Property Obj_Acc As SvcAccount
        Get
            Return objAcc
        End Get
    End Property
    Private objAcc As New SvcAccount


    ''' <summary>
    ''' Combines both inner statuses into one. A NEW fee wins outright. Otherwise the result is
    ''' EDITLOAD if either object is EDITLOAD, else LOAD; for example, a LOAD fee with an EDITLOAD
    ''' account reports EDITLOAD.
    ''' </summary>
    Public Overloads Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Dim iFlag As Boolean

            If objFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW Then
                Return objFee.ObjStatus
            Else
                iFlag = False

                If objFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EDITLOAD Then
                    iFlag = True
                End If

                If objAcc.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EDITLOAD Then
                    iFlag = True
                End If

                If iFlag Then
                    Return CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EDITLOAD
                Else
                    Return CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_LOAD
                End If
            End If
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)

            ' The comparison looks only at the fee, so when the fee already has the value the
            ' account's status is left as it is, even if it differs.
            If objFee.ObjStatus = value Then Exit Property

            objFee.ObjStatus = value

            ' Both objects get the same status, which is how MakeDSDFYS and CopyFee send the whole
            ' pair down the insert path of SaveToDB.
            objAcc.ObjStatus = value
        End Set
    End Property


    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Starts from an empty pair; no connection is attached until SetService is called.
    ''' </summary>
    Public Sub New()
        Call ClearData()
    End Sub


    ''' <summary>
    ''' Refuses an unconnected server and in that case stores nothing, so the inner objects keep
    ''' whatever service they had before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() = False Then Return False

        G_objService = objSvc

        Call SetServiceOther()

        Return True
    End Function

    ''' <summary>
    ''' Only negative IDs are rejected up front; zero is passed on to the fee load.
    ''' </summary>
    Public Function LoadFromDB(ByVal lMyOrderFeeID As Integer) As Boolean
        LoadFromDB = False
        On Error GoTo ErrorHandler

        If lMyOrderFeeID < 0 Then
            strErrorMsg = "数据不存在,lMyOrderFeeID不能小于0"
            Return False
        End If

        If LoadDataFromDB(lMyOrderFeeID) Then
            LoadFromDB = True
        Else
            ' Sends a plain false result through the same cleanup as a runtime error, so a failed
            ' load never leaves a half-filled pair behind.
            GoTo ErrorHandler
        End If

        Exit Function

ErrorHandler:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Mirrors LoadFromDB but starts from the account; a missing fee row for that account also
    ''' counts as failure and clears both objects.
    ''' </summary>
    Public Function LoadFromDBByAccount(ByVal lMyAccountID As Integer) As Boolean
        LoadFromDBByAccount = False
        On Error GoTo ErrorHandler
        If lMyAccountID < 0 Then
            strErrorMsg = "数据不存在,lMyAccountID不能小于0"
            Return False
        End If
        If LoadDataFromDBByAccount(lMyAccountID) Then
            LoadFromDBByAccount = True
        Else
            GoTo ErrorHandler
        End If
        Exit Function

ErrorHandler:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDBByAccount = False
    End Function

    ''' <summary>
    ''' Inserts when the fee status is NEW and updates otherwise; the account's own status does not
    ''' choose the branch.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        SaveToDB = True

        On Error GoTo ErrorHandler

        If objFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW Then

            Dim lMyHBillID As Integer = Obj_Acc.HBillID

            ' The house-bill checks run only for a positive HBillID; a locked bill, a deleted bill
            ' or a making date before a fixed cutoff each stop the insert with a message.
            If lMyHBillID > 0 Then

            Dim strSqlOne = "select * from svchbill where hbillID=" & lMyHBillID

            Dim dtSqlOne As DataTable = G_objService.DB_ExecSelectSQLTable(strSqlOne, False)
            If Val(dtSqlOne.Rows(0).Item("MBLCloseFlag").ToString) = 1 Then
                strErrorMsg = "分单已锁单"
                GoTo ErrorHandler
            End If

            If Val(dtSqlOne.Rows(0).Item("DeleteFlag").ToString) = 1 Then
                strErrorMsg = "分单已删除"
                GoTo ErrorHandler
            End If

            If lMyHBillID > 0 Then
                If CDate(dtSqlOne.Rows(0).Item("makingdate").ToString) < CDate("2018-10-01") Then
                    strErrorMsg = "10月份之前业务数据无法操作"
                    GoTo ErrorHandler
                End If
            End If
            End If

            ' The account is written first so that its AccountID exists and can be copied into the
            ' fee on the next step.
            If objAcc.SaveToDB = False Then
                strErrorMsg = objAcc.ErrorMessage
                GoTo ErrorHandler
            End If

            objFee.AccountID = objAcc.AccountID

            If objFee.SaveToDB = False Then
                strErrorMsg = objFee.ErrorMessage
                GoTo ErrorHandler
            End If
        Else



            ' The update gates read the in-memory account, including values a caller has just
            ' changed. For example, ChangeConfirmFlag sets ConfirmFlag to 1 before saving, so a
            ' fee with FinCloseFlag 1 is refused when being confirmed but passes this group of
            ' checks when ConfirmFlag is set to 0.
            If objAcc.CheckFlag <> 0 Then
                strErrorMsg = "费用已做对账相关操作,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            If objAcc.PrintFlag <> 0 Then
                strErrorMsg = "费用已做开票相关操作,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            If objAcc.OverFlag <> 0 Then
                strErrorMsg = "费用已做销账相关操作,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            If objAcc.FinOverFlag <> 0 Then
                strErrorMsg = "费用已做过账相关操作,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            ' The close flag blocks an update only when it is combined with ConfirmFlag 1; any
            ' other nonzero flag above blocks on its own.
            If objAcc.FinCloseFlag <> 0 And objAcc.ConfirmFlag = 1 Then
                strErrorMsg = "费用已做关账相关操作,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            If objAcc.AccVoucherID > 0 Then
                strErrorMsg = "费用已生成相关凭证,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            If objAcc.InvoID > 0 Then
                strErrorMsg = "费用已做开票相关操作,不能直接修改！"
                SaveToDB = False
                Exit Function
            End If

            ' The voucher is loaded from the account's AccVoucherID, and a VOverFlag or
            ' VConfirmFlag of 1 on it also stops the update.
            Dim As_ID As Integer = Obj_Acc.AccVoucherID

            Dim objfvou As New LanleTec.FinVoucher

            objfvou.LoadFromDB(As_ID)

            If objfvou.VOverFlag = 1 Or objfvou.VConfirmFlag = 1 Then
                strErrorMsg = "已完成或已记账不能再加保存"
                SaveToDB = False
                Exit Function
            End If

            '因为进口，没有导入费用，需保证ID
            If objFee.SaveToDB = False Then
                ' A failed fee update records the message and marks the result False but does not
                ' stop the account update; the function still returns False even if the account
                ' saves.
                strErrorMsg = objFee.ErrorMessage
                SaveToDB = False
            End If

            ' A failed account update replaces any message left by the fee update.
            If objAcc.SaveToDB = False Then
                strErrorMsg = objAcc.ErrorMessage
                GoTo ErrorHandler
            End If

        End If

        Exit Function

' Explicit failures and runtime errors both end here with False. Only the explicit failures set
' strErrorMsg; runtime error text is not added.
ErrorHandler:
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Same write order as SaveToDB but without the house-bill, flag and voucher gates; MakeDSDFYS
    ''' relies on it so a mirrored copy is not blocked by the source's state.
    ''' </summary>
    Public Function SaveToDBNew() As Boolean
        SaveToDBNew = True

        On Error GoTo ErrorHandler

        If objFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW Then
            If objAcc.SaveToDB = False Then
                strErrorMsg = objAcc.ErrorMessage
                GoTo ErrorHandler
            End If

            objFee.AccountID = objAcc.AccountID

            If objFee.SaveToDB = False Then
                strErrorMsg = objFee.ErrorMessage
                GoTo ErrorHandler
            End If
        Else
            '因为进口，没有导入费用，需保证ID
            If objFee.SaveToDB = False Then
                strErrorMsg = objFee.ErrorMessage
                SaveToDBNew = False
            End If

            If objAcc.SaveToDB = False Then
                strErrorMsg = objAcc.ErrorMessage
                GoTo ErrorHandler
            End If
        End If

        Exit Function

ErrorHandler:
        SaveToDBNew = False
    End Function
    ''' <summary>
    ''' Loads the pair first so the gates below see stored values. Deletion is stricter than update:
    ''' any nonzero ConfirmFlag, PayFlag or FinCloseFlag blocks it on its own.
    ''' </summary>
    Public Function Delete(ByVal lMyOrderFeeID As Integer) As Boolean

        If lMyOrderFeeID <= 0 Then
            Delete = False
            strErrorMsg = "不是有效参数,无法完成相关操作！"
            Exit Function
        End If

        If Not LoadFromDB(lMyOrderFeeID) Then
            Delete = False
            Exit Function
        End If

        If objAcc.ConfirmFlag <> 0 Then
            strErrorMsg = "费用已确认,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.CheckFlag <> 0 Then
            strErrorMsg = "费用已做对账相关操作,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.PayFlag <> 0 Then
            strErrorMsg = "费用已做付款申请相关操作,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.PrintFlag <> 0 Then
            strErrorMsg = "费用已做开票相关操作,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.OverFlag <> 0 Then
            strErrorMsg = "费用已做销账相关操作,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.FinOverFlag <> 0 Then
            strErrorMsg = "费用已做过账相关操作,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.FinCloseFlag <> 0 Then
            strErrorMsg = "费用已做关账相关操作,不能直接删除！"
            Delete = False
            Exit Function
        End If

        If objAcc.AccVoucherID > 0 Then
            strErrorMsg = "费用已生成相关凭证,不能直接删除！"
            Delete = False
            Exit Function
        End If
        ' These IDs are captured while the record is still loaded, so the log entry written after
        ' both deletes can refer to them.
        Dim iMyAccountID As Integer = objAcc.AccountID, iMyHBillID As Integer = objAcc.HBillID, iMyOrderBillID As Integer = objAcc.OrderBillID
        ' The account is deleted by the fee's AccountID, the same ID LoadDataFromDB used to load
        ' objAcc.
        Delete = objAcc.Delete(objFee.AccountID)

        If Delete = False Then
            strErrorMsg = "费用删除出错"
            Exit Function
        End If

        ' The fee row is deleted only when it has a positive ID; the account has already been
        ' removed if this step fails.
        If objFee.OrderFeeID > 0 Then
            If objFee.Delete(objFee.OrderFeeID) = False Then
                strErrorMsg = objFee.ErrorMessage
                Return False
            End If
        End If

        ' With no house bill (HBillID of 0 or less) the log goes to OblAccountLog keyed by
        ' OrderBillID, otherwise to AccountLog keyed by HBillID; the confirm methods use the same
        ' split.
        If iMyHBillID <= 0 Then
            Call SysAccLog.OblAccountLog(G_objService, iMyAccountID, iMyOrderBillID, "删除了费用 费用ID" & iMyAccountID & "主单ID为" & iMyOrderBillID)
        Else
            Call SysAccLog.AccountLog(G_objService, iMyAccountID, iMyHBillID, "删除了费用 费用ID" & iMyAccountID)
        End If

        Delete = True
    End Function

    Public Sub ClearData()
        objFee.ClearData(False)
        objAcc.ClearData(False)
    End Sub

    ''' <summary>
    ''' Shares the one server connection with both inner objects so their loads and saves use it.
    ''' </summary>
    Private Sub SetServiceOther()
        objFee.SetService(G_objService)
        objAcc.SetService(G_objService)
    End Sub

    Private Function LoadDataFromDB(ByVal lMyOrderFeeID As Integer) As Boolean
        LoadDataFromDB = False
        On Error GoTo ErrorHandler

        ' Success depends only on the fee load; the result of the account load is not checked.
        If objFee.LoadFromDB(lMyOrderFeeID) Then
            objAcc.LoadFromDB(objFee.AccountID)
            LoadDataFromDB = True
        Else
            Exit Function
        End If

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    Private Function LoadDataFromDBByAccount(ByVal lMyAccountID As Integer) As Boolean
        LoadDataFromDBByAccount = False
        On Error GoTo ErrorHandler
        Dim rsAPA As DataTable
        ' The account is loaded first, then the first SvcOrderFee row with that AccountID supplies
        ' the fee ID. True is returned only when such a row exists, and the fee load's own result
        ' is not checked.
        If objAcc.LoadFromDB(lMyAccountID) Then
            Dim strsql As String = "Select OrderFeeID from SvcOrderFee where AccountID=" & lMyAccountID

            rsAPA = G_objService.DB_ExecSelectSQLTable(strsql, False)
            If rsAPA IsNot Nothing Then
                If rsAPA.Rows.Count > 0 Then
                    objFee.LoadFromDB(CInt(rsAPA.Rows(0).Item("OrderFeeID")))
                    LoadDataFromDBByAccount = True
                End If
            End If
        Else
            Exit Function
        End If

        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDBByAccount = False
    End Function

    ''' <summary>
    ''' Sets or clears confirmation on one fee. It loads the pair, refuses a repeat of the current
    ''' state, and applies the unconfirm checks: bill status, manager or maker permission, and
    ''' reconciliation. It then stamps the account, saves through SaveToDB and, on confirm, creates
    ''' linked records before logging.
    ''' </summary>
    Public Function ChangeConfirmFlag(ByVal lMyOrderFeeID As Integer, ByVal lMyConfirmFlag As Integer) As Boolean
        If LoadFromDB(lMyOrderFeeID) = False Then Return False
        Dim objhb As DorneZo.SvcHBill
        ' Returning here means that in the unconfirm branch below, the stored ConfirmFlag is
        ' always nonzero.
        If objAcc.ConfirmFlag = lMyConfirmFlag Then
            strErrorMsg = "已是当前状态，请勿重复操作！"
            Return False
        End If
        If lMyConfirmFlag = 0 Then
            '应收分单-签收已完成的分单对应的费用不能取消
            If Obj_Acc.HBillID <> -1 Then
                objhb = New DorneZo.SvcHBill
                objhb.SetService(G_objService)
                objhb.LoadFromDB(Obj_Acc.HBillID)
                ' A bill with StatusHBillType 70 blocks unconfirming a fee whose CreditDebitType
                ' is 0.
                If objhb.StatusHBillType = 70 And Obj_Acc.CreditDebitType = 0 Then
                    strErrorMsg = "分单已经完成，费用无法取消！"
                    Return False
                End If
                If objhb.AirSeaType = 6 And objhb.ImExType = 6 Then
                    '内陆运输不受限制
                Else
                    Dim strsql As String
                    Dim rsuser As ADODB.Recordset
                    Dim iCount As Integer
                    ' Lists the employee numbers of users in the caller's user group whose
                    ' Position contains the manager text. The caller is taken from
                    ' LG_GetParaStr(101), with single quotes doubled for the SQL literal.
                    strsql = " select MTEmployee.EmployeeNo from MTEmployee,SysSetUserGroup " _
                           & " where MTEmployee.EmployeeNo =SysSetUserGroup.EmployeeNo" _
                           & " and Position like '%经理%' and UserGroupNo =(select UserGroupNo from SysSetUserGroup where EmployeeNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "') "

                    rsuser = G_objService.DB_ExecSelectSQL(strsql, False)
                    iCount = 0
                    ' When the group has no such manager rows, no permission check applies at all.
                    If rsuser.EOF = False Then
                        If objAcc.ConfirmFlag = 0 Then
                        Else
                            ' Counts rows that give no permission. A row is skipped when it is the
                            ' caller, and every row is skipped when the caller made the fee. For
                            ' example, with 3 managers and a caller who is neither one of them nor
                            ' the maker, iCount reaches 3, equals RecordCount, and the change is
                            ' refused.
                            For i As Integer = 0 To rsuser.RecordCount - 1
                                If G_objService.SB_MyTrim(rsuser.Fields("EmployeeNo").Value) = G_objService.LG_GetParaStr(101) _
                    Or Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101) Then
                                Else
                                    iCount = iCount + 1
                                End If
                                rsuser.MoveNext()
                            Next
                            If iCount = rsuser.RecordCount Then
                                strErrorMsg = "请联系本部门的经理或费用制单人来进行相关的操作！"
                                rsuser.Close()
                                Return False
                            End If
                        End If
                    End If
                    rsuser.Close()
                End If
            End If
            '应收分单 对账完成后费用不能取消
            If Obj_Acc.CheckFlag = 1 And Obj_Acc.CreditDebitType = 1 Then
                strErrorMsg = "分单已对账，费用无法取消确认！"
                Return False
            End If
        End If

        ' Unconfirming resets the date to a fixed placeholder and blanks the person; confirming
        ' stamps the current time and the caller.
        If lMyConfirmFlag = 0 Then
            objAcc.ConfirmDate = CDate("1900-01-01")
            objAcc.ConfirmFlag = lMyConfirmFlag
            objAcc.ConfirmPersonNo = ""
        Else
            objAcc.ConfirmDate = Now()
            objAcc.ConfirmFlag = lMyConfirmFlag
            objAcc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
        End If

        If SaveToDB() = False Then
            ' SaveToDB may fail without setting a message, so the account's own message is used as
            ' a fallback.
            If String.IsNullOrEmpty(strErrorMsg) Then strErrorMsg = objAcc.ErrorMessage
            Return False
        End If
        Dim objCustomerbill As DorneZo.SvcCBPartBill
        Dim lDSDFYS As Integer = 0
        If lMyConfirmFlag = 1 Then  '确认时操作
            '有代收代付，制作生成相应的应收应付
            If objAcc.AccountType = 4 And objAcc.CreditDebitType = 0 Then
                objCustomerbill = New DorneZo.SvcCBPartBill
                objCustomerbill.SetService(G_objService)
                If Obj_Acc.HBillID <> -1 Then
                    objCustomerbill.LoadFromDB(Obj_Acc.HBillID)
                End If
                ' Starts at -1, and MakeDSDFYS overwrites it with the new fee's OrderFeeID only
                ' when its save succeeds.
                lDSDFYS = -1
                Call MakeDSDFYS(lMyOrderFeeID, objCustomerbill.Obj_Customer.CustomerNo, lDSDFYS)
                Call MakeChkNote(lMyOrderFeeID, objAcc.CurrencyType, objAcc.ExchangeRate, objAcc.FeeObjectNo)
                If objAcc.YSFeeChkFlag = 1 Then
                    Call MakeChkNote(lDSDFYS, objAcc.CurrencyType, objAcc.ExchangeRate, objCustomerbill.Obj_Customer.CustomerNo)
                End If
            End If
            ' For AccountType 4 with CreditDebitType 1, only a check note for this fee is made and
            ' no mirror is created.
            If objAcc.AccountType = 4 And objAcc.CreditDebitType = 1 Then
                Call MakeChkNote(lMyOrderFeeID, objAcc.CurrencyType, objAcc.ExchangeRate, objAcc.FeeObjectNo)
            End If
        End If
        If Obj_Acc.HBillID <= 0 Then
            Call SysAccLog.OblAccountLog(G_objService, objAcc.AccountID, objAcc.OrderBillID, "将确认标志修改为" & IIf(objAcc.ConfirmFlag = 0, "N", "Y"))
        Else
            Call SysAccLog.AccountLog(G_objService, objAcc.AccountID, objAcc.HBillID, "将确认标志修改为" & IIf(objAcc.ConfirmFlag = 0, "N", "Y"))
        End If

        Return True
    End Function
    ''' <summary>
    ''' Variant of ChangeConfirmFlag without the manager permission check. It adds an order-bill
    ''' test: StatusOrderBillType of 200 or more with CreditDebitType 0 blocks unconfirming. On
    ''' confirm it builds the mirrored fee by copying fields into a new FinFee instead of calling
    ''' MakeDSDFYS and MakeChkNote.
    ''' </summary>
    Public Function ChangeConfirmFlagNew(ByVal lMyOrderFeeID As Integer, ByVal lMyConfirmFlag As Integer) As Boolean

        If LoadFromDB(lMyOrderFeeID) = False Then Return False
        Dim objhb As DorneZo.SvcHBill
        Dim objorder As DorneZo.SvcOrderBill
        If objAcc.ConfirmFlag = lMyConfirmFlag Then
            strErrorMsg = "已是当前状态，请勿重复操作！"
            Return False
        End If
        '应收分单-签收已完成的分单对应的费用不能取消
        If lMyConfirmFlag = 0 Then
            If Obj_Acc.HBillID <> -1 Then
                objhb = New DorneZo.SvcHBill
                objhb.SetService(G_objService)
                objhb.LoadFromDB(Obj_Acc.HBillID)
                If objhb.StatusHBillType = 70 And Obj_Acc.CreditDebitType = 0 Then
                    strErrorMsg = "分单已经完成，费用无法取消！"
                    Return False
                End If
            End If
            If Obj_Acc.OrderBillID <> -1 Then
                objorder = New DorneZo.SvcOrderBill
                objorder.SetService(G_objService)
                objorder.LoadFromDB(Obj_Acc.OrderBillID)
                If objorder.StatusOrderBillType >= 200 And Obj_Acc.CreditDebitType = 0 Then
                    strErrorMsg = "分单已经完成，费用无法取消！"
                    Return False
                End If
            End If
            '对账完成后费用不能取消
            If Obj_Acc.CheckFlag = 1 And Obj_Acc.CreditDebitType = 1 Then
                strErrorMsg = "分单已对账，费用无法取消确认！"
                Return False
            End If
        End If

        If lMyConfirmFlag = 0 Then
            objAcc.ConfirmDate = CDate("1900-01-01")
            objAcc.ConfirmFlag = lMyConfirmFlag
            objAcc.ConfirmPersonNo = ""
        Else
            objAcc.ConfirmDate = Now()
            objAcc.ConfirmFlag = lMyConfirmFlag
            objAcc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
        End If

        ' Unlike ChangeConfirmFlag, no fallback message is filled in when the save fails.
        If SaveToDB() = False Then
            Return False
        End If
        If lMyConfirmFlag = 1 And Obj_Acc.CreditDebitType = 0 And Obj_Acc.AccountType = 4 Then
            ' The new fee copies the source's amounts, currency, department and notes, with
            ' CreditDebitType 1 and InnerType 100, and takes its fee object from the whole bill's
            ' customer loaded by OrderBillID.
            Dim objNewFee As New FinFee
            Dim bobj As DorneZo.SvcCBWholeBill
            objNewFee.SetService(G_objService)
            objNewFee.Obj_Acc.SectionNo = Obj_Acc.SectionNo
            objNewFee.Obj_Acc.MakingDate = Obj_Acc.MakingDate
            objNewFee.Obj_Acc.FeeTypeNo = Obj_Acc.FeeTypeNo
            objNewFee.Obj_Acc.AccountType = Obj_Acc.AccountType
            objNewFee.Obj_Acc.MakingPersonNo = Obj_Acc.MakingPersonNo
            objNewFee.Obj_Acc.CreditDebitType = 1
            ' FeeTypeNo "459" gets TaxRateType 1090 and any other fee type gets 1060.
            If objNewFee.Obj_Acc.FeeTypeNo = "459" Then
                objNewFee.Obj_Acc.TaxRateType = 1090
            Else
                objNewFee.Obj_Acc.TaxRateType = 1060
            End If
            objNewFee.Obj_Acc.UnitPrice = Obj_Acc.UnitPrice
            objNewFee.Obj_Acc.Unit = Obj_Acc.Unit
            objNewFee.Obj_Acc.TotalFeeAmount = Obj_Acc.TotalFeeAmount
            objNewFee.Obj_Acc.CurrencyType = Obj_Acc.CurrencyType
            objNewFee.Obj_Acc.ExchangeRate = Obj_Acc.ExchangeRate
            objNewFee.Obj_Acc.InnerFeeType = Obj_Acc.InnerFeeType
            objNewFee.Obj_Acc.AccountNote = Obj_Acc.AccountNote
            objNewFee.Obj_Acc.DepartmentNo = Obj_Acc.DepartmentNo
            objNewFee.Obj_Acc.CostBranchNo = Obj_Acc.CostBranchNo
            objNewFee.Obj_Acc.ExternalAuthority = Obj_Acc.ExternalAuthority
            objNewFee.Obj_Acc.AccountPayType = Obj_Acc.AccountPayType
            objNewFee.Obj_Acc.TotalTaxAmount = Obj_Acc.TotalTaxAmount
            objNewFee.Obj_Acc.TaxAmount = Obj_Acc.TaxAmount
            objNewFee.Obj_Fee.OrderFeeNote = Obj_Fee.OrderFeeNote
            objNewFee.Obj_Acc.AccountNote = Obj_Acc.AccountNote
            objNewFee.Obj_Fee.OrderBillID = Obj_Fee.OrderBillID
            objNewFee.Obj_Acc.OrderBillID = Obj_Acc.OrderBillID
            objNewFee.Obj_Acc.InnerType = 100
            bobj = New DorneZo.SvcCBWholeBill
            bobj.SetService(G_objService)
            bobj.LoadFromDB(Obj_Acc.OrderBillID)
            objNewFee.Obj_Acc.FeeObjectNo = bobj.Obj_Customer.CustomerNo
            ' Marking the pair NEW sends SaveToDB down the insert path, where the account is
            ' written and its AccountID linked into the fee; the save's result is not checked.
            objNewFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            objNewFee.SaveToDB()
        End If
        If Obj_Acc.HBillID <= 0 Then
            Call SysAccLog.OblAccountLog(G_objService, objAcc.AccountID, objAcc.OrderBillID, "将确认标志修改为" & IIf(objAcc.ConfirmFlag = 0, "N", "Y"))
        Else
            Call SysAccLog.AccountLog(G_objService, objAcc.AccountID, objAcc.HBillID, "将确认标志修改为" & IIf(objAcc.ConfirmFlag = 0, "N", "Y"))
        End If

        Return True
    End Function
    ''' <summary>
    ''' Confirmation change for a fee of this AccountType 4 kind. There is no repeat-state check,
    ''' and for unconfirm the manager permission check comes before the bill and reconciliation
    ''' checks.
    ''' </summary>
    Public Function ChangeDSDFConfirmFlag(ByVal lMyOrderFeeID As Integer, ByVal lMyConfirmFlag As Integer) As Boolean

        If LoadFromDB(lMyOrderFeeID) = False Then Return False

        If lMyConfirmFlag = 0 Then
            Dim strsql As String
            Dim rsuser As ADODB.Recordset
            Dim iCount As Integer
            strsql = " select MTEmployee.EmployeeNo from MTEmployee,SysSetUserGroup " _
                   & " where MTEmployee.EmployeeNo =SysSetUserGroup.EmployeeNo" _
                   & " and Position like '%经理%' and UserGroupNo =(select UserGroupNo from SysSetUserGroup where EmployeeNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "') "

            rsuser = G_objService.DB_ExecSelectSQL(strsql, False)
            iCount = 0
            If rsuser.EOF = False Then
                ' This method has no earlier repeat-state check, so when the fee is already
                ' unconfirmed the loop is skipped and no permission is required.
                If objAcc.ConfirmFlag = 0 Then
                Else
                    For i As Integer = 0 To rsuser.RecordCount - 1
                        If G_objService.SB_MyTrim(rsuser.Fields("EmployeeNo").Value) = G_objService.LG_GetParaStr(101) _
                    Or Obj_Acc.MakingPersonNo = G_objService.LG_GetParaStr(101) Then
                        Else
                            iCount = iCount + 1
                        End If
                        rsuser.MoveNext()
                    Next
                    If iCount = rsuser.RecordCount Then
                        strErrorMsg = "请联系本部门的经理或费用制单人来进行相关的操作！"
                        rsuser.Close()
                        Return False
                    End If
                End If
            End If
            rsuser.Close()

            '应收分单-签收已完成的分单对应的费用不能取消
            If Obj_Acc.HBillID <> -1 Then
                Dim objhb As New DorneZo.SvcHBill
                objhb.SetService(G_objService)
                objhb.LoadFromDB(Obj_Acc.HBillID)
                If objhb.StatusHBillType = 70 And Obj_Acc.CreditDebitType = 0 Then
                    strErrorMsg = "分单已经完成，费用无法取消！"
                    Return False
                End If
            End If
            '应收分单 对账完成后费用不能取消
            If Obj_Acc.CheckFlag = 1 And Obj_Acc.CreditDebitType = 1 Then
                strErrorMsg = "分单已对账，费用无法取消确认！"
                Return False
            End If
        End If
        If lMyConfirmFlag = 1 Then
            ' The confirm is refused only when AccountType is not 4 and CreditDebitType is also
            ' not 0; either condition alone lets it through.
            If objAcc.AccountType <> 4 And objAcc.CreditDebitType <> 0 Then
                strErrorMsg = "不是代收代付费用应收，不允许确认！"
                Return False
            End If
        End If

        ' Both directions stamp the current time and the caller, so unconfirming here keeps a date
        ' and person rather than blanking them.
        objAcc.ConfirmDate = Now()
        objAcc.ConfirmFlag = lMyConfirmFlag
        objAcc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)

        If SaveToDB() = False Then
            Return False
        End If

        If lMyConfirmFlag = 1 Then  '确认时操作
            '有代收代付，制作生成相应的应收应付
            If objAcc.AccountType = 4 And objAcc.CreditDebitType = 1 Then
                Call MakeChkNote(lMyOrderFeeID, objAcc.CurrencyType, objAcc.ExchangeRate, objAcc.FeeObjectNo)
            End If

        End If


        If Obj_Acc.HBillID <= 0 Then
            Call SysAccLog.OblAccountLog(G_objService, objAcc.AccountID, objAcc.OrderBillID, "将确认标志修改为" & IIf(objAcc.ConfirmFlag = 0, "N", "Y"))
        Else
            Call SysAccLog.AccountLog(G_objService, objAcc.AccountID, objAcc.HBillID, "将确认标志修改为" & IIf(objAcc.ConfirmFlag = 0, "N", "Y"))
        End If

        Return True
    End Function
    ''' <summary>
    ''' Reloads the source fee into a separate FinFee, marks both objects NEW so the save inserts
    ''' them, and switches them to CreditDebitType 1 for strFeeOBj. It clears confirmation, invoice,
    ''' check, pay and write-off fields so the copy starts unsettled, saves through SaveToDBNew, and
    ''' returns the new OrderFeeID through lNewOrderFeeID.
    ''' </summary>
    Public Function MakeDSDFYS(ByVal lMyOrderFeeID As Integer, ByVal strFeeOBj As String, ByRef lNewOrderFeeID As Integer) As Boolean
        Dim objFeeNew As New FinFee
        objFeeNew.SetService(G_objService)
        If objFeeNew.LoadFromDB(lMyOrderFeeID) = False Then Return False
        objFeeNew.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW

        objFeeNew.Obj_Acc.CreditDebitType = 1
        objFeeNew.Obj_Fee.CreditDebitType = 1

        objFeeNew.Obj_Acc.ConfirmFlag = 0
        objFeeNew.Obj_Acc.ConfirmDate = CDate("1900-01-01")
        objFeeNew.Obj_Acc.ConfirmPersonNo = ""
        objFeeNew.Obj_Acc.FeeObjectNo = strFeeOBj

        objFeeNew.Obj_Acc.InvoID = -1
        objFeeNew.Obj_Acc.CheckFlag = 0
        objFeeNew.Obj_Acc.CHKNumber = 0
        objFeeNew.Obj_Acc.PayFlag = 0
        objFeeNew.Obj_Acc.APANumber = ""
        objFeeNew.Obj_Acc.FeeAPACode = ""

        objFeeNew.Obj_Acc.OverFlag = 0
        objFeeNew.Obj_Acc.FinOverFlag = 0
        If objFeeNew.SaveToDBNew = False Then Return False
        ' Reads the private field of the other instance, which the language permits within the
        ' same class; the ID is filled by the inner fee's save.
        lNewOrderFeeID = objFeeNew.objFee.OrderFeeID
        Return True
    End Function
    ''' <summary>
    ''' Creates a check note header for the given currency and object, then one detail line for the
    ''' fee's account using the passed exchange rate and the account's TotalFeeAmount. When the
    ''' account is not already checked, it saves the detail, writes the note's flow code into
    ''' CHKNumber, marks the account confirmed and recalculates the account. The note totals are
    ''' then recalculated, and False comes only from a failed RecalculateCheckNote.
    ''' </summary>
    Public Function MakeChkNote(ByVal lMyOrderFeeID As Integer, ByVal lCurrencyType As Integer, ByVal cExchRate As Decimal, ByVal strObjNo As String) As Boolean
        Dim objCheckNote As New SvcCheckNote
        Dim objFinFee As FinFee
        Dim objChkNoteDtl As SvcCheckNoteDetail
        Dim bRet As Boolean

        objCheckNote.SetService(G_objService)

        objCheckNote.ClearData(False)

        objCheckNote.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        ' The flow code is taken before the header is saved and is later copied into the account's
        ' CHKNumber.
        objCheckNote.CheckNoteFlowCode = objCheckNote.FlowNo(0)
        objCheckNote.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objCheckNote.MakingDate = Now()
        objCheckNote.DepartmentNo = G_objService.LG_GetParaStr(100)
        objCheckNote.AirSeaType = 0
        objCheckNote.ImExType = 0
        objCheckNote.ChkCurrType = lCurrencyType


        objCheckNote.ChkCdtDbtType = 0
        objCheckNote.CheckNoteType = 0
        objCheckNote.CheckObjectNo = strObjNo

        bRet = objCheckNote.SaveToDB()
        If bRet Then

            objFinFee = New FinFee
            objFinFee.SetService(G_objService)
            If objFinFee.LoadFromDB(lMyOrderFeeID) Then

                objChkNoteDtl = New SvcCheckNoteDetail
                objChkNoteDtl.SetService(G_objService)
                objChkNoteDtl.ClearData(False)
                objChkNoteDtl.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                objChkNoteDtl.AccountID = objFinFee.Obj_Acc.AccountID
                objChkNoteDtl.CheckNoteID = objCheckNote.CheckNoteID
                objChkNoteDtl.CurrencyType = objFinFee.Obj_Acc.CurrencyType
                objChkNoteDtl.ExchRate = cExchRate
                objChkNoteDtl.MakingDate = Now()
                objChkNoteDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
                objChkNoteDtl.FeeAmount = objFinFee.Obj_Acc.TotalFeeAmount

                ' An account that already has CheckFlag 1 gets no detail line and keeps its check
                ' number, but the note is still recalculated below.
                If objFinFee.Obj_Acc.CheckFlag <> 1 Then

                    bRet = objChkNoteDtl.SaveToDB
                    If bRet = True Then

                        objFinFee.Obj_Acc.CHKNumber = objCheckNote.CheckNoteFlowCode

                        objFinFee.Obj_Acc.ConfirmFlag = 1
                        objFinFee.Obj_Acc.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
                        objFinFee.Obj_Acc.ConfirmDate = Now()

                        ' This save goes through the update gates of SaveToDB, and its result is
                        ' not checked before the account recalculation.
                        objFinFee.SaveToDB()

                        Call objCheckNote.RecalculateAccount(objCheckNote.CheckNoteID, objFinFee.Obj_Acc.AccountID, 0)
                    End If
                End If
            End If

            bRet = objCheckNote.RecalculateCheckNote(objCheckNote.CheckNoteID, 0)
            If bRet = False Then
                G_objService.Sys_WriteDebug("收付标志修改错误！", objCheckNote.CheckNoteID)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the latest stored rate from lMyCurrFrom to lMyCurrTo dated at or before the end of
    ''' dtMyDate's day, optionally limited to one department. The server is passed in because the
    ''' method is Shared and has no instance connection.
    ''' </summary>
    Public Shared Function GetExchRate(ByVal G_objService As CalvoBex.SysServer, ByVal lMyCurrFrom As Integer, ByVal lMyCurrTo As Integer, ByVal dtMyDate As DateTime, Optional ByVal strMyDepartmentNo As String = "") As Decimal
        GetExchRate = 1

        Dim dtSql As DataTable
        Dim strSQL As String

        strSQL = ""

        If strMyDepartmentNo.Trim.Length = 0 Then
            strSQL = "select top 1 isnull(ExchRate,1) as Rate from TsExchRate where CurrInit =" & lMyCurrFrom & " and CurrTo =" & lMyCurrTo & " and ExchDate<='" & Format(dtMyDate, "yyyy-MM-dd 23:59:59") & "' order by ExchDate desc"
        Else
            strSQL = "select top 1 isnull(ExchRate,1) as Rate from TsExchRate where CurrInit =" & lMyCurrFrom & " and CurrTo =" & lMyCurrTo & " and ExchDate<='" & Format(dtMyDate, "yyyy-MM-dd 23:59:59") & "' " & " and DepartmentNo='" & Replace(strMyDepartmentNo, "'", "''") & "' order by ExchDate desc"

        End If
        dtSql = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dtSql IsNot Nothing Then
            If dtSql.Rows.Count > 0 Then
                ' A null rate already becomes 1 in SQL; having no matching row leaves the starting
                ' value of 1.
                GetExchRate = G_objService.SB_MyVal(dtSql.Rows(0).Item("Rate"))
            End If
        End If

        ' A stored rate of 0 is also replaced by 1, so callers never get a zero multiplier.
        GetExchRate = IIf(GetExchRate = 0, 1, GetExchRate)
        Return GetExchRate
    End Function

    ''' <summary>
    ''' Writes the financial-OK flag, the current time and the caller into the SvcHBill row for
    ''' lHBillID; it does not touch the loaded fee pair.
    ''' </summary>
    Public Function ChangFinancial(ByVal lHBillID As Integer, ByVal ltype As Integer) As Boolean
        Dim strSQL As String
        strSQL = "Update SvcHBill set FinancialOKflag=" & ltype & " ,FinancialOKDate='" & Now() _
                                                    & "',FinancialOKPerSonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' where HBillID=" & lHBillID

        If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
            Me.strErrorMsg = "税金确认失败！"
            ChangFinancial = False
            Exit Function
        End If
        ChangFinancial = True
    End Function
    '记账用编号
    Public Function ACCNo() As String
        Dim Str1 As String
        Str1 = G_objService.LG_GetParaStr(100)
        Try
            Str1 = Str1 & Format(Now(), "yyMM")

            Dim str0 As String
            str0 = G_objService.SB_GetNextIndex("Svcaccount", "AccountCode", "substring(AccountCode,1,7)='" & Replace(Str1, "'", "''") & "'and len(AccountCode)=11", "0001")

            ' A result longer than 5 characters is taken as the whole code; anything shorter is
            ' treated as an index and appended to the prefix.
            If str0.Length > 5 Then
                Str1 = str0
            Else
                Str1 = Str1 & str0
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ACCNo", ex.Message)
            ' Errors are logged to the debug log and then rethrown, so callers still see the
            ' failure.
            Throw ex
        End Try
        Return Str1
    End Function
    '返点复制多条费用
    Public Function CopyFee(ByVal lMyOrderFeeID As Integer, ByVal strFeeObjNo As String, ByVal nmAddFee As Decimal) As Boolean

        Dim objFeeOri As New FinFee, objFeeCopy As New FinFee
        Dim objFeeOther As New FinFee

        objFeeOri.SetService(G_objService)
        objFeeCopy.SetService(G_objService)
        objFeeOther.SetService(G_objService)
        If objFeeOri.LoadFromDB(lMyOrderFeeID) = False Then Return False
        '复制主费用
        objFeeCopy.ClearData()

        objFeeCopy.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        If objFeeOri.objAcc.FeeTypeNo = "002" Then
            ' TotalFeeAmount is derived below as Unit times UnitPrice, so with Unit 1 the copy's
            ' total equals this price.
            objFeeCopy.objAcc.UnitPrice = objFeeOri.objAcc.TotalFeeAmount + nmAddFee
        Else
            objFeeCopy.objAcc.UnitPrice = objFeeOri.objAcc.TotalFeeAmount
        End If

        objFeeCopy.objAcc.Unit = 1
        objFeeCopy.objAcc.FeeObjectNo = strFeeObjNo
        objFeeCopy.objAcc.FeeTypeNo = objFeeOri.objAcc.FeeTypeNo
        objFeeCopy.objAcc.HBillID = objFeeOri.objAcc.HBillID
        objFeeCopy.objFee.HBillID = objFeeOri.objAcc.HBillID

        objFeeCopy.objAcc.TotalFeeAmount = objFeeCopy.objAcc.Unit * objFeeCopy.objAcc.UnitPrice
        objFeeCopy.objAcc.CreditDebitType = objFeeOri.objAcc.CreditDebitType
        objFeeCopy.objFee.CreditDebitType = objFeeOri.objAcc.CreditDebitType

        objFeeCopy.objAcc.DepartmentNo = "UXA"
        objFeeCopy.objAcc.CurrencyType = objFeeOri.objAcc.CurrencyType
        objFeeCopy.objFee.CurrencyType = objFeeOri.objAcc.CurrencyType
        objFeeCopy.objAcc.TaxRateType = objFeeOri.objAcc.TaxRateType
        objFeeCopy.objAcc.ExchangeRate = objFeeOri.objAcc.ExchangeRate
        objFeeCopy.objAcc.AccountType = objFeeOri.objAcc.AccountType
        objFeeCopy.objAcc.TranseferType = objFeeOri.objAcc.TranseferType
        objFeeCopy.objAcc.AccountPayType = objFeeOri.objAcc.AccountPayType
        objFeeCopy.objAcc.AccountNote = objFeeOri.objAcc.AccountNote
        objFeeCopy.objAcc.MakingDate = Now()
        objFeeCopy.objAcc.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' Both copies are NEW, so they take the insert path of SaveToDB, including the house-bill
        ' checks for a positive HBillID.
        If objFeeCopy.SaveToDB = False Then
            strErrorMsg = objFeeCopy.ErrorMessage
            Return False
        End If


        objFeeOther.ClearData()

        objFeeOther.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        objFeeOther.objAcc.FeeObjectNo = "0388"

        objFeeOther.objAcc.CreditDebitType = 0
        objFeeOther.objFee.CreditDebitType = 0

        objFeeOther.objAcc.FeeTypeNo = objFeeOri.objAcc.FeeTypeNo
        objFeeOther.objAcc.HBillID = objFeeOri.objAcc.HBillID
        objFeeOther.objAcc.CurrencyType = objFeeOri.objAcc.CurrencyType
        objFeeOther.objFee.CurrencyType = objFeeOri.objAcc.CurrencyType
        objFeeOther.objAcc.TaxRateType = objFeeOri.objAcc.TaxRateType
        objFeeOther.objAcc.ExchangeRate = objFeeOri.objAcc.ExchangeRate
        objFeeOther.objAcc.AccountType = objFeeOri.objAcc.AccountType
        objFeeOther.objAcc.TranseferType = objFeeOri.objAcc.TranseferType
        objFeeOther.objAcc.AccountPayType = objFeeOri.objAcc.AccountPayType
        objFeeOther.objAcc.UnitPrice = objFeeOri.objAcc.UnitPrice
        objFeeOther.objAcc.Unit = objFeeOri.objAcc.Unit
        objFeeOther.objAcc.TotalFeeAmount = objFeeOri.objAcc.TotalFeeAmount
        objFeeOther.objAcc.DepartmentNo = "UXA"

        objFeeOther.objAcc.MakingDate = Now()
        objFeeOther.objAcc.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' If this second save fails, the first copy stays saved; only the error message is passed
        ' back.
        If objFeeOther.SaveToDB = False Then
            strErrorMsg = objFeeOther.ErrorMessage
            Return False
        End If

        Return True

    End Function

End Class
