''' <summary>
''' Shared helpers that each insert one new LanleTec.SysAccLog row stamped with the current
''' time. The operator is LG_GetParaStr(101). The save result is discarded, so callers cannot tell
''' whether the log was written.
''' </summary>
Public Class SysAccLog
    ''' <summary>
    ''' 账单日志
    ''' </summary>
    ''' <param name="G_objService"></param>
    ''' <param name="lMyInvoiceID"></param>
    ''' <param name="strMyLogMsg"></param>
    ''' <remarks></remarks>
    Public Shared Sub InvoiceLog(G_objService As CalvoBex.SysServer, lMyInvoiceID As Integer, strMyLogMsg As String)
        Dim objSvc As New LanleTec.SysAccLog
        objSvc.SetService(G_objService)
        ' ClearData runs before the status is set so the row starts empty and is inserted as new.
        ' Only the linked ID set below differs between these helpers.
        objSvc.ClearData()
        objSvc.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objSvc.InvoiceID = lMyInvoiceID
        objSvc.OperateDate = Now
        objSvc.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSvc.OperateNote = strMyLogMsg
        objSvc.SaveToDB()

    End Sub
    ''' <summary>
    ''' 对账单日志
    ''' </summary>
    ''' <param name="G_objService"></param>
    ''' <param name="lMyCheckNoteID"></param>
    ''' <param name="strMyLogMsg"></param>
    ''' <remarks></remarks>
    Public Shared Sub CheckNoteLog(G_objService As CalvoBex.SysServer, lMyCheckNoteID As Integer, strMyLogMsg As String)
        Dim objSvc As New LanleTec.SysAccLog
        objSvc.SetService(G_objService)
        objSvc.ClearData()
        objSvc.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objSvc.CheckNoteID = lMyCheckNoteID
        objSvc.OperateDate = Now
        objSvc.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSvc.OperateNote = strMyLogMsg
        objSvc.SaveToDB()

    End Sub
    ''' <summary>
    ''' 账户日志
    ''' </summary>
    ''' <param name="G_objService"></param>
    ''' <param name="lMyAccountID"></param>
    ''' <param name="strMyLogMsg"></param>
    ''' <remarks></remarks>
    Public Shared Sub AccountLog(G_objService As CalvoBex.SysServer, lMyAccountID As Integer, strMyLogMsg As String)
        Dim objSvc As New LanleTec.SysAccLog
        objSvc.SetService(G_objService)
        objSvc.ClearData()
        objSvc.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objSvc.AccountID = lMyAccountID
        objSvc.OperateDate = Now
        objSvc.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSvc.OperateNote = strMyLogMsg
        objSvc.SaveToDB()

    End Sub
    ''' <summary>
    ''' 账户日志，带对账单
    ''' </summary>
    ''' <param name="G_objService"></param>
    ''' <param name="lMyAccountID"></param>
    ''' <param name="strMyLogMsg"></param>
    ''' <remarks></remarks>
    Public Shared Sub AccountLog(G_objService As CalvoBex.SysServer, lMyAccountID As Integer, lMyHBillID As Integer, strMyLogMsg As String)
        Dim objSvc As New LanleTec.SysAccLog
        objSvc.SetService(G_objService)
        objSvc.ClearData()
        objSvc.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        ' This overload links the entry to both an account and a statement.
        objSvc.HBillID = lMyHBillID
        objSvc.AccountID = lMyAccountID
        objSvc.OperateDate = Now
        objSvc.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSvc.OperateNote = strMyLogMsg
        objSvc.SaveToDB()

    End Sub

    ''' <summary>
    ''' Same as the statement AccountLog, but links the entry to an order bill instead of a
    ''' statement.
    ''' </summary>
    Public Shared Sub OblAccountLog(G_objService As CalvoBex.SysServer, lMyAccountID As Integer, lMyOrderBillID As Integer, strMyLogMsg As String)
        Dim objSvc As New LanleTec.SysAccLog
        objSvc.SetService(G_objService)
        objSvc.ClearData()
        objSvc.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        objSvc.OrderBillID = lMyOrderBillID
        objSvc.AccountID = lMyAccountID
        objSvc.OperateDate = Now
        objSvc.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objSvc.OperateNote = strMyLogMsg
        objSvc.SaveToDB()

    End Sub


End Class
