' Maintains a SvcPreCusBill (the 预录单) and its SvcPreCusDetail rows through SQL batches sent via
' the inherited G_objService. Delete either removes the bill and its details in one transaction,
' or, in verify mode, refuses while details exist and otherwise passes the key to the base Delete.
' Each copy routine runs a Verify step and then an Assign step. Verify requires the bill to exist
' with no details. Assign loads every source line, maps it onto a SvcPreCusDetail, collects the
' insert SQL and commits all inserts in one transaction. Each failure returns False and leaves its
' text in ErrorMessage.
Imports System.Data.SqlClient

Public Class SvcPreCusBill
    Inherits LanleTec.SvcPreCusBill
    ''' <summary>
    ''' Holds the text of the most recent failure. Nothing here resets it after a success, so
    ''' callers should read it only after a False return.
    ''' </summary>
    Private _ErrorMessage As String
    Public ReadOnly Property ErrorMessage
        Get
            Return _ErrorMessage
        End Get
    End Property

#Region "删除"
    ''' <summary>
    ''' With bIsVerify False, the bill and its details are deleted directly. With True, the bill is
    ''' deleted only when it has no details, and the inherited Delete does the work. Keys below 1
    ''' are rejected before any SQL runs.
    ''' </summary>
    Public Overloads Function Delete(lMyMainKye As Integer, bIsVerify As Boolean) As Boolean
        If lMyMainKye < 1 Then
            Me._ErrorMessage = "未指定要删除的记录"
            Return False
        End If

        Dim strSQL As String = ""
        Dim TmpDT As DataTable = Nothing

        ' Detail rows are deleted before the bill row, inside one transaction. Either both
        ' deletions commit, or the Catch block rolls both back and returns ERROR_MESSAGE() in the
        ' MSG column.
        If bIsVerify = False Then
            ' NOCOUNT suppresses row-count messages, so the single-row MSG select is the result
            ' the batch hands back.
            strSQL += vbCrLf + ";SET NOCOUNT ON"
            strSQL += vbCrLf + ";Begin Try"
            strSQL += vbCrLf + "    ;Begin Transaction"
            strSQL += vbCrLf
            strSQL += vbCrLf + "        ;Delete From SvcPreCusDetail Where SvcPreCusDetail.PreCusBillID = " & lMyMainKye
            strSQL += vbCrLf + "        ;Delete From SvcPreCusBill Where SvcPreCusBill.PreCusBillID = " & lMyMainKye
            strSQL += vbCrLf
            strSQL += vbCrLf + "    ;Commit Transaction"
            strSQL += vbCrLf + "    ;Select 'success' As 'MSG'"
            strSQL += vbCrLf + "End Try"
            strSQL += vbCrLf + "Begin Catch"
            strSQL += vbCrLf + "    ;Rollback Transaction"
            strSQL += vbCrLf + "    ;Select ERROR_MESSAGE() As 'MSG'"
            strSQL += vbCrLf + "End Catch"
            strSQL += vbCrLf + ";SET NOCOUNT OFF"

            ' A Nothing table means the call itself failed, so the batch's outcome is unknown and
            ' the user is asked to retry.
            TmpDT = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
            If TmpDT Is Nothing Then
                Me._ErrorMessage = "发生异常,请重试"
                Return False
            End If

            ' MSG is "success" only when the Commit was reached. Any other text came from the
            ' Catch block and becomes the error message.
            If TmpDT.Rows(0)("MSG") = "success" Then
                ' After a committed delete, the object is marked void and its loaded values are
                ' cleared, because the record no longer exists.
                Me.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.obj_Void
                Me.ClearData()
                Return True
            Else
                Me._ErrorMessage = TmpDT.Rows(0)("MSG")
                Return False
            End If
        Else
            ' In verify mode, any detail row blocks the delete. For example, bill 42 with three
            ' detail rows returns False with the "remove details first" message, while bill 42
            ' with none is passed to the base Delete.
            strSQL = ""
            strSQL += vbCrLf + "Select"
            strSQL += vbCrLf + "    SvcPreCusDetail.PreCusDetailID"
            strSQL += vbCrLf + "From"
            strSQL += vbCrLf + "    SvcPreCusDetail"
            strSQL += vbCrLf + "Where"
            strSQL += vbCrLf + "    SvcPreCusDetail.PreCusBillID = " & lMyMainKye

            TmpDT = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
            If TmpDT Is Nothing Then
                Me._ErrorMessage = "发生异常,请重试"
                Return False
            End If

            If TmpDT.Rows.Count > 0 Then
                Me._ErrorMessage = "存在明细行,移除后再删除"
                Return False
            End If

            ' The result comes from the inherited Delete, called with the same key.
            Return MyBase.Delete(lMyMainKye)
        End If

    End Function
#End Region

#Region "明细操作"
    ''' <summary>
    ''' 从JOB单复制明细
    ''' </summary>
    ''' <param name="lHBillID">>JOB单ID</param>
    ''' <param name="lPreCusBillID">>预录单ID</param>
    ''' <returns></returns>
    Public Function CopyDetailFromJOB(lHBillID As Integer, lPreCusBillID As Integer) As Boolean

        ' Verify runs before Assign, so no JOB data is read when the target bill is missing or
        ' already has details.
        If lHBillID < 1 Or lPreCusBillID < 1 Then
            Me._ErrorMessage = "未正确指定ID参数"
            Return False
        End If

        If Me.CopyDetailFromJOB_Verify(lPreCusBillID) = False Then
            Return False
        End If

        If Me.CopyDetailFromJOB_Assign(lHBillID, lPreCusBillID) = False Then
            Return False
        End If

        Return True
    End Function

    Private Function CopyDetailFromJOB_Verify(lPreCusBillID As Integer) As Boolean

        If lPreCusBillID < 1 Then
            Me._ErrorMessage = "未正确指定ID参数"
            Return False
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + "	SvcPreCusBill.PreCusBillID"
        ' The Left Join with COUNT still returns one row, with count 0, for a bill that has no
        ' details, because COUNT skips the NULL detail IDs. A bill ID that does not exist returns
        ' no row, and that is the "not found" case below.
        strSQL += vbCrLf + "	,COUNT(SvcPreCusDetail.PreCusDetailID) As PreCusDetailNum"
        strSQL += vbCrLf + "From"
        strSQL += vbCrLf + "	SvcPreCusBill Left Join SvcPreCusDetail"
        strSQL += vbCrLf + "	On SvcPreCusBill.PreCusBillID = SvcPreCusDetail.PreCusBillID"
        strSQL += vbCrLf + "Where"
        strSQL += vbCrLf + "	SvcPreCusBill.PreCusBillID = " & lPreCusBillID
        strSQL += vbCrLf + "Group By"
        strSQL += vbCrLf + "	SvcPreCusBill.PreCusBillID"

        Dim TmpDT As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
        If TmpDT Is Nothing Then
            Me._ErrorMessage = "执行验证异常,停止执行。请重试"
            Return False
        End If

        If TmpDT.Rows.Count = 0 Then
            Me._ErrorMessage = "未找到预录单。"
            Return False
        End If

        ' A count above zero blocks the copy, so copied lines are never mixed with existing ones.
        If Me.G_objService.SB_MyVal(TmpDT.Rows(0)("PreCusDetailNum")) > 0 Then
            Me._ErrorMessage = "预录单下已存在明细,操作不被允许。"
            Return False
        End If

        Return True
    End Function

    Private Function CopyDetailFromJOB_Assign(lHBillID As Integer, lPreCusBillID As Integer) As Boolean

        ' The ID check is repeated so this step rejects bad keys even when called on its own.
        If lHBillID < 1 Or lPreCusBillID < 1 Then
            Me._ErrorMessage = "未正确指定ID参数"
            Return False
        End If

        '从JBO提取明细ID
        Dim strSQL As String = ""
        ' Item IDs are reached through inner joins from SvcHBill to OMSLSOrder to OMSLSOrderItem.
        ' A JOB bill with no linked order, or an order with no items, yields zero rows and the "no
        ' details" message.
        strSQL += vbCrLf + "select"
        strSQL += vbCrLf + "	OMSLSOrderItem.OMSLSOrderItemID"
        strSQL += vbCrLf + "from"
        strSQL += vbCrLf + "	SvcHBill inner join OMSLSOrder "
        strSQL += vbCrLf + "	on SvcHBill.OMSLSOrderID = OMSLSOrder.OMSLSOrderID"
        strSQL += vbCrLf + "	inner join OMSLSOrderItem"
        strSQL += vbCrLf + "	on OMSLSOrder.OMSLSOrderID = OMSLSOrderItem.OMSLSOrderID"
        strSQL += vbCrLf + "where"
        strSQL += vbCrLf + "	SvcHBill.HBillID = " & lHBillID

        Dim TmpDT As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
        If TmpDT Is Nothing Then
            Me._ErrorMessage = "未读到JOB单明细"
            Return False
        End If

        If TmpDT.Rows.Count = 0 Then
            Me._ErrorMessage = "JOB单下没有明细"
            Return False
        End If

        ' One item object and one detail object are reused for every row. ClearData at the top of
        ' each pass keeps values from the previous row from carrying into the next insert.
        Dim TmpOJI As New OMSLSOrderItem
        TmpOJI.SetService(Me.G_objService)

        Dim TmpSPCD As New SvcPreCusDetail
        TmpSPCD.SetService(Me.G_objService)

        Dim TmpSQL As String = ""
        For Each TmpDR As DataRow In TmpDT.Rows
            TmpOJI.ClearData()
            TmpSPCD.ClearData()

            ' A failed load stops the whole copy before the insert batch is built or sent, so
            ' nothing is written.
            If TmpOJI.LoadFromDB(Me.G_objService.SB_MyVal(TmpDR("OMSLSOrderItemID"))) = False Then
                Me._ErrorMessage = "读取JOB单明细时发生错误," & TmpOJI.ErrorMessage
                Return False
            End If

            TmpSPCD.PreCusBillID = lPreCusBillID
            TmpSPCD.OMSLSOrderItemID = TmpOJI.OMSLSOrderItemID
            ' Flag 1 marks the source as an order item. The customs-bill copy writes 2 and stores
            ' a CusDetailID in this same OMSLSOrderItemID column, so the flag tells which table
            ' the ID belongs to.
            TmpSPCD.OMSLSOrderItemFlag = 1
            TmpSPCD.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            TmpSPCD.MakingDate = Now
            TmpSPCD.MaterialNo = TmpOJI.MatnrNo
            TmpSPCD.MaterialCode = TmpOJI.CargoNo
            TmpSPCD.MaterialNameC = TmpOJI.CargoName
            TmpSPCD.MaterialNameE = TmpOJI.CargoNameE
            TmpSPCD.OrderQty = TmpOJI.OrderQty
            TmpSPCD.OrderGrossWT = TmpOJI.OrderWT
            TmpSPCD.OrderNetWT = TmpOJI.OrderNetWT
            TmpSPCD.OrderVol = TmpOJI.OrderVol
            ' The actual quantity, gross weight and volume take the item's Out values. The Order
            ' fields above take its ordered values.
            TmpSPCD.Qty = TmpOJI.OutQty
            TmpSPCD.GrossWT = TmpOJI.OutWT
            TmpSPCD.Vol = TmpOJI.OutVol
            TmpSPCD.PackageNo = TmpOJI.PackageNo
            TmpSPCD.UnitPrice = TmpOJI.UnitPrice
            TmpSPCD.UnitType = TmpOJI.UnitType
            TmpSPCD.Amount = TmpOJI.Amount
            TmpSPCD.TotalAmount = TmpOJI.TolAmount
            TmpSPCD.CurrencyType = TmpOJI.CurrencyType
            TmpSPCD.CountryOfOrigin = TmpOJI.OrgCountryNo
            TmpSPCD.InvoiceCode = TmpOJI.InvoCode
            TmpSPCD.AttDocument = TmpOJI.ShipmentNumber
            TmpSPCD.FactoryPickUp = TmpOJI.DeliveryNumber
            TmpSPCD.Note = TmpOJI.GRemarks

            ' Each row's insert statement is appended on its own line, and nothing reaches the
            ' database until the combined batch below runs.
            TmpSQL += vbCrLf + TmpSPCD.GetInsertSQL

        Next

        strSQL = ""
        ' XACT_ABORT together with Try/Catch makes the copy all-or-nothing. For example, if five
        ' lines are copied and the fourth insert fails, control moves to Catch, all five inserts
        ' are rolled back, and SucFlag 0 is returned with the error text.
        strSQL += vbCrLf + ";SET XACT_ABORT On"
        strSQL += vbCrLf + ";Begin Try"
        strSQL += vbCrLf + "	;Begin Transaction"
        strSQL += vbCrLf + "	"
        strSQL += vbCrLf + "	" & TmpSQL
        strSQL += vbCrLf + "	"
        strSQL += vbCrLf + "	;Commit Transaction"
        strSQL += vbCrLf + "	"
        strSQL += vbCrLf + "	Select 1 As SucFlag,'' As Msg"
        strSQL += vbCrLf + "End Try"
        strSQL += vbCrLf + "Begin Catch"
        strSQL += vbCrLf + "	;Rollback Transaction"
        strSQL += vbCrLf + "	Select 0 As SucFlag,ERROR_MESSAGE() As Msg"
        strSQL += vbCrLf + "End Catch"

        TmpDT = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
        If TmpDT Is Nothing Then
            Me._ErrorMessage = "超时,请重试"
            Return False
        End If

        ' SucFlag 0 means the Catch ran, and the trimmed SQL error text becomes the error message.
        If Me.G_objService.SB_MyVal(TmpDT.Rows(0)("SucFlag")) = 0 Then
            Me._ErrorMessage = Me.G_objService.SB_MyTrim(TmpDT.Rows(0)("Msg"))
            Return False
        End If

        Return True
    End Function
#End Region

#Region "报关单复制明细"
    ''' <summary>
    ''' 从报关单复制明细
    ''' </summary>
    ''' <param name="lCusBillID">>报关单ID</param>
    ''' <param name="lPreCusBillID">>预录单ID</param>
    ''' <returns></returns>
    Public Function CopyDetailFromCus(lCusBillID As Integer, lPreCusBillID As Integer) As Boolean

        ' This mirrors CopyDetailFromJOB: verify the target first, then read and insert the
        ' customs-bill lines.
        If lCusBillID < 1 Or lPreCusBillID < 1 Then
            Me._ErrorMessage = "未正确指定ID参数"
            Return False
        End If

        If Me.CopyDetailFromCus_Verify(lPreCusBillID) = False Then
            Return False
        End If

        If Me.CopyDetailFromCus_Assign(lCusBillID, lPreCusBillID) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' This uses the same test as CopyDetailFromJOB_Verify: the bill must exist and have a detail
    ''' count of zero.
    ''' </summary>
    Private Function CopyDetailFromCus_Verify(lPreCusBillID As Integer) As Boolean

        If lPreCusBillID < 1 Then
            Me._ErrorMessage = "未正确指定ID参数"
            Return False
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + "	SvcPreCusBill.PreCusBillID"
        strSQL += vbCrLf + "	,COUNT(SvcPreCusDetail.PreCusDetailID) As PreCusDetailNum"
        strSQL += vbCrLf + "From"
        strSQL += vbCrLf + "	SvcPreCusBill Left Join SvcPreCusDetail"
        strSQL += vbCrLf + "	On SvcPreCusBill.PreCusBillID = SvcPreCusDetail.PreCusBillID"
        strSQL += vbCrLf + "Where"
        strSQL += vbCrLf + "	SvcPreCusBill.PreCusBillID = " & lPreCusBillID
        strSQL += vbCrLf + "Group By"
        strSQL += vbCrLf + "	SvcPreCusBill.PreCusBillID"

        Dim TmpDT As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
        If TmpDT Is Nothing Then
            Me._ErrorMessage = "执行验证异常,停止执行。请重试"
            Return False
        End If

        If TmpDT.Rows.Count = 0 Then
            Me._ErrorMessage = "未找到预录单。"
            Return False
        End If

        If Me.G_objService.SB_MyVal(TmpDT.Rows(0)("PreCusDetailNum")) > 0 Then
            Me._ErrorMessage = "预录单下已存在明细,操作不被允许。"
            Return False
        End If

        Return True
    End Function

    Private Function CopyDetailFromCus_Assign(lCusBillID As Integer, lPreCusBillID As Integer) As Boolean

        If lCusBillID < 1 Or lPreCusBillID < 1 Then
            Me._ErrorMessage = "未正确指定ID参数"
            Return False
        End If

        '从报关单提取明细ID
        Dim strSQL As String = ""
        ' The source lines are the SvcCusDetail rows of the given customs bill. No rows gives the
        ' "no details" failure.
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + "	SvcCusDetail.CusDetailID"
        strSQL += vbCrLf + "From"
        strSQL += vbCrLf + "	SvcCusDetail"
        strSQL += vbCrLf + "Where"
        strSQL += vbCrLf + "	SvcCusDetail.CusBillID = " & lCusBillID

        Dim TmpDT As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
        If TmpDT Is Nothing Then
            Me._ErrorMessage = "未读到报关单明细"
            Return False
        End If

        If TmpDT.Rows.Count = 0 Then
            Me._ErrorMessage = "报关单单下没有明细"
            Return False
        End If

        ' These objects are reused across rows and cleared at the start of each pass, as in the
        ' JOB copy.
        Dim TmpOut As New SvcCusDetail
        TmpOut.SetService(Me.G_objService)

        Dim TmpSPCD As New SvcPreCusDetail
        TmpSPCD.SetService(Me.G_objService)

        Dim TmpSQL As String = ""
        For Each TmpDR As DataRow In TmpDT.Rows
            TmpOut.ClearData()
            TmpSPCD.ClearData()

            If TmpOut.LoadFromDB(Me.G_objService.SB_MyVal(TmpDR("CusDetailID"))) = False Then
                Me._ErrorMessage = "读取JOB单明细时发生错误," & TmpOut.ErrorMessage
                Return False
            End If

            TmpSPCD.PreCusBillID = lPreCusBillID
            ' The customs detail ID is stored in OMSLSOrderItemID, and flag 2 marks it as a
            ' customs-bill line rather than an order item.
            TmpSPCD.OMSLSOrderItemID = TmpOut.CusDetailID
            TmpSPCD.OMSLSOrderItemFlag = 2
            TmpSPCD.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            TmpSPCD.MakingDate = Now
            ' Unlike the JOB copy, AttDocument and FactoryPickUp are not assigned, so they keep
            ' whatever ClearData left.
            TmpSPCD.MaterialNo = TmpOut.MatnrNo
            TmpSPCD.MaterialCode = TmpOut.CargoNo
            TmpSPCD.MaterialNameC = TmpOut.CargoName
            TmpSPCD.MaterialNameE = TmpOut.CargoNameE
            TmpSPCD.OrderQty = TmpOut.OrderQty
            TmpSPCD.OrderGrossWT = TmpOut.OrderWT
            TmpSPCD.OrderNetWT = TmpOut.OrderNetWT
            TmpSPCD.OrderVol = TmpOut.OrderVol
            TmpSPCD.Qty = TmpOut.OutQty
            TmpSPCD.GrossWT = TmpOut.OutWT
            TmpSPCD.Vol = TmpOut.OutVol
            TmpSPCD.PackageNo = TmpOut.PackageNo
            TmpSPCD.UnitPrice = TmpOut.UnitPrice
            TmpSPCD.UnitType = TmpOut.UnitType
            TmpSPCD.Amount = TmpOut.Amount
            TmpSPCD.TotalAmount = TmpOut.TolAmount
            TmpSPCD.CurrencyType = TmpOut.CurrencyType
            TmpSPCD.CountryOfOrigin = TmpOut.OrgCountryNo
            TmpSPCD.InvoiceCode = TmpOut.InvoCode
            TmpSPCD.Note = TmpOut.GRemarks

            TmpSQL += vbCrLf + TmpSPCD.GetInsertSQL

        Next

        ' This is the same all-or-nothing wrapper as the JOB copy, returning SucFlag 1 on commit
        ' or 0 with ERROR_MESSAGE() after rollback.
        strSQL = ""
        strSQL += vbCrLf + ";SET XACT_ABORT On"
        strSQL += vbCrLf + ";Begin Try"
        strSQL += vbCrLf + "	;Begin Transaction"
        strSQL += vbCrLf + "	"
        strSQL += vbCrLf + "	" & TmpSQL
        strSQL += vbCrLf + "	"
        strSQL += vbCrLf + "	;Commit Transaction"
        strSQL += vbCrLf + "	"
        strSQL += vbCrLf + "	Select 1 As SucFlag,'' As Msg"
        strSQL += vbCrLf + "End Try"
        strSQL += vbCrLf + "Begin Catch"
        strSQL += vbCrLf + "	;Rollback Transaction"
        strSQL += vbCrLf + "	Select 0 As SucFlag,ERROR_MESSAGE() As Msg"
        strSQL += vbCrLf + "End Catch"

        TmpDT = Me.G_objService.DB_ExecSelectSQLTable(strSQL)
        If TmpDT Is Nothing Then
            Me._ErrorMessage = "超时,请重试"
            Return False
        End If

        ' A zero SucFlag returns the trimmed SQL error text to the caller through ErrorMessage.
        If Me.G_objService.SB_MyVal(TmpDT.Rows(0)("SucFlag")) = 0 Then
            Me._ErrorMessage = Me.G_objService.SB_MyTrim(TmpDT.Rows(0)("Msg"))
            Return False
        End If

        Return True
    End Function
#End Region
End Class
