' Maps one row of the SvcHBill table onto a business object. Private fields mirror the columns,
' and the property setters record edits in lObjStatus. LoadFromDB, SaveToDB and Delete move that
' row to and from the database through G_objService, which SetService must first point at a
' connected service. The status decides what SaveToDB does: HASSAVEDNULL (after New, ClearData or
' a copy) inserts a row and then creates the shared child records and the operation record, and
' HASCHANGED rewrites every column. Deleting refuses bills that have fees, then removes unshared
' child rows and unlinks other tables in one batch. Stock-detail linking, sub-quantity totals and
' the bulk flag changes in OverHBL work on IDs with their own SQL and never change this object's
' fields.
Option Strict Off
Option Explicit On

Imports ADODB

'==========================================================================
'  委托单管理类(分单信息)
'    数据表：SvcHBill
'==========================================================================
'
Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

    ' 当前对象的状态
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '   错误信息 */
    Private strErrorMsg As String
    '   主键ID,自动生成 */
    Private lHBillID As Integer
    '   主表ID */
    Private lOrderBillID As Integer
    '   货物名目ID */
    Private lOrderCargoNameID As Integer
    '   海关内容ID */
    Private lOrderCustomID As Integer
    '   利润ID */
    Private lOrderProfitID As Integer
    '   客户ID */
    Private lOrderCustomerID As Integer
    '   数量ID */
    Private lOrderQuantityID As Integer
    '   单元数量ID */
    Private lOrderSubQtyID As Integer
    '   空运内容ID */
    Private lOrderAirID As Integer
    '   托运内容ID */
    Private lOrderShipperID As Integer
    '   港口内容ID */
    Private lOrderPortID As Integer
    '   杂项报关单信息ID */
    Private lTruckBillID As Integer
    '   危险品内容ID */
    Private lOrderDangerID As Integer
    '   先于ID */
    Private lOrderStockID As Integer
    '   卸载船名ID */
    Private lOrderDisVslvoyageID As Integer
    '   分单性质,1：正常,2：请款单,3：套单,4：客户通知单 */
    Private lHBLType As Integer
    '   主单号 */
    Private strMasterCode As String
    '   提单号 */
    Private strMBLCode As String
    '   分单号 */
    Private strBLCode As String
    '   客户参考号 */
    Private strReferenceCode As String
    '   分单条形码 */
    Private strHBarCode As String
    '   分单单证类型,1:Original,2:Copy */
    Private lHBillPayType As Integer
    '   实航方式 */
    Private lHTransModeType As Integer
    '   分单付款方式代号 */
    Private lHMstPayModeType As Integer
    '   分单付款方式名称(房租方式(到付,预付)) */
    Private lHSubPayModeType As Integer
    '   制作日期 */
    Private dtMakingDate As Date
    '   制作人 */
    Private strMakingPersonNo As String
    '   更新日期 */
    Private dtLatestDate As Date
    '   更新人 */
    Private strLatestPersonNo As String
    '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
    Private lStatusHBillType As Integer
    '   分单备注 */
    Private strHBLNote As String
    '   分单管理内部备注 */
    Private strHBillNote As String
    '   分单类别 */
    Private strClassNo As String
    '   分单封单(N:未封单,Y:已封单) */
    Private lHBLCloseFlag As Integer
    '   分单封单日期 */
    Private dtHBLCloseDate As Date
    '   分单封单负责人 */
    Private strHBLClosePersonNo As String
    '   分单费用结清(N:未结清,Y:已结清) */
    Private lHBLOverFlag As Integer
    '   分单费用结清日期 */
    Private dtHBLOverDate As Date
    '   分单费用结清负责人 */
    Private strHBLOverPersonNo As String
    '   分单交单标志 */
    Private lCommitFlag As Integer
    '   分单交单日期 */
    Private dtCommitDate As Date
    '   分单交单人 */
    Private strCommitPersonNo As String
    '   分单发单标志 */
    Private lGrantFlag As Integer
    '   分单发单日期 */
    Private dtGrantDate As Date
    '   分单发单人 */
    Private strGrantPersonNo As String
    '   入柜船相关ID */
    Private lOrderVslvoyageID As Integer
    '   分单内部类型 */
    Private lHBLInnerType As Integer
    '   分单管理备注 */
    Private strBLManageNote As String
    '   分单外销售单号 */
    Private strBLSalesNo As String
    '   分单目的地 */
    Private strHBLDestination As String
    '   操作ID */
    Private lOrderHBLOpID As Integer
    '   分单目的地城市 */
    Private strHBLDestNo As String
    '   分单第一式份数 */
    Private lHBLOriCount As Integer
    '   分单副本份数 */
    Private lHBLCopyCount As Integer
    '   分单付款方式名称(房租方式(到付,预付)) */
    Private strHMstPayModeName As String
    '   分单货代号 */
    Private strHBLDistributeNo As String
    '   分单交货类型 */
    Private lHBLDeliveryType As Integer
    '   分单发单登记日期 */
    Private dtIssueDate As Date
    '   开单地点代码 */
    Private strIssuePlaceNo As String
    '   开单地点名称 */
    Private strIssuePlaceName As String
    '   付款地点 */
    Private strPayAtPlace As String
    '   船名航次 */
    Private strOnBrdVslvoy As String
    '   装货港 */
    Private strOnBrdLoading As String
    '   装船日期 */
    Private dtOnBrdDate As Date
    '   LEA份数 */
    Private lLEACount As Integer
    '   SEA份数 */
    Private lSEACount As Integer
    '   证明份数 */
    Private lCertifyFlag As Integer
    '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
    Private lHOPType As Integer
    '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
    Private lHOPResult As Integer
    '   分单部门代号 */
    Private strHDepNo As String
    '   分单交单部门代号 */
    Private strHCommitDepNo As String
    '   分单货物名称 */
    Private strHBLConChar As String
    '   交货单发出日期 */
    Private dtTrcIssueDODate As Date
    '   交货单修改日期 */
    Private dtTrcChangeDODate As Date
    '   放货时间 */
    Private dtTrcReleaseDate As Date
    '   收回原件用于 */
    Private strTrcHBadNote As String
    '   接受网上托单标记 */
    Private lWebHBLFlag As Integer
    '   网上托单操作时间 */
    Private dtWebHBLDate As Date
    '   网上托单操作员 */
    Private strWebHBLPersonNo As String
    '   海关放货日期 */
    Private dtTrcCustomDate As Date
    '   第一空单号子项 */
    Private lHOut1ID As Integer
    '   第二空单号子项 */
    Private lHOut2ID As Integer
    '   第三空单号子项 */
    Private lHOut3ID As Integer

    ''' <summary>
    ''' SetDefaultNew only calls ClearData, so a new object starts as HASSAVEDNULL. Its key and
    ''' child IDs are -1, MakingDate and LatestDate are Today, and the other dates are 1900-01-01.
    ''' No service is attached here, so SetService must run before any load, save or delete.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '   设定服务器指向
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' When objSvc reports no connection, this returns False and leaves G_objService as it was.
        ' Later database calls therefore keep using whatever service was attached before, not the
        ' one just passed in.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '   对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set
            ' Unlike the data properties, this setter writes the status directly and skips
            ' ChangeObjStatus. Setting HASSAVEDNULL on a loaded object makes the next SaveToDB
            ' insert a new row: GetInsertSQL leaves out HBillID, and DB_GetInsertID then replaces
            ' lHBillID with the new key.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '  错误信息 */
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '   主键ID,自动生成 */
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not mark the object changed. The key only decides which row
            ' LoadFromDB(), CopyFromDB() and Delete() use when called without an argument, and
            ' which row GetUpdateSQL targets. Changing it on a loaded object, without reloading,
            ' points the next update at another row using this object's values.
            lHBillID = Value
        End Set
    End Property

    '   主表ID */
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' This compare-then-mark pattern repeats in every data setter below. Assigning the
            ' value already held leaves lObjStatus alone. A real change goes through
            ' ChangeObjStatus, which only moves LOADED to HASCHANGED. For OrderBillID, a value
            ' above 0 also makes PreShareAll copy the parent order's child IDs on insert, and
            ' makes ExecProcedure run on save and delete.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   货物名目ID */
    Public Property OrderCargoNameID() As Integer
        Get
            OrderCargoNameID = lOrderCargoNameID
        End Get
        Set(ByVal Value As Integer)
            ' This and the other child-record IDs through OrderDisVslvoyageID can be replaced
            ' during the first save. PreShareAll copies them from the parent SvcOrderBill row when
            ' one exists. AftPartHBill then swaps in any ID for which CreateShareObject returns a
            ' positive value. A value set here before an insert therefore survives only when
            ' neither step replaces it.
            If lOrderCargoNameID <> Value Then
                lOrderCargoNameID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   海关内容ID */
    Public Property OrderCustomID() As Integer
        Get
            OrderCustomID = lOrderCustomID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomID <> Value Then
                lOrderCustomID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   利润ID */
    Public Property OrderProfitID() As Integer
        Get
            OrderProfitID = lOrderProfitID
        End Get
        Set(ByVal Value As Integer)
            If lOrderProfitID <> Value Then
                lOrderProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   客户ID */
    Public Property OrderCustomerID() As Integer
        Get
            OrderCustomerID = lOrderCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomerID <> Value Then
                lOrderCustomerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   数量ID */
    Public Property OrderQuantityID() As Integer
        Get
            OrderQuantityID = lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   单元数量ID */
    Public Property OrderSubQtyID() As Integer
        Get
            OrderSubQtyID = lOrderSubQtyID
        End Get
        Set(ByVal Value As Integer)
            If lOrderSubQtyID <> Value Then
                lOrderSubQtyID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   空运内容ID */
    Public Property OrderAirID() As Integer
        Get
            OrderAirID = lOrderAirID
        End Get
        Set(ByVal Value As Integer)
            If lOrderAirID <> Value Then
                lOrderAirID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   托运内容ID */
    Public Property OrderShipperID() As Integer
        Get
            OrderShipperID = lOrderShipperID
        End Get
        Set(ByVal Value As Integer)
            If lOrderShipperID <> Value Then
                lOrderShipperID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   港口内容ID */
    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   杂项报关单信息ID */
    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   危险品内容ID */
    Public Property OrderDangerID() As Integer
        Get
            OrderDangerID = lOrderDangerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDangerID <> Value Then
                lOrderDangerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   先于ID */
    Public Property OrderStockID() As Integer
        Get
            OrderStockID = lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            If lOrderStockID <> Value Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   卸载船名ID */
    Public Property OrderDisVslvoyageID() As Integer
        Get
            OrderDisVslvoyageID = lOrderDisVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDisVslvoyageID <> Value Then
                lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单性质,1：正常,2：请款单,3：套单,4：客户通知单 */
    Public Property HBLType() As Integer
        Get
            HBLType = lHBLType
        End Get
        Set(ByVal Value As Integer)
            ' HBLType is one of the fields ClearData keeps when called with bCopy True; the other
            ' data fields are reset either way.
            If lHBLType <> Value Then
                lHBLType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   主单号 */
    Public Property MasterCode() As String
        Get
            MasterCode = strMasterCode
        End Get
        Set(ByVal Value As String)
            ' When this is empty and the bill has a parent order, SaveToDB's insert path fills it
            ' through SetFlowNo and GetBillFlowNo, using the parent's air/sea, import/export and
            ' whole/part types. A non-empty value set here is never replaced.
            If strMasterCode <> Value Then
                strMasterCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   提单号 */
    Public Property MBLCode() As String
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal Value As String)
            If strMBLCode <> Value Then
                strMBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单号 */
    Public Property BLCode() As String
        Get
            BLCode = strBLCode
        End Get
        Set(ByVal Value As String)
            ' OverHBL writes this object's BLCode, MBLCode, MasterCode and ReferenceCode into the
            ' account log for every bill ID it processes. They are taken from the fields, not read
            ' from each listed row, so the object should hold the matching bill when those logs
            ' matter.
            If strBLCode <> Value Then
                strBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   客户参考号 */
    Public Property ReferenceCode() As String
        Get
            ReferenceCode = strReferenceCode
        End Get
        Set(ByVal Value As String)
            If strReferenceCode <> Value Then
                strReferenceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单单证类型,1:Original,2:Copy */
    Public Property HBillPayType() As Integer
        Get
            HBillPayType = lHBillPayType
        End Get
        Set(ByVal Value As Integer)
            ' HBillPayType, HTransModeType, HMstPayModeType and HSubPayModeType are kept by
            ' ClearData(True) and zeroed by ClearData(False).
            If lHBillPayType <> Value Then
                lHBillPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   实航方式 */
    Public Property HTransModeType() As Integer
        Get
            HTransModeType = lHTransModeType
        End Get
        Set(ByVal Value As Integer)
            If lHTransModeType <> Value Then
                lHTransModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单付款方式代号 */
    Public Property HMstPayModeType() As Integer
        Get
            HMstPayModeType = lHMstPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lHMstPayModeType <> Value Then
                lHMstPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单付款方式名称(房租方式(到付,预付)) */
    Public Property HSubPayModeType() As Integer
        Get
            HSubPayModeType = lHSubPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lHSubPayModeType <> Value Then
                lHSubPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   制作日期 */
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' ClearData sets this to Today. Both the insert and the update write it in the form
            ' yyyy-MM-dd HH:mm:ss, so a date taken from Today is stored at midnight, for example
            ' 00:00:00.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   制作人 */
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   更新日期 */
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            ' Only the insert statement writes this field, together with LatestPersonNo. The
            ' update statement ignores both fields and writes the service's current time and the
            ' user from LG_GetParaStr(101) instead. The in-memory values are not refreshed by
            ' that.
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   更新人 */
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
    Public Property StatusHBillType() As Integer
        Get
            StatusHBillType = lStatusHBillType
        End Get
        Set(ByVal Value As Integer)
            ' OverHBL with type 3 changes this column directly in the database. A loaded object
            ' keeps its old value until reloaded, and a later full update from this object writes
            ' the old value back.
            If lStatusHBillType <> Value Then
                lStatusHBillType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单备注 */
    Public Property HBLNote() As String
        Get
            HBLNote = strHBLNote
        End Get
        Set(ByVal Value As String)
            If strHBLNote <> Value Then
                strHBLNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单管理内部备注 */
    Public Property HBillNote() As String
        Get
            HBillNote = strHBillNote
        End Get
        Set(ByVal Value As String)
            If strHBillNote <> Value Then
                strHBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单类别 */
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            ' An empty class number is filled from LG_GetParaStr(106) when the row is first
            ' inserted. ClearData(True) keeps the current value.
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单封单(N:未封单,Y:已封单) */
    Public Property HBLCloseFlag() As Integer
        Get
            HBLCloseFlag = lHBLCloseFlag
        End Get
        Set(ByVal Value As Integer)
            ' OverHBL type 1 sets this column to 1 in the database, with the date and the user,
            ' and only on rows still at 0. A bill closed once therefore keeps its first close date
            ' and person.
            If lHBLCloseFlag <> Value Then
                lHBLCloseFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单封单日期 */
    Public Property HBLCloseDate() As Date
        Get
            HBLCloseDate = dtHBLCloseDate
        End Get
        Set(ByVal Value As Date)
            If dtHBLCloseDate <> Value Then
                dtHBLCloseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单封单负责人 */
    Public Property HBLClosePersonNo() As String
        Get
            HBLClosePersonNo = strHBLClosePersonNo
        End Get
        Set(ByVal Value As String)
            If strHBLClosePersonNo <> Value Then
                strHBLClosePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单费用结清(N:未结清,Y:已结清) */
    Public Property HBLOverFlag() As Integer
        Get
            HBLOverFlag = lHBLOverFlag
        End Get
        Set(ByVal Value As Integer)
            ' OverHBL type 2 sets this column to 1, with date and person, only where it is still
            ' 0.
            If lHBLOverFlag <> Value Then
                lHBLOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单费用结清日期 */
    Public Property HBLOverDate() As Date
        Get
            HBLOverDate = dtHBLOverDate
        End Get
        Set(ByVal Value As Date)
            If dtHBLOverDate <> Value Then
                dtHBLOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单费用结清负责人 */
    Public Property HBLOverPersonNo() As String
        Get
            HBLOverPersonNo = strHBLOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strHBLOverPersonNo <> Value Then
                strHBLOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单交单标志 */
    Public Property CommitFlag() As Integer
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            ' OverHBL type 4 sets this column to 1, with date and person, only where it is still
            ' 0. Values set through this property reach the database only through a full insert or
            ' update.
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单交单日期 */
    Public Property CommitDate() As Date
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单交单人 */
    Public Property CommitPersonNo() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单发单标志 */
    Public Property GrantFlag() As Integer
        Get
            GrantFlag = lGrantFlag
        End Get
        Set(ByVal Value As Integer)
            ' OverHBL type 5 sets this column to 1, with date and person, only where it is still
            ' 0.
            If lGrantFlag <> Value Then
                lGrantFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单发单日期 */
    Public Property GrantDate() As Date
        Get
            GrantDate = dtGrantDate
        End Get
        Set(ByVal Value As Date)
            If dtGrantDate <> Value Then
                dtGrantDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单发单人 */
    Public Property GrantPersonNo() As String
        Get
            GrantPersonNo = strGrantPersonNo
        End Get
        Set(ByVal Value As String)
            If strGrantPersonNo <> Value Then
                strGrantPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   入柜船相关ID */
    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单内部类型 */
    Public Property HBLInnerType() As Integer
        Get
            HBLInnerType = lHBLInnerType
        End Get
        Set(ByVal Value As Integer)
            If lHBLInnerType <> Value Then
                lHBLInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单管理备注 */
    Public Property BLManageNote() As String
        Get
            BLManageNote = strBLManageNote
        End Get
        Set(ByVal Value As String)
            If strBLManageNote <> Value Then
                strBLManageNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单外销售单号 */
    Public Property BLSalesNo() As String
        Get
            BLSalesNo = strBLSalesNo
        End Get
        Set(ByVal Value As String)
            ' An empty sales number is filled from DB_GetSystemValue(6150) when the row is first
            ' inserted. ClearData resets it to empty even when bCopy is True.
            If strBLSalesNo <> Value Then
                strBLSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单目的地 */
    Public Property HBLDestination() As String
        Get
            HBLDestination = strHBLDestination
        End Get
        Set(ByVal Value As String)
            If strHBLDestination <> Value Then
                strHBLDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   操作ID */
    Public Property OrderHBLOpID() As Integer
        Get
            OrderHBLOpID = lOrderHBLOpID
        End Get
        Set(ByVal Value As Integer)
            ' At insert time, a value of 0 or less makes InsertOrderOperate create a new operation
            ' record and store its ID here. A positive value is kept, and no new record is
            ' created.
            If lOrderHBLOpID <> Value Then
                lOrderHBLOpID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单目的地城市 */
    Public Property HBLDestNo() As String
        Get
            HBLDestNo = strHBLDestNo
        End Get
        Set(ByVal Value As String)
            If strHBLDestNo <> Value Then
                strHBLDestNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单第一式份数 */
    Public Property HBLOriCount() As Integer
        Get
            HBLOriCount = lHBLOriCount
        End Get
        Set(ByVal Value As Integer)
            If lHBLOriCount <> Value Then
                lHBLOriCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单副本份数 */
    Public Property HBLCopyCount() As Integer
        Get
            HBLCopyCount = lHBLCopyCount
        End Get
        Set(ByVal Value As Integer)
            If lHBLCopyCount <> Value Then
                lHBLCopyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单付款方式名称(房租方式(到付,预付)) */
    Public Property HMstPayModeName() As String
        Get
            HMstPayModeName = strHMstPayModeName
        End Get
        Set(ByVal Value As String)
            If strHMstPayModeName <> Value Then
                strHMstPayModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单货代号 */
    Public Property HBLDistributeNo() As String
        Get
            HBLDistributeNo = strHBLDistributeNo
        End Get
        Set(ByVal Value As String)
            If strHBLDistributeNo <> Value Then
                strHBLDistributeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单交货类型 */
    Public Property HBLDeliveryType() As Integer
        Get
            HBLDeliveryType = lHBLDeliveryType
        End Get
        Set(ByVal Value As Integer)
            If lHBLDeliveryType <> Value Then
                lHBLDeliveryType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单发单登记日期 */
    Public Property IssueDate() As Date
        Get
            IssueDate = dtIssueDate
        End Get
        Set(ByVal Value As Date)
            If dtIssueDate <> Value Then
                dtIssueDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   开单地点代码 */
    Public Property IssuePlaceNo() As String
        Get
            IssuePlaceNo = strIssuePlaceNo
        End Get
        Set(ByVal Value As String)
            If strIssuePlaceNo <> Value Then
                strIssuePlaceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   开单地点名称 */
    Public Property IssuePlaceName() As String
        Get
            IssuePlaceName = strIssuePlaceName
        End Get
        Set(ByVal Value As String)
            If strIssuePlaceName <> Value Then
                strIssuePlaceName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   付款地点 */
    Public Property PayAtPlace() As String
        Get
            PayAtPlace = strPayAtPlace
        End Get
        Set(ByVal Value As String)
            If strPayAtPlace <> Value Then
                strPayAtPlace = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   船名航次 */
    Public Property OnBrdVslvoy() As String
        Get
            OnBrdVslvoy = strOnBrdVslvoy
        End Get
        Set(ByVal Value As String)
            If strOnBrdVslvoy <> Value Then
                strOnBrdVslvoy = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   装货港 */
    Public Property OnBrdLoading() As String
        Get
            OnBrdLoading = strOnBrdLoading
        End Get
        Set(ByVal Value As String)
            If strOnBrdLoading <> Value Then
                strOnBrdLoading = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   装船日期 */
    Public Property OnBrdDate() As Date
        Get
            OnBrdDate = dtOnBrdDate
        End Get
        Set(ByVal Value As Date)
            If dtOnBrdDate <> Value Then
                dtOnBrdDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   LEA份数 */
    Public Property LEACount() As Integer
        Get
            LEACount = lLEACount
        End Get
        Set(ByVal Value As Integer)
            If lLEACount <> Value Then
                lLEACount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   SEA份数 */
    Public Property SEACount() As Integer
        Get
            SEACount = lSEACount
        End Get
        Set(ByVal Value As Integer)
            If lSEACount <> Value Then
                lSEACount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   证明份数 */
    Public Property CertifyFlag() As Decimal
        Get
            CertifyFlag = lCertifyFlag
        End Get
        Set(ByVal Value As Decimal)
            If lCertifyFlag <> Value Then
                lCertifyFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单条形码 */
    Public Property HBarCode() As String
        Get
            HBarCode = strHBarCode
        End Get
        Set(ByVal Value As String)
            ' An empty bar code is filled from FL_GenerateFlowNo(500, "") when the row is first
            ' inserted. A value set by the caller is kept.
            If strHBarCode <> Value Then
                strHBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
    Public Property HOPType() As Integer
        Get
            HOPType = lHOPType
        End Get
        Set(ByVal Value As Integer)
            If lHOPType <> Value Then
                lHOPType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
    Public Property HOPResult() As Integer
        Get
            HOPResult = lHOPResult
        End Get
        Set(ByVal Value As Integer)
            If lHOPResult <> Value Then
                lHOPResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单部门代号 */
    Public Property HDepNo() As String
        Get
            HDepNo = strHDepNo
        End Get
        Set(ByVal Value As String)
            ' An empty department code is filled from LG_GetParaStr(100) in PreShareAll during the
            ' first insert. ClearData(True) keeps it.
            If strHDepNo <> Value Then
                strHDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   分单交单部门代号 */
    Public Property HCommitDepNo() As String
        Get
            HCommitDepNo = strHCommitDepNo
        End Get
        Set(ByVal Value As String)
            If strHCommitDepNo <> Value Then
                strHCommitDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '   分单货物名称 */
    Public Property HBLConChar() As String
        Get
            HBLConChar = strHBLConChar
        End Get
        Set(ByVal Value As String)
            If strHBLConChar <> Value Then
                strHBLConChar = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   交货单发出日期 */
    Public Property TrcIssueDODate() As Date
        Get
            TrcIssueDODate = dtTrcIssueDODate
        End Get
        Set(ByVal Value As Date)
            If dtTrcIssueDODate <> Value Then
                dtTrcIssueDODate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   交货单修改日期 */
    Public Property TrcChangeDODate() As Date
        Get
            TrcChangeDODate = dtTrcChangeDODate
        End Get
        Set(ByVal Value As Date)
            If dtTrcChangeDODate <> Value Then
                dtTrcChangeDODate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   放货时间 */
    Public Property TrcReleaseDate() As Date
        Get
            TrcReleaseDate = dtTrcReleaseDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcReleaseDate <> Value Then
                dtTrcReleaseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   收回原件用于 */
    Public Property TrcHBadNote() As String
        Get
            TrcHBadNote = strTrcHBadNote
        End Get
        Set(ByVal Value As String)
            If strTrcHBadNote <> Value Then
                strTrcHBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   接受网上托单标记 */
    Public Property WebHBLFlag() As Integer
        Get
            WebHBLFlag = lWebHBLFlag
        End Get
        Set(ByVal Value As Integer)
            If lWebHBLFlag <> Value Then
                lWebHBLFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   网上托单操作时间 */
    Public Property WebHBLDate() As Date
        Get
            WebHBLDate = dtWebHBLDate
        End Get
        Set(ByVal Value As Date)
            If dtWebHBLDate <> Value Then
                dtWebHBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   网上托单操作员 */
    Public Property WebHBLPersonNo() As String
        Get
            WebHBLPersonNo = strWebHBLPersonNo
        End Get
        Set(ByVal Value As String)
            If strWebHBLPersonNo <> Value Then
                strWebHBLPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   海关放货日期 */
    Public Property TrcCustomDate() As Date
        Get
            TrcCustomDate = dtTrcCustomDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcCustomDate <> Value Then
                dtTrcCustomDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   第一空单号子项 */
    Public Property HOut1ID() As Integer
        Get
            HOut1ID = lHOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lHOut1ID <> Value Then
                lHOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   第二空单号子项 */
    Public Property HOut2ID() As Integer
        Get
            HOut2ID = lHOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lHOut2ID <> Value Then
                lHOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   第三空单号子项 */
    Public Property HOut3ID() As Integer
        Get
            HOut3ID = lHOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lHOut3ID <> Value Then
                lHOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '   从数据库里装载
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, including one raised inside LoadDataFromDB's callers, jumps to L1. L1
        ' clears the object and returns False with the error text appended.
        On Error GoTo L1

        ' A negative argument falls back to the current key. A new or cleared object has -1, so
        ' LoadFromDB() on it exits at once with False, without clearing fields or touching
        ' strErrorMsg.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then
            Exit Function
        End If

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB assigns the private fields directly, bypassing the setters, so
            ' loading does not trigger ChangeObjStatus. lHBillID is set only after a row was
            ' actually found.
            If LoadDataFromDB(lKey) Then
                lHBillID = lKey
                LoadFromDB = True
            Else
                ' A missing row ends up at L1 as well. ClearData then resets every field and the
                ' status to HASSAVEDNULL, so a failed load leaves a blank new object, not the data
                ' that was there before the call.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success. From LOADED, the first real setter change turns the object
        ' HASCHANGED, and SaveToDB then writes an update.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_LOADED
        Exit Function
L1:
        ClearData()
        ' The error text is appended, not replaced, so messages from several failed calls
        ' accumulate. In this class only DeleteHBill resets strErrorMsg.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '   复制
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Like LoadFromDB, this falls back to the current key. With no usable key it returns False
        ' and leaves the fields as they are.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lHBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_LOADED Then
            '  已经读入的对象复制过来，这时内容没有改变过
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASSAVEDNULL
            ' The same record is already loaded and unchanged, so its fields serve as the copy
            ' without a read. lHBillID is -1 as below, and the HASSAVEDNULL status makes the
            ' next SaveToDB insert a row and set the new key.
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' A different key is read through LoadFromDB; then the key is dropped and the status
            ' set so the loaded fields become an unsaved copy. The child IDs still name the source
            ' bill's child rows unless PreShareAll or AftPartHBill reassign them when the copy is
            ' inserted.
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASSAVEDNULL
            CopyFromDB = True
        Else
            ' On a failed load, LoadFromDB has already cleared the fields and set HASSAVEDNULL, so
            ' the object is blank rather than a copy.
            CopyFromDB = False
        End If
    End Function

    '   把数据存到数据库里
    Public Function SaveToDB(Optional ByVal lOrderBillIDsBitCount As Integer = -1) As Boolean
        Dim bSave As Boolean
        Dim lTemp As CalvoBex.SysConst.SvcHBillShareBitConstants
        ' lObjStatus changes only on the success paths. After an error the object keeps its
        ' previous status, so retrying a HASSAVEDNULL object runs the whole insert path again,
        ' starting with PreShareAll.
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASSAVEDNULL
                    '  第一步：当作是新对象，处理其和其它分单的关系
                    lTemp = PreShareAll()
                    ' PreShareAll has just copied the parent's child IDs, generated a master code
                    ' if needed and chosen the share bits. The three defaults here fill only empty
                    ' strings, so a sales number, bar code or class supplied by the caller is
                    ' kept.
                    If strBLSalesNo.Length = 0 Then
                        strBLSalesNo = G_objService.DB_GetSystemValue(6150)
                    End If
                    If strHBarCode.Length = 0 Then
                        strHBarCode = G_objService.FL_GenerateFlowNo(500, "")
                    End If

                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    '  第二步：插入记录
                    Dim strSQL As String
                    ' The insert is built after the defaults so that they are part of the new row.
                    ' HBillID is not among its columns; DB_GetInsertID returns the generated key,
                    ' and a result of 0 or less is handled as a failed insert.
                    strSQL = GetInsertSQL()
                    lHBillID = G_objService.DB_GetInsertID(strSQL, False)

                    '  第三步：更新操作记录，包括费用，日志等
                    If lHBillID > 0 Then
                        ' AftPartHBill creates the child records tied to this bill's key, which is
                        ' why it can run only after the insert succeeded. It receives the share
                        ' bits that PreShareAll chose.
                        If Not bSave Then
                            '  没有保存子表的记录才创建插入
                            AftPartHBill(lTemp)
                        End If

                        ' InsertOrderOperate also needs the new key. The child IDs and
                        ' lOrderHBLOpID assigned by these calls change only the fields: the
                        ' inserted row holds the values from before them. Because they are
                        ' assigned directly, the status below still becomes LOADED, not
                        ' HASCHANGED.
                        InsertOrderOperate(lHBillID)
                        '  第六步：把操作写入日志
                        If lOrderBillID > 0 Then
                            ' The stored procedure with code 36 and second argument 0 runs only
                            ' for bills that belong to a parent order. DeleteHBill calls the same
                            ' code with 1.
                            Call ExecProcedure(G_objService, 36, 0, lHBillID, 0, "", "")
                        End If
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASCHANGED
                    '  更新状态
                    Call AutoFix(0)
                    Dim strSQL As String
                    ' Every column is rewritten from the fields. A change made in the database
                    ' since loading, such as the flags set by OverHBL, is overwritten with this
                    ' object's values.
                    strSQL = GetUpdateSQL()
                    ' When the update fails, control goes to L1 and the status stays HASCHANGED,
                    ' so calling SaveToDB again retries the same update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_LOADED
                    ' An unedited loaded object is updated only when AutoFix reports a fix.
                    ' SaveToDB returns True here whether or not a statement ran.
                    If AutoFix(0) Then
                        Dim strSQL As String
                        strSQL = GetUpdateSQL()
                        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                            SaveToDB = True
                        Else
                            strErrorMsg = "更新数据错误!"
                            GoTo L1
                        End If
                    End If

                    SaveToDB = True

                ' NONE and any other status land here and are refused, with the message kept in
                ' strErrorMsg.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '   删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' Same key fallback as LoadFromDB; when both the argument and lHBillID are negative, the
        ' call ends with a message and no database work.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' DeleteHBill loads the row into this object first. GetLogString therefore logs the
            ' deleted bill's own IDs and codes, and lOrderBillID from that row is passed as the
            ' log's order ID.
            Delete = DeleteHBill(lKey)
            If Delete Then
                Call G_objService.LG_WriteToLog(GetLogString(), lOrderBillID)
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached whether DeleteHBill returned True or False, so the object is blank afterwards in
        ' both cases. Only an error raised during the work jumps to L1 instead and leaves the
        ' loaded fields in place.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '   装载数据库
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim Rs As Recordset
        On Error GoTo L0

        ' The key is concatenated into the SELECT as a number. When no row matches, the function
        ' returns False with the fields untouched, and LoadFromDB then clears them.
        Rs = G_objService.DB_ExecSelectSQL("Select * From SvcHBill Where HBillID = " + CStr(lKey), False)
        If Rs.EOF Then
            LoadDataFromDB = False
            Rs.Close()
            Exit Function
        End If

        ' The result is set to True before the reads so the normal path returns True. An error
        ' while reading a column jumps to L0, which sets it back to False. Fields assigned up to
        ' that point stay changed until LoadFromDB clears them.
        LoadDataFromDB = True

        '   主单ID */
        lOrderBillID = G_objService.SB_MyVal(Rs.Fields("OrderBillID").Value)
        '   货物名目ID */
        lOrderCargoNameID = G_objService.SB_MyVal(Rs.Fields("OrderCargoNameID").Value)
        '   海关内容ID */
        lOrderCustomID = G_objService.SB_MyVal(Rs.Fields("OrderCustomID").Value)
        '   利润ID */
        lOrderProfitID = G_objService.SB_MyVal(Rs.Fields("OrderProfitID").Value)
        '   客户ID */
        lOrderCustomerID = G_objService.SB_MyVal(Rs.Fields("OrderCustomerID").Value)
        '   数量ID */
        lOrderQuantityID = G_objService.SB_MyVal(Rs.Fields("OrderQuantityID").Value)
        '   单元数量ID */
        lOrderSubQtyID = G_objService.SB_MyVal(Rs.Fields("OrderSubQtyID").Value)
        '   空运内容ID */
        lOrderAirID = G_objService.SB_MyVal(Rs.Fields("OrderAirID").Value)
        '   托运内容ID */
        lOrderShipperID = G_objService.SB_MyVal(Rs.Fields("OrderShipperID").Value)
        '   港口内容ID */
        lOrderPortID = G_objService.SB_MyVal(Rs.Fields("OrderPortID").Value)
        '   杂项报关单信息ID */
        lTruckBillID = G_objService.SB_MyVal(Rs.Fields("TruckBillID").Value)
        '   危险品内容ID */
        lOrderDangerID = G_objService.SB_MyVal(Rs.Fields("OrderDangerID").Value)
        '   先于ID */
        lOrderStockID = G_objService.SB_MyVal(Rs.Fields("OrderStockID").Value)
        '   卸载船名ID */
        lOrderDisVslvoyageID = G_objService.SB_MyVal(Rs.Fields("OrderDisVslvoyageID").Value)
        '   分单性质,1：正常,2：请款单,3：套单,4：客户通知单 */
        lHBLType = G_objService.SB_MyVal(Rs.Fields("HBLType").Value)
        '   主单号 */
        strMasterCode = G_objService.SB_MyTrim(Rs.Fields("MasterCode").Value)
        '   提单号 */
        strMBLCode = G_objService.SB_MyTrim(Rs.Fields("MBLCode").Value)
        '   分单号 */
        strBLCode = G_objService.SB_MyTrim(Rs.Fields("BLCode").Value)
        '   客户参考号 */
        strReferenceCode = G_objService.SB_MyTrim(Rs.Fields("ReferenceCode").Value)
        '   分单条形码 */
        strHBarCode = G_objService.SB_MyTrim(Rs.Fields("HBarCode").Value)
        '   分单单证类型,1:Original,2:Copy */
        lHBillPayType = G_objService.SB_MyVal(Rs.Fields("HBillPayType").Value)
        '   实航方式 */
        lHTransModeType = G_objService.SB_MyVal(Rs.Fields("HTransModeType").Value)
        '   分单付款方式代号 */
        lHMstPayModeType = G_objService.SB_MyVal(Rs.Fields("HMstPayModeType").Value)
        '   分单付款方式名称(房租方式(到付,预付)) */
        lHSubPayModeType = G_objService.SB_MyVal(Rs.Fields("HSubPayModeType").Value)
        '   制作日期 */
        dtMakingDate = G_objService.DB_MyDate(Rs.Fields("MakingDate").Value)
        '   制作人 */
        strMakingPersonNo = G_objService.SB_MyTrim(Rs.Fields("MakingPersonNo").Value)
        '   更新日期 */
        dtLatestDate = G_objService.DB_MyDate(Rs.Fields("LatestDate").Value)
        '   更新人 */
        strLatestPersonNo = G_objService.SB_MyTrim(Rs.Fields("LatestPersonNo").Value)
        '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
        lStatusHBillType = G_objService.SB_MyVal(Rs.Fields("StatusHBillType").Value)
        '   分单备注 */
        strHBLNote = G_objService.SB_MyTrim(Rs.Fields("HBLNote").Value)
        '   分单管理内部备注 */
        strHBillNote = G_objService.SB_MyTrim(Rs.Fields("HBillNote").Value)
        '   分单类别 */
        strClassNo = G_objService.SB_MyTrim(Rs.Fields("ClassNo").Value)
        '   分单封单(N:未封单,Y:已封单) */
        lHBLCloseFlag = G_objService.SB_MyVal(Rs.Fields("HBLCloseFlag").Value)
        '   分单封单日期 */
        dtHBLCloseDate = G_objService.DB_MyDate(Rs.Fields("HBLCloseDate").Value)
        '   分单封单负责人 */
        strHBLClosePersonNo = G_objService.SB_MyTrim(Rs.Fields("HBLClosePersonNo").Value)
        '   分单费用结清(N:未结清,Y:已结清) */
        lHBLOverFlag = G_objService.SB_MyVal(Rs.Fields("HBLOverFlag").Value)
        '   分单费用结清日期 */
        dtHBLOverDate = G_objService.DB_MyDate(Rs.Fields("HBLOverDate").Value)
        '   分单费用结清负责人 */
        strHBLOverPersonNo = G_objService.SB_MyTrim(Rs.Fields("HBLOverPersonNo").Value)
        '   分单交单标志 */
        lCommitFlag = G_objService.SB_MyVal(Rs.Fields("CommitFlag").Value)
        '   分单交单日期 */
        dtCommitDate = G_objService.DB_MyDate(Rs.Fields("CommitDate").Value)
        '   分单交单人 */
        strCommitPersonNo = G_objService.SB_MyTrim(Rs.Fields("CommitPersonNo").Value)
        '   分单发单标志 */
        lGrantFlag = G_objService.SB_MyVal(Rs.Fields("GrantFlag").Value)
        '   分单发单日期 */
        dtGrantDate = G_objService.DB_MyDate(Rs.Fields("GrantDate").Value)
        '   分单发单人 */
        strGrantPersonNo = G_objService.SB_MyTrim(Rs.Fields("GrantPersonNo").Value)
        '   入柜船相关ID */
        lOrderVslvoyageID = G_objService.SB_MyVal(Rs.Fields("OrderVslvoyageID").Value)
        '   分单内部类型 */
        lHBLInnerType = G_objService.SB_MyVal(Rs.Fields("HBLInnerType").Value)
        '   分单管理备注 */
        strBLManageNote = G_objService.SB_MyTrim(Rs.Fields("BLManageNote").Value)
        '   分单外销售单号 */
        strBLSalesNo = G_objService.SB_MyTrim(Rs.Fields("BLSalesNo").Value)
        '   分单目的地 */
        strHBLDestination = G_objService.SB_MyTrim(Rs.Fields("HBLDestination").Value)
        '   操作ID */
        lOrderHBLOpID = G_objService.SB_MyVal(Rs.Fields("OrderHBLOpID").Value)
        '   分单目的地城市 */
        strHBLDestNo = G_objService.SB_MyTrim(Rs.Fields("HBLDestNo").Value)
        '   分单交货类型 */
        lHBLDeliveryType = G_objService.SB_MyVal(Rs.Fields("HBLDeliveryType").Value)
        '   分单发单登记日期 */
        dtIssueDate = G_objService.DB_MyDate(Rs.Fields("IssueDate").Value)
        '   开单地点代码 */
        strIssuePlaceNo = G_objService.SB_MyTrim(Rs.Fields("IssuePlaceNo").Value)
        '   开单地点名称 */
        strIssuePlaceName = G_objService.SB_MyTrim(Rs.Fields("IssuePlaceName").Value)
        '   付款地点 */
        strPayAtPlace = G_objService.SB_MyTrim(Rs.Fields("PayAtPlace").Value)
        '   船名航次 */
        strOnBrdVslvoy = G_objService.SB_MyTrim(Rs.Fields("OnBrdVslvoy").Value)
        '   装货港 */
        strOnBrdLoading = G_objService.SB_MyTrim(Rs.Fields("OnBrdLoading").Value)
        '   装船日期 */
        dtOnBrdDate = G_objService.DB_MyDate(Rs.Fields("OnBrdDate").Value)
        '   LEA份数 */
        lLEACount = G_objService.SB_MyVal(Rs.Fields("LEACount").Value)
        '   SEA份数 */
        lSEACount = G_objService.SB_MyVal(Rs.Fields("SEACount").Value)
        '   证明份数 */
        lCertifyFlag = G_objService.SB_MyVal(Rs.Fields("CertifyFlag").Value)
        '   分单第一式份数 */
        lHBLOriCount = G_objService.SB_MyVal(Rs.Fields("HBLOriCount").Value)
        '   分单副本份数 */
        lHBLCopyCount = G_objService.SB_MyVal(Rs.Fields("HBLCopyCount").Value)
        '   分单付款方式名称(房租方式(到付,预付)) */
        strHMstPayModeName = G_objService.SB_MyTrim(Rs.Fields("HMstPayModeName").Value)
        '   分单货代号 */
        strHBLDistributeNo = G_objService.SB_MyTrim(Rs.Fields("HBLDistributeNo").Value)
        '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
        lHOPType = G_objService.SB_MyVal(Rs.Fields("HOPType").Value)
        '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
        lHOPResult = G_objService.SB_MyVal(Rs.Fields("HOPResult").Value)
        '   分单部门代号 */
        strHDepNo = G_objService.SB_MyTrim(Rs.Fields("HDepNo").Value)
        '   分单交单部门代号 */
        strHCommitDepNo = G_objService.SB_MyTrim(Rs.Fields("HCommitDepNo").Value)
        '   分单货物名称 */
        strHBLConChar = G_objService.SB_MyTrim(Rs.Fields("HBLConChar").Value)
        '   交货单发出日期 */
        dtTrcIssueDODate = G_objService.DB_MyDate(Rs.Fields("TrcIssueDODate").Value)
        '   交货单修改日期 */
        dtTrcChangeDODate = G_objService.DB_MyDate(Rs.Fields("TrcChangeDODate").Value)
        '   放货时间 */
        dtTrcReleaseDate = G_objService.DB_MyDate(Rs.Fields("TrcReleaseDate").Value)
        '   收回原件用于 */
        strTrcHBadNote = G_objService.SB_MyTrim(Rs.Fields("TrcHBadNote").Value)
        '   接受网上托单标记 */
        lWebHBLFlag = G_objService.SB_MyVal(Rs.Fields("WebHBLFlag").Value)
        '   网上托单操作时间 */
        dtWebHBLDate = G_objService.DB_MyDate(Rs.Fields("WebHBLDate").Value)
        '   网上托单操作员 */
        strWebHBLPersonNo = G_objService.SB_MyTrim(Rs.Fields("WebHBLPersonNo").Value)
        '   海关放货日期 */
        dtTrcCustomDate = G_objService.DB_MyDate(Rs.Fields("TrcCustomDate").Value)
        '   第一空单号子项 */
        lHOut1ID = G_objService.SB_MyVal(Rs.Fields("HOut1ID").Value)
        '   第二空单号子项 */
        lHOut2ID = G_objService.SB_MyVal(Rs.Fields("HOut2ID").Value)
        '   第三空单号子项 */
        lHOut3ID = G_objService.SB_MyVal(Rs.Fields("HOut3ID").Value)
        Rs.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' Rs is closed only when it exists and is still open, because the error may have come from
        ' DB_ExecSelectSQL itself, before any recordset was assigned.
        If Not Rs Is Nothing AndAlso Rs.State <> ADODB.ObjectStateEnum.adStateClosed Then Rs.Close()
    End Function

    '   取得修改的SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Builds a single statement that sets every column except HBillID. Numbers are appended as
        ' text, strings go through SB_FormatSQLString inside single quotes, and dates are
        ' formatted yyyy-MM-dd HH:mm:ss. A column added to the class has to be added here and in
        ' GetInsertSQL, LoadDataFromDB and ClearData.
        strSQL = "Update SvcHBill Set "

        '   主单ID */
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        '   货物名目ID */
        strSQL = strSQL & "OrderCargoNameID=" & lOrderCargoNameID & ","
        '   海关内容ID */
        strSQL = strSQL & "OrderCustomID=" & lOrderCustomID & ","
        '   利润ID */
        strSQL = strSQL & "OrderProfitID=" & lOrderProfitID & ","
        '   客户ID */
        strSQL = strSQL & "OrderCustomerID=" & lOrderCustomerID & ","
        '   数量ID */
        strSQL = strSQL & "OrderQuantityID=" & lOrderQuantityID & ","
        '   单元数量ID */
        strSQL = strSQL & "OrderSubQtyID=" & lOrderSubQtyID & ","
        '   空运内容ID */
        strSQL = strSQL & "OrderAirID=" & lOrderAirID & ","
        '   托运内容ID */
        strSQL = strSQL & "OrderShipperID=" & lOrderShipperID & ","
        '   港口内容ID */
        strSQL = strSQL & "OrderPortID=" & lOrderPortID & ","
        '   杂项报关单信息ID */
        strSQL = strSQL & "TruckBillID=" & lTruckBillID & ","
        '   危险品内容ID */
        strSQL = strSQL & "OrderDangerID=" & lOrderDangerID & ","
        '   先于ID */
        strSQL = strSQL & "OrderStockID=" & lOrderStockID & ","
        '   卸载船名ID */
        strSQL = strSQL & "OrderDisVslvoyageID=" & lOrderDisVslvoyageID & ","
        '   分单性质,1：正常,2：请款单,3：套单,4：客户通知单 */
        strSQL = strSQL & "HBLType=" & lHBLType & ","
        '   主单号 */
        strSQL = strSQL & "MasterCode='" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        '   提单号 */
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        '   分单号 */
        strSQL = strSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        '   客户参考号 */
        strSQL = strSQL & "ReferenceCode='" & G_objService.SB_FormatSQLString(strReferenceCode) & "',"
        '   分单条形码 */
        strSQL = strSQL & "HBarCode='" & G_objService.SB_FormatSQLString(strHBarCode) & "',"
        '   分单单证类型,1:Original,2:Copy */
        strSQL = strSQL & "HBillPayType=" & lHBillPayType & ","
        '   实航方式 */
        strSQL = strSQL & "HTransModeType=" & lHTransModeType & ","
        '   分单付款方式代号 */
        strSQL = strSQL & "HMstPayModeType=" & lHMstPayModeType & ","
        '   分单付款方式名称(房租方式(到付,预付)) */
        strSQL = strSQL & "HSubPayModeType=" & lHSubPayModeType & ","
        '   制作日期 */
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   制作人 */
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '   更新日期 */
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
        '   更新人 */
        strSQL = strSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
        strSQL = strSQL & "StatusHBillType=" & lStatusHBillType & ","
        '   分单备注 */
        strSQL = strSQL & "HBLNote='" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        '   分单管理内部备注 */
        strSQL = strSQL & "HBillNote='" & G_objService.SB_FormatSQLString(strHBillNote) & "',"
        '   分单类别 */
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        '   分单封单(N:未封单,Y:已封单) */
        strSQL = strSQL & "HBLCloseFlag=" & lHBLCloseFlag & ","
        '   分单封单日期 */
        strSQL = strSQL & "HBLCloseDate='" & Format(dtHBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单封单负责人 */
        strSQL = strSQL & "HBLClosePersonNo='" & G_objService.SB_FormatSQLString(strHBLClosePersonNo) & "',"
        '   分单费用结清(N:未结清,Y:已结清) */
        strSQL = strSQL & "HBLOverFlag=" & lHBLOverFlag & ","
        '   分单费用结清日期 */
        strSQL = strSQL & "HBLOverDate='" & Format(dtHBLOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单费用结清负责人 */
        strSQL = strSQL & "HBLOverPersonNo='" & G_objService.SB_FormatSQLString(strHBLOverPersonNo) & "',"
        '   分单交单标志 */
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        '   分单交单日期 */
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单交单人 */
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        '   分单发单标志 */
        strSQL = strSQL & "GrantFlag=" & lGrantFlag & ","
        '   分单发单日期 */
        strSQL = strSQL & "GrantDate='" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单发单人 */
        strSQL = strSQL & "GrantPersonNo='" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        '   入柜船相关ID */
        strSQL = strSQL & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        '   分单内部类型 */
        strSQL = strSQL & "HBLInnerType=" & lHBLInnerType & ","
        '   分单管理备注 */
        strSQL = strSQL & "BLManageNote='" & G_objService.SB_FormatSQLString(strBLManageNote) & "',"
        '   分单外销售单号 */
        strSQL = strSQL & "BLSalesNo='" & G_objService.SB_FormatSQLString(strBLSalesNo) & "',"
        '   分单目的地 */
        strSQL = strSQL & "HBLDestination='" & G_objService.SB_FormatSQLString(strHBLDestination) & "',"
        '   操作ID */
        strSQL = strSQL & "OrderHBLOpID=" & lOrderHBLOpID & ","
        '   分单目的地城市 */
        strSQL = strSQL & "HBLDestNo='" & G_objService.SB_FormatSQLString(strHBLDestNo) & "',"
        '   分单第一式份数 */
        strSQL = strSQL & "HBLOriCount=" & lHBLOriCount & ","
        '   分单副本份数 */
        strSQL = strSQL & "HBLCopyCount=" & lHBLCopyCount & ","
        '   分单付款方式名称(房租方式(到付,预付)) */
        strSQL = strSQL & "HMstPayModeName='" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        '   分单货代号 */
        strSQL = strSQL & "HBLDistributeNo='" & G_objService.SB_FormatSQLString(strHBLDistributeNo) & "',"
        '   分单交货类型 */
        strSQL = strSQL & "HBLDeliveryType=" & lHBLDeliveryType & ","
        '   分单发单登记日期 */
        strSQL = strSQL & "IssueDate='" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   开单地点代码 */
        strSQL = strSQL & "IssuePlaceNo='" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "',"
        '   开单地点名称 */
        strSQL = strSQL & "IssuePlaceName='" & G_objService.SB_FormatSQLString(strIssuePlaceName) & "',"
        '   付款地点 */
        strSQL = strSQL & "PayAtPlace='" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        '   船名航次 */
        strSQL = strSQL & "OnBrdVslvoy='" & G_objService.SB_FormatSQLString(strOnBrdVslvoy) & "',"
        '   装货港 */
        strSQL = strSQL & "OnBrdLoading='" & G_objService.SB_FormatSQLString(strOnBrdLoading) & "',"
        '   装船日期 */
        strSQL = strSQL & "OnBrdDate='" & Format(dtOnBrdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   LEA份数 */
        strSQL = strSQL & "LEACount=" & lLEACount & ","
        '   SEA份数 */
        strSQL = strSQL & "SEACount=" & lSEACount & ","
        '   证明份数 */
        strSQL = strSQL & "CertifyFlag=" & lCertifyFlag & ","
        '   分单部门代号 */
        strSQL = strSQL & "HDepNo='" & G_objService.SB_FormatSQLString(strHDepNo) & "',"
        '   分单交单部门代号 */
        strSQL = strSQL & "HCommitDepNo='" & G_objService.SB_FormatSQLString(strHCommitDepNo) & "',"
        '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
        strSQL = strSQL & "HOPType=" & lHOPType & ","
        '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
        strSQL = strSQL & "HOPResult=" & lHOPResult & ","

        '   分单货物名称 */
        strSQL = strSQL & "HBLConChar='" & G_objService.SB_FormatSQLString(strHBLConChar) & "',"
        '   交货单发出日期 */
        strSQL = strSQL & "TrcIssueDODate='" & Format(dtTrcIssueDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   交货单修改日期 */
        strSQL = strSQL & "TrcChangeDODate='" & Format(dtTrcChangeDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   放货时间 */
        strSQL = strSQL & "TrcReleaseDate='" & Format(dtTrcReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   收回原件用于 */
        strSQL = strSQL & "TrcHBadNote='" & G_objService.SB_FormatSQLString(strTrcHBadNote) & "',"
        '   接受网上托单标记 */
        strSQL = strSQL & "WebHBLFlag=" & lWebHBLFlag & ","
        '   网上托单操作时间 */
        strSQL = strSQL & "WebHBLDate='" & Format(dtWebHBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   网上托单操作员 */
        strSQL = strSQL & "WebHBLPersonNo='" & G_objService.SB_FormatSQLString(strWebHBLPersonNo) & "',"
        '   海关放货日期 */
        strSQL = strSQL & "TrcCustomDate='" & Format(dtTrcCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   第一空单号子项 */
        strSQL = strSQL & "HOut1ID=" & lHOut1ID & ","
        '   第二空单号子项 */
        strSQL = strSQL & "HOut2ID=" & lHOut2ID & ","
        '   第三空单号子项 */
        strSQL = strSQL & "HOut3ID=" & lHOut3ID & ""

        ' The last assignment above has no trailing comma, so the WHERE clause follows directly.
        ' For lHBillID 12 the result ends in "HOut3ID=-1 Where HBillID=12". With a key of -1 the
        ' statement matches no row.
        strSQL = strSQL & " Where HBillID=" & lHBillID

        GetUpdateSQL = strSQL
    End Function

    '   取得增加的SQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the values list below are built separately and must stay in the same
        ' order and length, or values land in the wrong columns. HBillID is left out so the
        ' database generates it.
        strSQL = "Insert Into SvcHBill ("

        '   主单ID */
        strSQL = strSQL & "OrderBillID,"
        '   货物名目ID */
        strSQL = strSQL & "OrderCargoNameID,"
        '   海关内容ID */
        strSQL = strSQL & "OrderCustomID,"
        '   利润ID */
        strSQL = strSQL & "OrderProfitID,"
        '   客户ID */
        strSQL = strSQL & "OrderCustomerID,"
        '   数量ID */
        strSQL = strSQL & "OrderQuantityID,"
        '   单元数量ID */
        strSQL = strSQL & "OrderSubQtyID,"
        '   空运内容ID */
        strSQL = strSQL & "OrderAirID,"
        '   托运内容ID */
        strSQL = strSQL & "OrderShipperID,"
        '   港口内容ID */
        strSQL = strSQL & "OrderPortID,"
        '   杂项报关单信息ID */
        strSQL = strSQL & "TruckBillID,"
        '   危险品内容ID */
        strSQL = strSQL & "OrderDangerID,"
        '   先于ID */
        strSQL = strSQL & "OrderStockID,"
        '   卸载船名ID */
        strSQL = strSQL & "OrderDisVslvoyageID,"
        '   分单性质,1：正常,2：请款单,3：套单,4：客户通知单 */
        strSQL = strSQL & "HBLType,"
        '   主单号 */
        strSQL = strSQL & "MasterCode,"
        '   提单号 */
        strSQL = strSQL & "MBLCode,"
        '   分单号 */
        strSQL = strSQL & "BLCode,"
        '   客户参考号 */
        strSQL = strSQL & "ReferenceCode,"
        '   分单条形码 */
        strSQL = strSQL & "HBarCode,"
        '   分单单证类型,1:Original,2:Copy */
        strSQL = strSQL & "HBillPayType,"
        '   实航方式 */
        strSQL = strSQL & "HTransModeType,"
        '   分单付款方式代号 */
        strSQL = strSQL & "HMstPayModeType,"
        '   分单付款方式名称(房租方式(到付,预付)) */
        strSQL = strSQL & "HSubPayModeType,"
        '   制作日期 */
        strSQL = strSQL & "MakingDate,"
        '   制作人 */
        strSQL = strSQL & "MakingPersonNo,"
        '   更新日期 */
        strSQL = strSQL & "LatestDate,"
        '   更新人 */
        strSQL = strSQL & "LatestPersonNo,"
        '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
        strSQL = strSQL & "StatusHBillType,"
        '   分单备注 */
        strSQL = strSQL & "HBLNote,"
        '   分单管理内部备注 */
        strSQL = strSQL & "HBillNote,"
        '   分单类别 */
        strSQL = strSQL & "ClassNo,"
        '   分单封单(N:未封单,Y:已封单) */
        strSQL = strSQL & "HBLCloseFlag,"
        '   分单封单日期 */
        strSQL = strSQL & "HBLCloseDate,"
        '   分单封单负责人 */
        strSQL = strSQL & "HBLClosePersonNo,"
        '   分单费用结清(N:未结清,Y:已结清) */
        strSQL = strSQL & "HBLOverFlag,"
        '   分单费用结清日期 */
        strSQL = strSQL & "HBLOverDate,"
        '   分单费用结清负责人 */
        strSQL = strSQL & "HBLOverPersonNo,"
        '   分单交单标志 */
        strSQL = strSQL & "CommitFlag,"
        '   分单交单日期 */
        strSQL = strSQL & "CommitDate,"
        '   分单交单人 */
        strSQL = strSQL & "CommitPersonNo,"
        '   分单发单标志 */
        strSQL = strSQL & "GrantFlag,"
        '   分单发单日期 */
        strSQL = strSQL & "GrantDate,"
        '   分单发单人 */
        strSQL = strSQL & "GrantPersonNo,"
        '   入柜船相关ID */
        strSQL = strSQL & "OrderVslvoyageID,"
        '   分单内部类型 */
        strSQL = strSQL & "HBLInnerType,"
        '   分单管理备注 */
        strSQL = strSQL & "BLManageNote,"
        '   分单外销售单号 */
        strSQL = strSQL & "BLSalesNo,"
        '   分单目的地 */
        strSQL = strSQL & "HBLDestination,"
        '   操作ID */
        strSQL = strSQL & "OrderHBLOpID,"
        '   分单目的地城市 */
        strSQL = strSQL & "HBLDestNo,"
        '   分单第一式份数 */
        strSQL = strSQL & "HBLOriCount,"
        '   分单副本份数 */
        strSQL = strSQL & "HBLCopyCount,"
        '   分单付款方式名称(房租方式(到付,预付)) */
        strSQL = strSQL & "HMstPayModeName,"
        '   分单货代号 */
        strSQL = strSQL & "HBLDistributeNo,"
        '   分单交货类型 */
        strSQL = strSQL & "HBLDeliveryType,"
        '   分单发单登记日期 */
        strSQL = strSQL & "IssueDate,"
        '   开单地点代码 */
        strSQL = strSQL & "IssuePlaceNo,"
        '   开单地点名称 */
        strSQL = strSQL & "IssuePlaceName,"
        '   付款地点 */
        strSQL = strSQL & "PayAtPlace,"
        '   船名航次 */
        strSQL = strSQL & "OnBrdVslvoy,"
        '   装货港 */
        strSQL = strSQL & "OnBrdLoading,"
        '   装船日期 */
        strSQL = strSQL & "OnBrdDate,"
        '   LEA份数 */
        strSQL = strSQL & "LEACount,"
        '   SEA份数 */
        strSQL = strSQL & "SEACount,"
        '   证明份数 */
        strSQL = strSQL & "CertifyFlag,"
        '   分单部门代号 */
        strSQL = strSQL & "HDepNo,"
        '   分单交单部门代号 */
        strSQL = strSQL & "HCommitDepNo,"
        '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
        strSQL = strSQL & "HOPType,"
        '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
        strSQL = strSQL & "HOPResult,"
        '   分单货物名称 */
        strSQL = strSQL & "HBLConChar,"
        '   交货单发出日期 */
        strSQL = strSQL & "TrcIssueDODate,"
        '   交货单修改日期 */
        strSQL = strSQL & "TrcChangeDODate,"
        '   放货时间 */
        strSQL = strSQL & "TrcReleaseDate,"
        '   收回原件用于 */
        strSQL = strSQL & "TrcHBadNote,"
        '   接受网上托单标记 */
        strSQL = strSQL & "WebHBLFlag,"
        '   网上托单操作时间 */
        strSQL = strSQL & "WebHBLDate,"
        '   网上托单操作员 */
        strSQL = strSQL & "WebHBLPersonNo,"
        '   海关放货日期 */
        strSQL = strSQL & "TrcCustomDate,"
        '   第一空单号子项 */
        strSQL = strSQL & "HOut1ID,"
        '   第二空单号子项 */
        strSQL = strSQL & "HOut2ID,"
        '   第三空单号子项 */
        strSQL = strSQL & "HOut3ID"

        ' From here the values follow in the column order above. Unlike the update, LatestDate and
        ' LatestPersonNo take the fields' values, which after ClearData are Today and an empty
        ' string unless set.
        strSQL = strSQL & ") Values("

        '   主单ID */
        strSQL = strSQL & lOrderBillID & ","
        '   货物名目ID */
        strSQL = strSQL & lOrderCargoNameID & ","
        '   海关内容ID */
        strSQL = strSQL & lOrderCustomID & ","
        '   利润ID */
        strSQL = strSQL & lOrderProfitID & ","
        '   客户ID */
        strSQL = strSQL & lOrderCustomerID & ","
        '   数量ID */
        strSQL = strSQL & lOrderQuantityID & ","
        '   单元数量ID */
        strSQL = strSQL & lOrderSubQtyID & ","
        '   空运内容ID */
        strSQL = strSQL & lOrderAirID & ","
        '   托运内容ID */
        strSQL = strSQL & lOrderShipperID & ","
        '   港口内容ID */
        strSQL = strSQL & lOrderPortID & ","
        '   杂项报关单信息ID */
        strSQL = strSQL & lTruckBillID & ","
        '   危险品内容ID */
        strSQL = strSQL & lOrderDangerID & ","
        '   先于ID */
        strSQL = strSQL & lOrderStockID & ","
        '   卸载船名ID */
        strSQL = strSQL & lOrderDisVslvoyageID & ","
        '   分单性质,1：正常,2：请款单,3：套单,4：客户通知单 */
        strSQL = strSQL & lHBLType & ","
        '   主单号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterCode) & "',"
        '   提单号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        '   分单号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        '   客户参考号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReferenceCode) & "',"
        '   分单条形码 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBarCode) & "',"
        '   分单单证类型,1:Original,2:Copy */
        strSQL = strSQL & lHBillPayType & ","
        '   实航方式 */
        strSQL = strSQL & lHTransModeType & ","
        '   分单付款方式代号 */
        strSQL = strSQL & lHMstPayModeType & ","
        '   分单付款方式名称(房租方式(到付,预付)) */
        strSQL = strSQL & lHSubPayModeType & ","
        '   制作日期 */
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   制作人 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '   更新日期 */
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   更新人 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
        strSQL = strSQL & lStatusHBillType & ","
        '   分单备注 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        '   分单管理内部备注 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBillNote) & "',"
        '   分单类别 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        '   分单封单(N:未封单,Y:已封单) */
        strSQL = strSQL & lHBLCloseFlag & ","
        '   分单封单日期 */
        strSQL = strSQL & "'" & Format(dtHBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单封单负责人 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLClosePersonNo) & "',"
        '   分单费用结清(N:未结清,Y:已结清) */
        strSQL = strSQL & lHBLOverFlag & ","
        '   分单费用结清日期 */
        strSQL = strSQL & "'" & Format(dtHBLOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单费用结清负责人 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLOverPersonNo) & "',"
        '   分单交单标志 */
        strSQL = strSQL & lCommitFlag & ","
        '   分单交单日期 */
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单交单人 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        '   分单发单标志 */
        strSQL = strSQL & lGrantFlag & ","
        '   分单发单日期 */
        strSQL = strSQL & "'" & Format(dtGrantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   分单发单人 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGrantPersonNo) & "',"
        '   入柜船相关ID */
        strSQL = strSQL & lOrderVslvoyageID & ","
        '   分单内部类型 */
        strSQL = strSQL & lHBLInnerType & ","
        '   分单管理备注 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLManageNote) & "',"
        '   分单外销售单号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLSalesNo) & "',"
        '   分单目的地 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDestination) & "',"
        '   操作ID */
        strSQL = strSQL & lOrderHBLOpID & ","
        '   分单目的地城市 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDestNo) & "',"
        '   分单第一式份数 */
        strSQL = strSQL & lHBLOriCount & ","
        '   分单副本份数 */
        strSQL = strSQL & lHBLCopyCount & ","
        '   分单付款方式名称(房租方式(到付,预付)) */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHMstPayModeName) & "',"
        '   分单货代号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLDistributeNo) & "',"
        '   分单交货类型 */
        strSQL = strSQL & lHBLDeliveryType & ","
        '   分单发单登记日期 */
        strSQL = strSQL & "'" & Format(dtIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   开单地点代码 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceNo) & "',"
        '   开单地点名称 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIssuePlaceName) & "',"
        '   付款地点 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayAtPlace) & "',"
        '   船名航次 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOnBrdVslvoy) & "',"
        '   装货港 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOnBrdLoading) & "',"
        '   装船日期 */
        strSQL = strSQL & "'" & Format(dtOnBrdDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   LEA份数 */
        strSQL = strSQL & lLEACount & ","
        '   SEA份数 */
        strSQL = strSQL & lSEACount & ","
        '   证明份数 */
        strSQL = strSQL & lCertifyFlag & ","
        '   分单部门代号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHDepNo) & "',"
        '   分单交单部门代号 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHCommitDepNo) & "',"
        '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
        strSQL = strSQL & lHOPType & ","
        '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
        strSQL = strSQL & lHOPResult & ","
        '   分单货物名称 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLConChar) & "',"
        '   交货单发出日期 */
        strSQL = strSQL & "'" & Format(dtTrcIssueDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   交货单修改日期 */
        strSQL = strSQL & "'" & Format(dtTrcChangeDODate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   放货时间 */
        strSQL = strSQL & "'" & Format(dtTrcReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   收回原件用于 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrcHBadNote) & "',"
        '   接受网上托单标记 */
        strSQL = strSQL & lWebHBLFlag & ","
        '   网上托单操作时间 */
        strSQL = strSQL & "'" & Format(dtWebHBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   网上托单操作员 */
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebHBLPersonNo) & "',"
        '   海关放货日期 */
        strSQL = strSQL & "'" & Format(dtTrcCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '   第一空单号子项 */
        strSQL = strSQL & lHOut1ID & ","
        '   第二空单号子项 */
        strSQL = strSQL & lHOut2ID & ","
        '   第三空单号子项 */
        strSQL = strSQL & lHOut3ID & ""
        ' Closes the values list. For a cleared object most IDs go out as -1, counts and flags as
        ' 0, and the unset dates as 1900-01-01 00:00:00.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '   清除数据
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' With bCopy False, the pay and transport types, HBLType, ClassNo, HDepNo and BLSalesNo
        ' are reset too. With bCopy True these are skipped here, but strBLSalesNo is reset again
        ' below either way, so only the other seven keep their values.
        If Not bCopy Then
            lHBillPayType = 0
            lHTransModeType = 0
            lHMstPayModeType = 0
            lHSubPayModeType = 0
            lHBLType = 0
            strClassNo = ""
            strHDepNo = ""
            strBLSalesNo = ""
        End If

        ' Every path through ClearData marks the object as new, so the next SaveToDB inserts. The
        ' IDs below become -1, counts and flags 0, MakingDate and LatestDate Today, and the other
        ' dates 1900-01-01, the same date OverHBL treats as "no date given".
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASSAVEDNULL

        '   主键ID,自动生成 */
        lHBillID = -1
        '   主表ID */
        lOrderBillID = -1
        '   货物名目ID */
        lOrderCargoNameID = -1
        '   海关内容ID */
        lOrderCustomID = -1
        '   利润ID */
        lOrderProfitID = -1
        '   客户ID */
        lOrderCustomerID = -1
        '   数量ID */
        lOrderQuantityID = -1
        '   单元数量ID */
        lOrderSubQtyID = -1
        '   空运内容ID */
        lOrderAirID = -1
        '   托运内容ID */
        lOrderShipperID = -1
        '   港口内容ID */
        lOrderPortID = -1
        '   杂项报关单信息ID */
        lTruckBillID = -1
        '   危险品内容ID */
        lOrderDangerID = -1
        '   先于ID */
        lOrderStockID = -1
        '   卸载船名ID */
        lOrderDisVslvoyageID = -1
        '   主单号 */
        strMasterCode = ""
        '   提单号 */
        strMBLCode = ""
        '   分单号 */
        strBLCode = ""
        '   客户参考号 */
        strReferenceCode = ""
        '   分单条形码 */
        strHBarCode = ""
        '   制作日期 */
        dtMakingDate = Today
        '   制作人 */
        strMakingPersonNo = ""
        '   更新日期 */
        dtLatestDate = Today
        '   更新人 */
        strLatestPersonNo = ""
        '   状态,1: 初始,9: Editing,11: Saved,2: Committed,30: Grant */
        lStatusHBillType = 0
        '   分单备注 */
        strHBLNote = ""
        '   分单管理内部备注 */
        strHBillNote = ""
        '   分单封单(N:未封单,Y:已封单) */
        lHBLCloseFlag = 0
        '   分单封单日期 */
        dtHBLCloseDate = CDate("1900-01-01")
        '   分单封单负责人 */
        strHBLClosePersonNo = ""
        '   分单费用结清(N:未结清,Y:已结清) */
        lHBLOverFlag = 0
        '   分单费用结清日期 */
        dtHBLOverDate = CDate("1900-01-01")
        '   分单费用结清负责人 */
        strHBLOverPersonNo = ""
        '   分单交单标志 */
        lCommitFlag = 0
        '   分单交单日期 */
        dtCommitDate = CDate("1900-01-01")
        '   分单交单人 */
        strCommitPersonNo = ""
        '   分单发单标志 */
        lGrantFlag = 0
        '   分单发单日期 */
        dtGrantDate = CDate("1900-01-01")
        '   分单发单人 */
        strGrantPersonNo = ""
        '   入柜船相关ID */
        lOrderVslvoyageID = -1
        '   分单内部类型 */
        lHBLInnerType = 0
        '   分单管理备注 */
        strBLManageNote = ""
        '   分单外销售单号 */
        strBLSalesNo = ""
        '   分单目的地 */
        strHBLDestination = ""
        '   操作ID */
        lOrderHBLOpID = -1
        '   分单目的地城市 */
        strHBLDestNo = ""
        '   分单第一式份数 */
        lHBLOriCount = 0
        '   分单副本份数 */
        lHBLCopyCount = 0
        '   分单付款方式名称(房租方式(到付,预付)) */
        strHMstPayModeName = ""
        '   分单货代号 */
        strHBLDistributeNo = ""
        '   分单交货类型 */
        lHBLDeliveryType = 0
        '   分单发单登记日期 */
        dtIssueDate = CDate("1900-01-01")
        '   开单地点代码 */
        strIssuePlaceNo = ""
        '   开单地点名称 */
        strIssuePlaceName = ""
        '   付款地点 */
        strPayAtPlace = ""
        '   船名航次 */
        strOnBrdVslvoy = ""
        '   装货港 */
        strOnBrdLoading = ""
        '   装船日期 */
        dtOnBrdDate = CDate("1900-01-01")
        '   LEA份数 */
        lLEACount = 0
        '   SEA份数 */
        lSEACount = 0
        '   证明份数 */
        lCertifyFlag = 0
        '   分单内部操作类型，1：一般运输，2:出口，3：进口 */
        lHOPType = 0
        '   分单内部操作处理情况，1：一般运输，2:已报关，3：未报关 */
        lHOPResult = 0
        '   分单交单部门代号 */
        strHCommitDepNo = ""
        '   分单货物名称 */
        strHBLConChar = ""
        '   交货单发出日期 */
        dtTrcIssueDODate = CDate("1900-01-01")
        '   交货单修改日期 */
        dtTrcChangeDODate = CDate("1900-01-01")
        '   放货时间 */
        dtTrcReleaseDate = CDate("1900-01-01")
        '   收回原件用于 */
        strTrcHBadNote = ""
        '   接受网上托单标记 */
        lWebHBLFlag = 0
        '   网上托单操作时间 */
        dtWebHBLDate = CDate("1900-01-01")
        '   网上托单操作员 */
        strWebHBLPersonNo = ""
        '   海关放货日期 */
        dtTrcCustomDate = CDate("1900-01-01")
        '   第一空单号子项 */
        lHOut1ID = -1
        '   第二空单号子项 */
        lHOut2ID = -1
        '   第三空单号子项 */
        lHOut3ID = -1
    End Sub

    ' 设定新的默认值
    Private Sub SetDefaultNew()
        ' The constructor's defaults are exactly those of ClearData(False).
        ClearData()
    End Sub

    '   改变对象状态，如果原来是没有改变就改成已改变，如果已经改成已创建立，就不变
    Private Sub ChangeObjStatus()
        ' Only LOADED moves to HASCHANGED. HASSAVEDNULL stays, so an edited new object is still
        ' inserted rather than updated. NONE also stays, and SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASSAVEDNULL
                '   被新创建的了
            Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASCHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASCHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_NONE
                '  没有任何数据
        End Select
    End Sub

    '  确定在子表里创建记录，之后的事由子表来确定
    Private Function PreShareAll() As CalvoBex.SysConst.SvcHBillShareBitConstants
        Dim lRet As CalvoBex.SysConst.SvcHBillShareBitConstants

        ' The default share bits come from system value 900. They are returned as they are when
        ' the bill has no parent order or the parent row is missing.
        lRet = CInt(Val(G_objService.DB_GetSystemValue(900)))
        If lOrderBillID > 0 Then
            Dim Rs As Recordset
            ' The parent's child IDs are assigned directly, without SB_MyVal. These columns must
            ' hold numbers, since a null value raises a conversion error that SaveToDB's handler
            ' turns into a failed save.
            Rs = G_objService.DB_ExecSelectSQL("Select * From SvcOrderBill Where OrderBillID=" & lOrderBillID, False)
            If Not Rs.EOF Then

                lOrderPortID = Rs.Fields("OrderPortID").Value
                lOrderDisVslvoyageID = Rs.Fields("OrderDisVslvoyageID").Value
                lOrderCargoNameID = Rs.Fields("OrderCargoNameID").Value
                lOrderCustomID = Rs.Fields("OrderCustomID").Value
                lOrderProfitID = Rs.Fields("OrderProfitID").Value
                lOrderCustomerID = Rs.Fields("OrderCustomerID").Value
                lOrderQuantityID = Rs.Fields("OrderQuantityID").Value
                lOrderSubQtyID = Rs.Fields("OrderSubQtyID").Value
                lOrderAirID = Rs.Fields("OrderAirID").Value
                lOrderShipperID = Rs.Fields("OrderShipperID").Value
                lOrderPortID = Rs.Fields("OrderPortID").Value
                lTruckBillID = Rs.Fields("TruckBillID").Value
                lOrderDangerID = Rs.Fields("OrderDangerID").Value
                lOrderStockID = Rs.Fields("OrderStockID").Value
                lOrderVslvoyageID = Rs.Fields("OrderVslvoyageID").Value

                ' The share bits depend on two parent columns. Part type with air gives system
                ' value 913, and part type otherwise gives 912. Whole type with air gives 911, and
                ' whole type otherwise gives 910. For example, a whole-shipment sea order returns
                ' Val of system value 910.
                If IsPartType(Rs.Fields("WholePartType").Value) Then
                    If Rs.Fields("AirSeaType").Value = CalvoBex.SysConst.SvcAirSeaTypeConstants.AWAIRSEATYPE_AIR Then
                        lRet = Val(G_objService.DB_GetSystemValue(913))
                    Else
                        lRet = Val(G_objService.DB_GetSystemValue(912))
                    End If
                Else
                    If Rs.Fields("AirSeaType").Value = CalvoBex.SysConst.SvcAirSeaTypeConstants.AWAIRSEATYPE_AIR Then
                        lRet = Val(G_objService.DB_GetSystemValue(911))
                    Else
                        lRet = Val(G_objService.DB_GetSystemValue(910))
                    End If
                End If

                ' SetFlowNo uses the parent's air/sea, import/export and whole/part types. It only
                ' generates a master code when strMasterCode is still empty.
                SetFlowNo(G_objService.SB_MyVal(Rs.Fields("AirSeaType").Value), _
                            G_objService.SB_MyVal(Rs.Fields("ImExType").Value), _
                            G_objService.SB_MyVal(Rs.Fields("WholePartType").Value))
            End If
            ' The recordset is closed whether or not the parent row was found. The department
            ' default below applies with or without a parent.
            Rs.Close()
        End If

        If strHDepNo.Length = 0 Then
            strHDepNo = G_objService.LG_GetParaStr(100)
        End If

        PreShareAll = lRet
    End Function

    '   修改委托单
    Private Sub AftPartHBill(Optional ByVal lOrderBillIDsBitCount As Integer = -1)
        ' For each of thirteen child kinds (TruckBillID is not among them), CreateShareObject is
        ' asked for a record tied to this bill's key, with the share bits passed in. A positive
        ' result replaces the ID from PreShareAll, and zero or less keeps it. Called with no
        ' argument, the bits are -1.
        Dim lValue As Integer

        '  Get all the objects from the SvcOrderBill
        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERCARGONAME, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderCargoNameID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERCUSTOM, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderCustomID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERCUSTOMER, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderCustomerID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERQUANTITY, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderQuantityID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERPROFIT, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderProfitID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERSHIPPER, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderShipperID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERAIR, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderAirID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERDANGER, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderDangerID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERSTOCK, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderStockID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERSUBQTY, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderSubQtyID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERVSLVOYAGE, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderVslvoyageID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERPORT, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderPortID = lValue
        End If

        lValue = CreateShareObject(G_objService, CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERDISVSLVOYAGE, lOrderBillIDsBitCount, CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL, lHBillID, 0, -1)
        If lValue > 0 Then
            lOrderDisVslvoyageID = lValue
        End If
    End Sub

    Private Function DeleteHBill(ByVal lKey As Integer) As Boolean
        Dim lShareBit As Integer
        Dim strSQL As String
        Dim Rs As Recordset
        ' The result starts as True, and the error text is cleared. This is the only place in the
        ' class where strErrorMsg is reset rather than appended to.
        DeleteHBill = True
        strErrorMsg = ""

        '1. 先判断分单是否有附属于其上的费用信息.
        strSQL = "Select Count(*) From SvcOrderFee " & " Where HBillID= " & lKey
        Rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Any fee row that references the bill blocks the delete. A count of 1 or more returns
        ' False with a message naming the key, before anything is loaded or changed.
        If Rs.Fields(0).Value > 0 Then
            strErrorMsg = strErrorMsg & "分单" & lKey & "已经有费用,不可删除!" & vbCrLf
            DeleteHBill = False
            Rs.Close()
            Exit Function
        End If
        Rs.Close()

        '2. 没有任何费用,可以删除. 套舱归还存入套舱柜!
        If LoadFromDB(lKey) Then
            '2.1 直接删除
            strSQL = "Delete SvcHBill Where HBillID= " & lKey & vbCrLf
            '  已转换提单 PreOrder
            strSQL = strSQL & "Delete SvcPreOrder Where HBillID= " & lKey & vbCrLf

            ' The share bits decide, kind by kind, whether a child row is also used by other
            ' bills. When SV_IsHBLShare is True the row is kept; otherwise a Delete is added for
            ' it, but only when the loaded ID is positive.
            lShareBit = G_objService.SV_GetHBLShareBitValue(lKey)
            ' 更新到其它分单的共用属性
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERCARGONAME, lShareBit) Then
                If lOrderCargoNameID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderCargoName Where OrderCargoNameID= " & lOrderCargoNameID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERCUSTOM, lShareBit) Then
                If lOrderCustomID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderCustom Where OrderCustomID= " & lOrderCustomID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERCUSTOMER, lShareBit) Then
                If lOrderCustomerID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderCustomer Where OrderCustomerID= " & lOrderCustomerID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERQUANTITY, lShareBit) Then
                If lOrderQuantityID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderQuantityID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERSUBQTY, lShareBit) Then
                If lOrderSubQtyID > 0 Then
                    ' The sub-quantity child is stored in SvcOrderQuantity as well, so it is
                    ' deleted by OrderQuantityID from that table.
                    strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID= " & lOrderSubQtyID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERPROFIT, lShareBit) Then
                If lOrderProfitID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderProfit Where OrderProfitID= " & lOrderProfitID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERSHIPPER, lShareBit) Then
                If lOrderShipperID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderShipper Where OrderShipperID= " & lOrderShipperID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERAIR, lShareBit) Then
                If lOrderAirID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderAir Where OrderAirID= " & lOrderAirID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERPORT, lShareBit) Then
                If lOrderPortID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderPort Where OrderPortID= " & lOrderPortID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERDANGER, lShareBit) Then
                If lOrderDangerID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderDanger Where OrderDangerID= " & lOrderDangerID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERSTOCK, lShareBit) Then
                If lOrderStockID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderStock Where OrderStockID= " & lOrderStockID & vbCrLf
                End If
            End If

            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_ORDERDISVSLVOYAGE, lShareBit) Then
                If lOrderDisVslvoyageID > 0 Then
                    strSQL = strSQL & "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lOrderDisVslvoyageID & vbCrLf
                End If
            End If

            '2.3 更新已打印杂单记录
            If Not G_objService.SV_IsHBLShare(CalvoBex.SysConst.SvcIDOrderBillConstants.AWIDORDERBILL_TRUCKBILL, lShareBit) Then
                If lTruckBillID > 0 Then
                End If
            End If

            '2.4 更新已分配的主单
            strSQL = strSQL & "Update SvcOrderBill Set HBillID=-1 Where HBillID= " & lKey & vbCrLf
            '2.5 更新进仓明细
            strSQL = strSQL & "Update StkCargoDetail Set OrderBillID=-1,HBillID=-1" & " Where HBillID= " & lKey & vbCrLf
            '2.6 更新已分配的客户报价
            strSQL = strSQL & "Update PriCustomer Set HBillID=-1,PriceNote=PriceNote+' 对应分单被删除(" & lKey & ")'" & _
                        " Where HBillID= " & lKey & vbCrLf

            '2.7
            strSQL = strSQL & GetOrderDeleteDetailSQL(CalvoBex.SysConst.SvcTabShareTypeConstants.AWTABSHARETYPE_HBILL _
                                                        , lHBillID)

            '2.8
            strSQL = strSQL & "Delete SvcConDetail Where HBillID= " & lKey & vbCrLf

            '2.9 调用存储过程
            If lOrderBillID > 0 Then
                ' The stored procedure runs immediately, before the batch below is executed, so at
                ' that moment the bill row and its links are still present.
                Call ExecProcedure(G_objService, 36, 1, lKey, 0, "", "")
            End If

            '   执行SQL语句
            If Trim(strSQL) <> "" Then
                ' By now the batch also clears HBillID links in SvcOrderBill, StkCargoDetail and
                ' PriCustomer; the PriCustomer note gets a suffix with the key, for example
                ' "(12)". It also holds GetOrderDeleteDetailSQL's statements and deletes
                ' SvcConDetail rows. All statements, separated by line breaks, go to one
                ' DB_ExecUpdateSQL call.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    DeleteHBill = True
                Else
                    strErrorMsg = "删除数据错误!"
                    DeleteHBill = False
                End If
            End If
        Else
            ' A failed LoadFromDB has already cleared the object and appended its own error; this
            ' message is added after it.
            strErrorMsg = strErrorMsg & "分单" & lKey & "装载未成功!" & vbCrLf
            DeleteHBill = False
        End If
    End Function

    '   根据分单ID号取得相关写入日志的字符串
    Private Function GetLogString() As String
        Dim strReturn As String

        ' Integers pass through Trim to become text. For key 12 on order 5, the result starts
        ' "(Delete HBill) -- IDs:12,5," followed by the other child IDs, then sections for the
        ' codes, making date and person, sales number, status and the four flags, each ending in
        ' "|".
        strReturn = "(Delete HBill) -- IDs:" & Trim(lHBillID) & "," & Trim(lOrderBillID) & "," & Trim(lOrderCargoNameID) & "," & Trim(lOrderCustomID)
        strReturn = strReturn & "," & Trim(lOrderCustomerID) & "," & Trim(lOrderQuantityID) & "," & Trim(lOrderSubQtyID)
        strReturn = strReturn & "," & Trim(lOrderProfitID) & "," & Trim(lOrderShipperID)
        strReturn = strReturn & "," & Trim(lOrderAirID) & "," & Trim(lOrderPortID)
        strReturn = strReturn & "," & Trim(lTruckBillID) & "," & Trim(lOrderDangerID) & "," & Trim(lOrderStockID)
        strReturn = strReturn & "," & Trim(lOrderDisVslvoyageID) & "," & lOrderVslvoyageID & "|"
        strReturn = strReturn & " HBillCode=" & Trim(strBLCode) & "," & Trim(strMBLCode) & "," & Trim(strMasterCode) & "," & strReferenceCode & "|"
        strReturn = strReturn & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strReturn = strReturn & " SalesNo=" & Trim(strBLSalesNo) & "|"
        strReturn = strReturn & " Status=" & lStatusHBillType & "," & Trim(lHBLInnerType) & "|"
        strReturn = strReturn & " Flag=" & Trim(lHBLCloseFlag) & "," & Trim(lHBLOverFlag) & "," & lCommitFlag & "," & lGrantFlag & "|"

        GetLogString = strReturn
    End Function

    '   为分单建立操作信息
    Private Sub InsertOrderOperate(ByVal lHBLID As Integer)
        Dim pObjHBLOp As SvcOrderHBLOp

        '  更新分ID
        If lOrderHBLOpID <= 0 Then
            ' Only created when no positive operation ID is set. The new SvcOrderHBLOp is saved
            ' with 1 and the bill key, and its generated OrderHBLOpID is stored in the field; the
            ' inserted SvcHBill row is not updated with it here.
            pObjHBLOp = New SvcOrderHBLOp
            pObjHBLOp.SetService(G_objService)
            Call pObjHBLOp.SaveToDB(1, lHBLID)
            lOrderHBLOpID = pObjHBLOp.OrderHBLOpID
        End If
    End Sub

    '   产生4位流水号
    Private Sub SetFlowNo(ByVal lAirSeaType As Integer, ByVal lImExType As Integer, ByVal lWholePartType As Integer)
        ' A master code already present, whether set by the caller or copied from a loaded bill,
        ' is never replaced.
        If strMasterCode.Length = 0 Then
            strMasterCode = GetBillFlowNo(G_objService, "", 1, lAirSeaType, lImExType, lWholePartType, "")
        End If
    End Sub

    Private Function AutoFix(ByVal lFixType As Integer) As Boolean
        AutoFix = False
    End Function


    ''' <summary>
    ''' Links or unlinks the given comma-separated stock detail IDs to this bill, depending on bAdd.
    ''' When system value 218 is positive, it then recomputes the bill's sub-quantity totals. The
    ''' return value reflects only the link or unlink step.
    ''' </summary>
    Public Function AddStkDetailToHBL(ByVal bAdd As Boolean, ByVal strStkDetails As String) As Boolean
        Dim lCount As Integer

        AddStkDetailToHBL = False
        ' A bill still marked HASSAVEDNULL is refused: AddStkDetail would write its key of -1 into
        ' the stock rows. The object must be loaded or saved first.
        If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.AWOBJSTATUS_HASSAVEDNULL Then
            strErrorMsg = "当前托单状态不能为新增!"
            Exit Function
        End If

        ' An empty list, or one SB_SeperateGetCount counts as fewer than one item, is refused
        ' before any SQL is built.
        lCount = G_objService.SB_SeperateGetCount(strStkDetails, ",")
        If lCount < 1 Then
            strErrorMsg = "应该至少有一个进仓明细ID号!"
            Exit Function
        End If

        If bAdd Then
            AddStkDetailToHBL = AddStkDetail(strStkDetails)
        Else
            AddStkDetailToHBL = RemoveStkDetail(strStkDetails)
        End If

        ' UpdateHBillSubQty checks system value 218 again itself, and it reloads its data by
        ' lHBillID rather than using this object's fields.
        If Val(G_objService.DB_GetSystemValue(218)) > 0 Then
            ' 更新支数
            UpdateHBillSubQty(lHBillID)
        End If
    End Function

    Private Function RemoveStkDetail(ByVal strStkDetails As String) As Boolean
        Dim strSQL As String
        Dim i As Integer

        strSQL = ""
        RemoveStkDetail = True
        For i = 1 To G_objService.SB_SeperateGetCount(strStkDetails, ",")
            ' Each list item becomes one UPDATE. CInt(Val(...)) turns a non-numeric item into 0,
            ' so such an item targets CargoDetailID 0. For "101,102" two statements reset the
            ' stock, order and bill links of rows 101 and 102 to -1.
            strSQL = strSQL & "Update StkCargoDetail Set OrderStockID= -1, OrderBillID= -1, HBillID= -1" _
                            & " Where CargoDetailID=" & CInt(Val(G_objService.SB_SeperateGetItem(strStkDetails, i, ","))) & vbCrLf
        Next i
        ' All statements run in one call. With no items the function returns True without touching
        ' the database.
        If strSQL <> "" Then
            '   执行SQL语句
            RemoveStkDetail = G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Function

    Private Function AddStkDetail(ByVal strStkDetails As String) As Boolean
        Dim strSQL As String
        Dim i As Integer

        strSQL = ""
        AddStkDetail = True
        For i = 1 To G_objService.SB_SeperateGetCount(strStkDetails, ",")
            ' The stock rows take this object's current OrderStockID, OrderBillID and HBillID. For
            ' a bill with ID 12 on order 5, the list "101" produces one update setting
            ' OrderBillID=5 and HBillID=12 on CargoDetailID 101.
            strSQL = strSQL & "Update StkCargoDetail Set OrderStockID= " & lOrderStockID _
                            & ", OrderBillID=" & lOrderBillID & ", HBillID= " & lHBillID _
                            & " Where CargoDetailID=" & CInt(Val(G_objService.SB_SeperateGetItem(strStkDetails, i, ","))) & vbCrLf
        Next i
        If strSQL <> "" Then
            '   执行SQL语句
            AddStkDetail = G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Function

    ''' <summary>
    ''' Recomputes a bill's sub-quantity record from its linked stock details. It resets the counts,
    ''' sums them again, and saves through SvcOrderQuantity. A key of 0 or less does nothing.
    ''' </summary>
    Public Sub UpdateHBillSubQty(ByVal lHBLID As Integer)
        Dim bSubQty As Boolean
        Dim Rs As Recordset
        Dim lAirSeaType As CalvoBex.SysConst.SvcAirSeaTypeConstants
        Dim lImExType As CalvoBex.SysConst.SvcImExTypeConstants
        ' This local hides the field of the same name, so the bill's own lOrderSubQtyID is neither
        ' read nor changed here. The value comes from the database row.
        Dim lOrderSubQtyID As Integer
        Dim lWholePartType As CalvoBex.SysConst.SvcWholePartConstants
        Dim pObjQatity As New SvcOrderQuantity

        lOrderSubQtyID = -1
        pObjQatity.SetService(G_objService)
        If lHBLID > 0 Then
            ' The join only finds bills that have a parent order (OrderBillID > 0). A bill without
            ' one falls to the Else branch, keeps -1 as its sub-quantity ID and is therefore never
            ' recomputed below.
            Rs = G_objService.DB_ExecSelectSQL("Select SvcHBill.OrderSubQtyID,AirSeaType,ImExType,WholePartType From SvcHBill,SvcOrderBill Where SvcHBill.OrderBillID=SvcOrderBill.OrderBillID And SvcHBill.OrderBillID>0 And SvcHBill.HBillID=" & lHBLID, False)
            If Not Rs.EOF Then
                lAirSeaType = G_objService.SB_MyVal(Rs.Fields("AirSeaType").Value)
                lImExType = G_objService.SB_MyVal(Rs.Fields("ImExType").Value)
                lWholePartType = G_objService.SB_MyVal(Rs.Fields("WholePartType").Value)
                lOrderSubQtyID = G_objService.SB_MyVal(Rs.Fields("OrderSubQtyID").Value)
            Else
                lAirSeaType = CalvoBex.SysConst.SvcAirSeaTypeConstants.AWAIRSEATYPE_AIR
                lImExType = CalvoBex.SysConst.SvcImExTypeConstants.AWIMEX_EXPORT
            End If
            Rs.Close()

            bSubQty = False
            If Val(G_objService.DB_GetSystemValue(218)) > 0 Then
                bSubQty = True
            End If

            If Not bSubQty Then Exit Sub


            pObjQatity.SetService(G_objService)
            ' The counts are recomputed only when the bill has a positive sub-quantity ID and that
            ' record loads. The three totals are zeroed first, so repeated calls do not add to
            ' earlier results.
            If lOrderSubQtyID > 0 And pObjQatity.LoadFromDB(lOrderSubQtyID) Then
                pObjQatity.QuantityCount = 0
                pObjQatity.WeightCount = 0
                pObjQatity.VolumnCount = 0
                Rs = G_objService.DB_ExecSelectSQL("Select * from StkCargoDetail Where HBillID=" & lHBLID, False)
                While Not Rs.EOF
                    ' Each stock row linked to the bill adds its sub quantity, weight and volume.
                    ' For rows with 10 and 5 pieces the QuantityCount saved is 15.
                    pObjQatity.QuantityCount = pObjQatity.QuantityCount + G_objService.SB_MyVal(Rs.Fields("StkSubQuantity").Value)
                    pObjQatity.WeightCount = pObjQatity.WeightCount + G_objService.SB_MyVal(Rs.Fields("StkSubWeight").Value)
                    pObjQatity.VolumnCount = pObjQatity.VolumnCount + G_objService.SB_MyVal(Rs.Fields("StkSubVolumn").Value)
                    Rs.MoveNext()
                End While
                Rs.Close()

                ' The quantity object is saved with 1, the bill key and 1; its result is not
                ' checked, so a failed save is not reported by this Sub.
                Call pObjQatity.SaveToDB(1, lHBLID, 1)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies one of five status operations to every bill ID in the comma-separated list. Each ID
    ''' gets one UPDATE in a batch and one operation-log line. After the batch, a stored procedure
    ''' runs per ID, and the account-log statements run only if the batch succeeded.
    ''' </summary>
    Public Function OverHBL(ByVal lOperateType As Integer, ByVal lValue As Integer, ByVal strHBLIDs As String, Optional ByVal strOpDate As String = "1900-01-01") As Boolean
        Dim bResult As Boolean
        Dim dateTransfer As Date
        Dim i As Integer
        Dim lHBLID As Integer
        Dim bChargeAfterStockOut As Boolean
        Dim strSQL As String
        Dim strLogString As String
        Dim strOPString As String

        strSQL = ""
        strLogString = ""
        ' CDate raises an error for a string it cannot read, and nothing here catches it. A date
        ' on or before 1900-01-01, the default, is replaced by Today. For example, "1900-01-01"
        ' gives DateDiff 0, so Today is used.
        dateTransfer = CDate(strOpDate)
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dateTransfer) <= 0 Then
            dateTransfer = Today
        End If

        strHBLIDs = Trim(strHBLIDs)
        ' Only types 1 to 5 are accepted. Type 1 closes bills, 2 settles them, 3 sets the status
        ' to lValue, 4 marks them committed and 5 marks them granted.
        If strHBLIDs = "" Or lOperateType < 1 Or lOperateType > 5 Then
            OverHBL = False
            strErrorMsg = "操作类型错误或者分单号不能为空!"
            Exit Function
        End If

        Select Case lOperateType
            Case 1
                '  清关
                bChargeAfterStockOut = False
                ' When system value 211 is nonzero, closing a bill also marks its stock details
                ' with StkSubStatus 0 as 1. Their out date is the service's current time, not
                ' dateTransfer.
                If Val(G_objService.DB_GetSystemValue(211)) <> 0 Then
                    bChargeAfterStockOut = True
                End If

                For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                    lHBLID = CInt(Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ",")))
                    ' The WHERE clause also requires HBLCloseFlag=0, so a bill closed earlier
                    ' keeps its original date and person. The account log and the procedure call
                    ' are still produced for it.
                    strSQL = strSQL & "Update SvcHBill Set HBLCloseFlag=1,HBLCloseDate='" & Format(dateTransfer, "yyyy-MM-dd HH:mm:ss") _
                                    & "',HBLClosePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where HBLCloseFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf

                    '  封单的时候更新入库明细，同时写日志
                    '  只适用于在入库时计费
                    If bChargeAfterStockOut Then
                        strSQL = strSQL & "Update StkCargoDetail Set StkSubStatus=1,StkOutDate='" & G_objService.SB_GetTimeNow _
                            & "',StkOutPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where StkSubStatus=0 And (HBillID=" & lHBLID & ")" & vbCrLf
                    End If

                    ' 创建日志信息，一次处理
                    strOPString = "HBLClose:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    ' Account-log statements are collected and run once after the batch. Each uses
                    ' this object's codes, not those of bill lHBLID. The value 1 passed here
                    ' stands apart from lValue, which appears only in the log text.
                    strLogString = strLogString & GetAccLogSQL(G_objService, lHBLID, 401, strOPString _
                                        , strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf

                    ' 记录操作记录
                    strOPString = strOPString & " HBLID=" & lHBLID.ToString
                    ' The operation log is written at once, before the UPDATE batch runs. It stays
                    ' written even if the batch later fails.
                    Call G_objService.LG_WriteToLog(strOPString, lOrderBillID)

                Next i

            Case 2
                '  清帐
                For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                    lHBLID = CInt(Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ",")))
                    strSQL = strSQL & "Update SvcHBill Set HBLOverFlag=1,HBLOverDate='" & Format(dateTransfer, "yyyy-MM-dd HH:mm:ss") _
                                    & "',HBLOverPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where HBLOverFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf

                    ' 创建日志信息，一次处理
                    strOPString = "HBLOver:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogString = strLogString & GetAccLogSQL(G_objService, lHBLID, 402, strOPString _
                                , strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf

                    ' 记录操作记录
                    strOPString = strOPString & " HBLID=" & lHBLID.ToString
                    Call G_objService.LG_WriteToLog(strOPString, lOrderBillID)
                Next i

            Case 3

                '  登记状态
                '设计上不需要加负责人

                For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                    lHBLID = CInt(Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ",")))

                    If Val(G_objService.DB_GetSystemValue(15)) > 0 Then
                        ' When system value 15 is positive, the status is set unconditionally.
                        ' Otherwise it is only raised: a bill at 11 moves to 30, but a request for
                        ' 2 leaves it at 11 because 11 < 2 fails.
                        strSQL = strSQL & "Update SvcHBill Set StatusHBillType=" & lValue & " Where (HBillID=" & lHBLID & ")" & vbCrLf
                    Else
                        strSQL = strSQL & "Update SvcHBill Set StatusHBillType=" & lValue & " Where StatusHBillType<" & lValue & " And (HBillID=" & lHBLID & ")" & vbCrLf
                    End If
                    ' 创建日志信息，一次处理
                    strOPString = "HBLStatus:" & G_objService.DB_ConstConvert(False, 94, lValue) & vbCrLf
                    strLogString = strLogString & GetAccLogSQL(G_objService, lHBLID, 403, strOPString _
                                , strBLCode, strMBLCode, strMasterCode, strReferenceCode, lValue, 0, "", "") & vbCrLf

                    ' 记录操作记录
                    strOPString = strOPString & " HBLID=" & lHBLID.ToString
                    Call G_objService.LG_WriteToLog(strOPString, lOrderBillID)
                Next i

            Case 4
                '  交单

                For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                    lHBLID = CInt(Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ",")))
                    strSQL = strSQL & "Update SvcHBill Set CommitFlag=1,CommitDate='" & Format(dateTransfer, "yyyy-MM-dd HH:mm:ss") _
                                    & "',CommitPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where CommitFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf

                    ' 创建日志信息，一次处理
                    strOPString = "HBLCommit:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogString = strLogString & GetAccLogSQL(G_objService, lHBLID, 404, strOPString _
                                , strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf

                    ' 记录操作记录
                    strOPString = strOPString & " HBLID=" & lHBLID.ToString
                    Call G_objService.LG_WriteToLog(strOPString, lOrderBillID)
                Next i

            Case 5
                '  发单

                For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                    lHBLID = CInt(Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ",")))
                    strSQL = strSQL & "Update SvcHBill Set GrantFlag=1,GrantDate='" & Format(dateTransfer, "yyyy-MM-dd HH:mm:ss") _
                                    & "',GrantPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where GrantFlag=0 And (HBillID=" & lHBLID & ")" & vbCrLf

                    ' 创建日志信息，一次处理
                    strOPString = "HBLGrant:" & G_objService.DB_ConstConvert(False, 1, lValue) & vbCrLf
                    strLogString = strLogString & GetAccLogSQL(G_objService, lHBLID, 405, strOPString _
                                , strBLCode, strMBLCode, strMasterCode, strReferenceCode, 1, 0, "", "") & vbCrLf

                    ' 记录操作记录
                    strOPString = strOPString & " HBLID=" & lHBLID.ToString
                    Call G_objService.LG_WriteToLog(strOPString, lOrderBillID)
                Next i
        End Select

        If strSQL <> "" Then
            ' All updates for all IDs run in one DB_ExecUpdateSQL call. The stored procedure with
            ' code 53 and the operation type then runs for each ID whether the batch succeeded or
            ' not.
            bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
            '   更新费用表里相应的费用(用执行存储过程的方式)
            For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
                lHBLID = CInt(Val(G_objService.SB_SeperateGetItem(strHBLIDs, i, ",")))
                Call ExecProcedure(G_objService, 53, lOperateType, lHBLID, -1, "", "")
            Next i

            If bResult Then
                ' The account-log statements run only after a successful batch, and their own
                ' result is ignored. The function returns the batch result, or False when no
                ' statement was built.
                If strLogString <> "" Then
                    G_objService.DB_ExecUpdateSQL(strLogString, False)
                End If
            End If
        Else
            bResult = False
        End If

        OverHBL = bResult
    End Function

End Class
