Imports ADODB

''' <summary>
''' Business object for one row of ConYInOut, holding an in movement and a second set of Out*
''' fields. The status moves from stNew to stObject on load or save, and to stUpdate when a field
''' changes; SaveToDB uses it to choose insert, update or nothing. Saving also links the row to a
''' container line on an order, posts its fees and rebuilds the order's container summary.
''' </summary>
Public Class ConYInOut
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB switches on this value. ClearData, CopyFromDB and a delete of this object's own row
    ''' set stNew, and LoadFromDB or a successful insert or update sets stObject. The move to
    ''' stUpdate happens only through ChangeObjStatus, or through the public ObjStatus setter, which
    ''' accepts any value.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '当前对象状态
    ''' <summary>
    ''' The fixed messages in LoadFromDB, SaveToDB and Delete are assigned with =, which replaces
    ''' any earlier text, and the error handlers then append ErrorToString() with +. ClearData does
    ''' not touch this field, so a message survives a later clear or reload.
    ''' </summary>
    Private strErrorMsg As String '最后一次错误信息
    ' Set on the helper instance inside CheckConTainerUp, so its own save does not link and post again.
    Private bSkipConTainerUp As Boolean

    ''' <summary>
    ''' Stays -1 until the row is stored or loaded. SaveToDB writes DB_GetInsertID's result here
    ''' before checking it, so after a failed insert this holds that zero or negative value while
    ''' the status is still stNew.
    ''' </summary>
    Private lConYInOutID As Integer
    ''' <summary>
    ''' -1 means no in order is linked (see ClearData and CheckConTainerUp).
    ''' </summary>
    Private lOrderBillID As Integer
    Private lConYInnerType As Integer
    Private lConYInOutType As Integer
    Private strConYInOutNote As String
    ''' <summary>
    ''' Matched as an exact text value against SvcOrderContainer.ContainerCode by the searches in
    ''' CheckConTainerUp and CheckConTainerClear, and copied onto any container line that
    ''' CheckConTainerUp creates.
    ''' </summary>
    Private strContainerCode As String
    Private strConInOutCode As String
    Private strCustomerCode As String
    ''' <summary>
    ''' Becomes the FeeObjectNo of the fees posted for this row; OutCustomerNo is stored and
    ''' reloaded but is not read by the fee methods.
    ''' </summary>
    Private strCustomerNo As String
    Private strOwnerNo As String
    Private dtMakingDate As Date
    ''' <summary>
    ''' Copied into MakingPersonNo of every fee that CheckConYInsertFee posts for the row.
    ''' </summary>
    Private strMakingPersonNo As String
    Private lGoodBadStatus As Integer
    Private lFullEmptyStatus As Integer
    Private lInOutDestType As Integer
    Private lImExType As Integer
    ''' <summary>
    ''' Stored and reloaded only; the container-line searches match on VessleName and Voyage, or on
    ''' their Out* counterparts, not on this number.
    ''' </summary>
    Private strVessleNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private strDRCode As String
    Private strBLCode As String
    Private strOrderBillCode As String
    Private strEIRCode As String
    Private strConYInvoCode As String
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private strSalesNo As String
    Private strOpNo As String
    ''' <summary>
    ''' Copied onto the container line that CheckConTainerUp claims in its no-order and in-order
    ''' branches or creates in either branch; a line matched in the out branch keeps the seal it
    ''' already had.
    ''' </summary>
    Private strSealCode As String
    Private strCargoNameC As String
    Private lConChkFlag As Integer
    Private strConChkPersonNo As String
    Private dtConChkDate As Date
    Private strTruckCode As String
    Private strTruckDriver As String
    Private strTruckCompany As String
    ''' <summary>
    ''' First of eight code and amount pairs, Fee1No/cFee1Amout through Fee8No/cFee8Amout. The pairs
    ''' are separate slots: nothing here sums them or looks for a repeated code, so two slots with
    ''' the same code post two fees.
    ''' </summary>
    Private strFee1No As String
    Private cFee1Amout As Decimal
    Private strFee2No As String
    Private cFee2Amout As Decimal
    Private strFee3No As String
    Private cFee3Amout As Decimal
    Private strFee4No As String
    Private cFee4Amout As Decimal
    Private strFee5No As String
    Private cFee5Amout As Decimal
    ''' <summary>
    ''' Sits between the fifth and sixth fee pairs in the field list and in both SQL column lists,
    ''' and takes part in no logic in this class beyond load and save.
    ''' </summary>
    Private lPrcRepairStatus As Integer
    Private lPrcCleanStaus As Integer
    Private strFee6No As String
    Private cFee6Amout As Decimal
    Private strFee7No As String
    Private cFee7Amout As Decimal
    Private strFee8No As String
    Private cFee8Amout As Decimal
    Private strConYLCNo As String
    ''' <summary>
    ''' Used in three places: as an exact match in each CheckConTainerUp search, as the type of a
    ''' line it creates, and as the grouping key that MakeFactConTainerCount counts per bill.
    ''' </summary>
    Private strContainerTypeNo As String
    Private dtInOutDate As Date
    ''' <summary>
    ''' A value of 1 makes CheckConTainerUp search bills with OBLInnerType 300. In the branches that
    ''' record a matched bill, it also decides whether the match is written to OrderBillID or to
    ''' OutOrderBillID.
    ''' </summary>
    Private lInOutStatus As Integer
    Private lOutConYInnerType As Integer
    Private lOutConYInOutType As Integer
    Private strOutConInOutCode As String
    Private dtOutInOutDate As Date
    ''' <summary>
    ''' CheckConTainerUp reads this only through its test for 2, which picks the OBLInnerType filter
    ''' for the container-line search.
    ''' </summary>
    Private lOutConYStatus As Integer
    Private dtOutMakingDate As Date
    Private strOutMakingPersonNo As String
    Private strOutTruckCode As String
    Private strOutTruckDriver As String
    Private strOutTruckCompany As String
    Private strOutConYInvoCode As String
    Private lOutFullEmptyStatus As Integer
    Private lOutGoodBadStatus As Integer
    Private strOutOpNo As String
    Private strOutSealCode As String
    Private strOutCustomerNo As String
    Private strOutCustomerCode As String
    Private strOutOwnerNo As String
    ''' <summary>
    ''' Paired with strOutVoyage in two CheckConTainerUp searches: the branch for a positive
    ''' OutOrderBillID and the branch for OrderBillID = -1. Only the branch for an already set in
    ''' order uses strVessleName and strVoyage instead.
    ''' </summary>
    Private strOutVessleName As String
    Private strOutVoyage As String
    Private strOutDRCode As String
    Private strOutBLCode As String
    Private strOutOrderBillCode As String
    Private strOutEIRCode As String
    Private lOutImExType As Integer
    Private dtShippingDate As Date
    Private dtOutShippingDate As Date
    Private strOutCargoNameC As String
    ''' <summary>
    ''' -1 means no out order is linked. A positive value also switches MakeFactConTainerCount to
    ''' grouping by OutOrderBillID.
    ''' </summary>
    Private lOutOrderBillID As Integer
    Private lOutDestType As Integer
    Private strOutConYInOutNote As String
    ''' <summary>
    ''' Floor, column, row and region are stored and reloaded only; no method here reads them for
    ''' matching, fees or counting.
    ''' </summary>
    Private lConYFloor As Integer
    Private lConYCol As Integer
    Private lConYRow As Integer
    Private strConYRegion As String

    ''' <summary>
    ''' A new object starts cleared and in stNew. The database methods use G_objService, which
    ''' SetService sets.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is kept only when it reports a live connection. Otherwise the previous
    ''' G_objService stays in place and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean '设置联结
        If objSvc.DB_IsConnect Then
            ' The helper instances this class creates internally are each handed this same service
            ' through their own SetService, so they share one connection with the object that
            ' created them.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants '当前状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Rhs As CalvoBex.SysConst.SysObjStatusConstants)
            ' Setting the status directly bypasses ChangeObjStatus. For example, setting stNew on
            ' a loaded object makes the next SaveToDB insert a copy.
            If lObjStatus = Rhs Then Exit Property
            lObjStatus = Rhs
        End Set
    End Property

    ''' <summary>
    ''' strErrorMsg is only ever appended to in this class, so ErrorMessage holds the text of every
    ''' failure since the object was created.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String   '最后一次错误信息
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not mark the object as changed. LoadFromDB, Delete
    ''' and GetUpdateSQL use this ID by default, so changing it points the next update, load or
    ''' delete at another row.
    ''' </summary>
    Public Property ConYInOutID() As Integer
        Get
            ConYInOutID = lConYInOutID
        End Get
        Set(ByVal Rhs As Integer)
            lConYInOutID = Rhs
        End Set
    End Property
    ''' <summary>
    ''' After a save, a positive value here is recounted by MakeFactConTainerCount, and
    ''' CheckConYInsertFee charges fees to this bill. The fee falls back to OutOrderBillID only for
    ''' negative values, so a value of 0 charges bill 0.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Rhs As Integer)
            ' An equal value returns early, so assigning a value the object already holds does not
            ' turn stObject into stUpdate. Every setter below follows this pattern.
            If lOrderBillID = Rhs Then Exit Property
            lOrderBillID = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYInnerType() As Integer
        Get
            ConYInnerType = lConYInnerType
        End Get
        Set(ByVal Rhs As Integer)
            If lConYInnerType = Rhs Then Exit Property
            lConYInnerType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYInOutType() As Integer
        Get
            ConYInOutType = lConYInOutType
        End Get
        Set(ByVal Rhs As Integer)
            If lConYInOutType = Rhs Then Exit Property
            lConYInOutType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYInOutNote() As String
        Get
            ConYInOutNote = strConYInOutNote
        End Get
        Set(ByVal Rhs As String)
            If strConYInOutNote = Rhs Then Exit Property
            strConYInOutNote = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Changing the code on a stored row and saving runs the linking again with the new code, while
    ''' the line claimed under the old code stays claimed; in this class only Delete frees a line.
    ''' </summary>
    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Rhs As String)
            If strContainerCode = Rhs Then Exit Property
            strContainerCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConInOutCode() As String
        Get
            ConInOutCode = strConInOutCode
        End Get
        Set(ByVal Rhs As String)
            If strConInOutCode = Rhs Then Exit Property
            strConInOutCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Rhs As String)
            If strCustomerCode = Rhs Then Exit Property
            strCustomerCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Rhs As String)
            If strCustomerNo = Rhs Then Exit Property
            strCustomerNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OwnerNo() As String
        Get
            OwnerNo = strOwnerNo
        End Get
        Set(ByVal Rhs As String)
            If strOwnerNo = Rhs Then Exit Property
            strOwnerNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtMakingDate = Rhs Then Exit Property
            dtMakingDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Rhs As String)
            If strMakingPersonNo = Rhs Then Exit Property
            strMakingPersonNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property GoodBadStatus() As Integer
        Get
            GoodBadStatus = lGoodBadStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lGoodBadStatus = Rhs Then Exit Property
            lGoodBadStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property FullEmptyStatus() As Integer
        Get
            FullEmptyStatus = lFullEmptyStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lFullEmptyStatus = Rhs Then Exit Property
            lFullEmptyStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property InOutDestType() As Integer
        Get
            InOutDestType = lInOutDestType
        End Get
        Set(ByVal Rhs As Integer)
            If lInOutDestType = Rhs Then Exit Property
            lInOutDestType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Rhs As Integer)
            If lImExType = Rhs Then Exit Property
            lImExType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property VessleNo() As String
        Get
            VessleNo = strVessleNo
        End Get
        Set(ByVal Rhs As String)
            If strVessleNo = Rhs Then Exit Property
            strVessleNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Matched against SvcOrderBill.VessleName only in the CheckConTainerUp search for an in order
    ''' that is already set, which runs when OutOrderBillID is not positive and OrderBillID is not
    ''' -1.
    ''' </summary>
    Public Property VessleName() As String
        Get
            VessleName = strVessleName
        End Get
        Set(ByVal Rhs As String)
            If strVessleName = Rhs Then Exit Property
            strVessleName = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Used with VessleName in that same search; both must equal the bill's values as text.
    ''' </summary>
    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Rhs As String)
            If strVoyage = Rhs Then Exit Property
            strVoyage = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property DRCode() As String
        Get
            DRCode = strDRCode
        End Get
        Set(ByVal Rhs As String)
            If strDRCode = Rhs Then Exit Property
            strDRCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property BLCode() As String
        Get
            BLCode = strBLCode
        End Get
        Set(ByVal Rhs As String)
            If strBLCode = Rhs Then Exit Property
            strBLCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' CheckConTainerUp overwrites this with the matched bill's code in the no-order branch, and in
    ''' the in-order branch when InOutStatus is 1.
    ''' </summary>
    Public Property OrderBillCode() As String
        Get
            OrderBillCode = strOrderBillCode
        End Get
        Set(ByVal Rhs As String)
            If strOrderBillCode = Rhs Then Exit Property
            strOrderBillCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property EIRCode() As String
        Get
            EIRCode = strEIRCode
        End Get
        Set(ByVal Rhs As String)
            If strEIRCode = Rhs Then Exit Property
            strEIRCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYInvoCode() As String
        Get
            ConYInvoCode = strConYInvoCode
        End Get
        Set(ByVal Rhs As String)
            If strConYInvoCode = Rhs Then Exit Property
            strConYInvoCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Rhs As String)
            If strDepartmentNo = Rhs Then Exit Property
            strDepartmentNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Rhs As String)
            If strSectionNo = Rhs Then Exit Property
            strSectionNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
        End Get
        Set(ByVal Rhs As String)
            If strSalesNo = Rhs Then Exit Property
            strSalesNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OpNo() As String
        Get
            OpNo = strOpNo
        End Get
        Set(ByVal Rhs As String)
            If strOpNo = Rhs Then Exit Property
            strOpNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property SealCode() As String
        Get
            SealCode = strSealCode
        End Get
        Set(ByVal Rhs As String)
            If strSealCode = Rhs Then Exit Property
            strSealCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property CargoNameC() As String
        Get
            CargoNameC = strCargoNameC
        End Get
        Set(ByVal Rhs As String)
            If strCargoNameC = Rhs Then Exit Property
            strCargoNameC = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConChkFlag() As Integer
        Get
            ConChkFlag = lConChkFlag
        End Get
        Set(ByVal Rhs As Integer)
            If lConChkFlag = Rhs Then Exit Property
            lConChkFlag = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConChkPersonNo() As String
        Get
            ConChkPersonNo = strConChkPersonNo
        End Get
        Set(ByVal Rhs As String)
            If strConChkPersonNo = Rhs Then Exit Property
            strConChkPersonNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConChkDate() As DateTime
        Get
            ConChkDate = dtConChkDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtConChkDate = Rhs Then Exit Property
            dtConChkDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal Rhs As String)
            If strTruckCode = Rhs Then Exit Property
            strTruckCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property TruckDriver() As String
        Get
            TruckDriver = strTruckDriver
        End Get
        Set(ByVal Rhs As String)
            If strTruckDriver = Rhs Then Exit Property
            strTruckDriver = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property TruckCompany() As String
        Get
            TruckCompany = strTruckCompany
        End Get
        Set(ByVal Rhs As String)
            If strTruckCompany = Rhs Then Exit Property
            strTruckCompany = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Changing any slot on a stored row and saving posts every filled slot again, because
    ''' CheckConYFeeNo walks all eight slots after each update, not just the one that changed.
    ''' </summary>
    Public Property Fee1No() As String
        Get
            Fee1No = strFee1No
        End Get
        Set(ByVal Rhs As String)
            If strFee1No = Rhs Then Exit Property
            strFee1No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee1Amout() As Decimal
        Get
            Fee1Amout = cFee1Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee1Amout = Rhs Then Exit Property
            cFee1Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee2No() As String
        Get
            Fee2No = strFee2No
        End Get
        Set(ByVal Rhs As String)
            If strFee2No = Rhs Then Exit Property
            strFee2No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee2Amout() As Decimal
        Get
            Fee2Amout = cFee2Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee2Amout = Rhs Then Exit Property
            cFee2Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee3No() As String
        Get
            Fee3No = strFee3No
        End Get
        Set(ByVal Rhs As String)
            If strFee3No = Rhs Then Exit Property
            strFee3No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee3Amout() As Decimal
        Get
            Fee3Amout = cFee3Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee3Amout = Rhs Then Exit Property
            cFee3Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee4No() As String
        Get
            Fee4No = strFee4No
        End Get
        Set(ByVal Rhs As String)
            If strFee4No = Rhs Then Exit Property
            strFee4No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee4Amout() As Decimal
        Get
            Fee4Amout = cFee4Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee4Amout = Rhs Then Exit Property
            cFee4Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee5No() As String
        Get
            Fee5No = strFee5No
        End Get
        Set(ByVal Rhs As String)
            If strFee5No = Rhs Then Exit Property
            strFee5No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee5Amout() As Decimal
        Get
            Fee5Amout = cFee5Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee5Amout = Rhs Then Exit Property
            cFee5Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property PrcRepairStatus() As Integer
        Get
            PrcRepairStatus = lPrcRepairStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lPrcRepairStatus = Rhs Then Exit Property
            lPrcRepairStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property PrcCleanStaus() As Integer
        Get
            PrcCleanStaus = lPrcCleanStaus
        End Get
        Set(ByVal Rhs As Integer)
            If lPrcCleanStaus = Rhs Then Exit Property
            lPrcCleanStaus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee6No() As String
        Get
            Fee6No = strFee6No
        End Get
        Set(ByVal Rhs As String)
            If strFee6No = Rhs Then Exit Property
            strFee6No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee6Amout() As Decimal
        Get
            Fee6Amout = cFee6Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee6Amout = Rhs Then Exit Property
            cFee6Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee7No() As String
        Get
            Fee7No = strFee7No
        End Get
        Set(ByVal Rhs As String)
            If strFee7No = Rhs Then Exit Property
            strFee7No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee7Amout() As Decimal
        Get
            Fee7Amout = cFee7Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee7Amout = Rhs Then Exit Property
            cFee7Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee8No() As String
        Get
            Fee8No = strFee8No
        End Get
        Set(ByVal Rhs As String)
            If strFee8No = Rhs Then Exit Property
            strFee8No = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property Fee8Amout() As Decimal
        Get
            Fee8Amout = cFee8Amout
        End Get
        Set(ByVal Rhs As Decimal)
            If cFee8Amout = Rhs Then Exit Property
            cFee8Amout = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYLCNo() As String
        Get
            ConYLCNo = strConYLCNo
        End Get
        Set(ByVal Rhs As String)
            If strConYLCNo = Rhs Then Exit Property
            strConYLCNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Rhs As String)
            If strContainerTypeNo = Rhs Then Exit Property
            strContainerTypeNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property InOutDate() As DateTime
        Get
            InOutDate = dtInOutDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtInOutDate = Rhs Then Exit Property
            dtInOutDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' CheckConTainerUp treats every value other than 1 alike: where it records a matched bill, the
    ''' bill goes to OutOrderBillID.
    ''' </summary>
    Public Property InOutStatus() As Integer
        Get
            InOutStatus = lInOutStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lInOutStatus = Rhs Then Exit Property
            lInOutStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutConYInnerType() As Integer
        Get
            OutConYInnerType = lOutConYInnerType
        End Get
        Set(ByVal Rhs As Integer)
            If lOutConYInnerType = Rhs Then Exit Property
            lOutConYInnerType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutConYInOutType() As Integer
        Get
            OutConYInOutType = lOutConYInOutType
        End Get
        Set(ByVal Rhs As Integer)
            If lOutConYInOutType = Rhs Then Exit Property
            lOutConYInOutType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutConInOutCode() As String
        Get
            OutConInOutCode = strOutConInOutCode
        End Get
        Set(ByVal Rhs As String)
            If strOutConInOutCode = Rhs Then Exit Property
            strOutConInOutCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutInOutDate() As DateTime
        Get
            OutInOutDate = dtOutInOutDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtOutInOutDate = Rhs Then Exit Property
            dtOutInOutDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutConYStatus() As Integer
        Get
            OutConYStatus = lOutConYStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lOutConYStatus = Rhs Then Exit Property
            lOutConYStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutMakingDate() As DateTime
        Get
            OutMakingDate = dtOutMakingDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtOutMakingDate = Rhs Then Exit Property
            dtOutMakingDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutMakingPersonNo() As String
        Get
            OutMakingPersonNo = strOutMakingPersonNo
        End Get
        Set(ByVal Rhs As String)
            If strOutMakingPersonNo = Rhs Then Exit Property
            strOutMakingPersonNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutTruckCode() As String
        Get
            OutTruckCode = strOutTruckCode
        End Get
        Set(ByVal Rhs As String)
            If strOutTruckCode = Rhs Then Exit Property
            strOutTruckCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutTruckDriver() As String
        Get
            OutTruckDriver = strOutTruckDriver
        End Get
        Set(ByVal Rhs As String)
            If strOutTruckDriver = Rhs Then Exit Property
            strOutTruckDriver = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutTruckCompany() As String
        Get
            OutTruckCompany = strOutTruckCompany
        End Get
        Set(ByVal Rhs As String)
            If strOutTruckCompany = Rhs Then Exit Property
            strOutTruckCompany = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutConYInvoCode() As String
        Get
            OutConYInvoCode = strOutConYInvoCode
        End Get
        Set(ByVal Rhs As String)
            If strOutConYInvoCode = Rhs Then Exit Property
            strOutConYInvoCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutFullEmptyStatus() As Integer
        Get
            OutFullEmptyStatus = lOutFullEmptyStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lOutFullEmptyStatus = Rhs Then Exit Property
            lOutFullEmptyStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutGoodBadStatus() As Integer
        Get
            OutGoodBadStatus = lOutGoodBadStatus
        End Get
        Set(ByVal Rhs As Integer)
            If lOutGoodBadStatus = Rhs Then Exit Property
            lOutGoodBadStatus = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutOpNo() As String
        Get
            OutOpNo = strOutOpNo
        End Get
        Set(ByVal Rhs As String)
            If strOutOpNo = Rhs Then Exit Property
            strOutOpNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutSealCode() As String
        Get
            OutSealCode = strOutSealCode
        End Get
        Set(ByVal Rhs As String)
            If strOutSealCode = Rhs Then Exit Property
            strOutSealCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutCustomerNo() As String
        Get
            OutCustomerNo = strOutCustomerNo
        End Get
        Set(ByVal Rhs As String)
            If strOutCustomerNo = Rhs Then Exit Property
            strOutCustomerNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutCustomerCode() As String
        Get
            OutCustomerCode = strOutCustomerCode
        End Get
        Set(ByVal Rhs As String)
            If strOutCustomerCode = Rhs Then Exit Property
            strOutCustomerCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutOwnerNo() As String
        Get
            OutOwnerNo = strOutOwnerNo
        End Get
        Set(ByVal Rhs As String)
            If strOutOwnerNo = Rhs Then Exit Property
            strOutOwnerNo = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutVessleName() As String
        Get
            OutVessleName = strOutVessleName
        End Get
        Set(ByVal Rhs As String)
            If strOutVessleName = Rhs Then Exit Property
            strOutVessleName = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutVoyage() As String
        Get
            OutVoyage = strOutVoyage
        End Get
        Set(ByVal Rhs As String)
            If strOutVoyage = Rhs Then Exit Property
            strOutVoyage = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutDRCode() As String
        Get
            OutDRCode = strOutDRCode
        End Get
        Set(ByVal Rhs As String)
            If strOutDRCode = Rhs Then Exit Property
            strOutDRCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutBLCode() As String
        Get
            OutBLCode = strOutBLCode
        End Get
        Set(ByVal Rhs As String)
            If strOutBLCode = Rhs Then Exit Property
            strOutBLCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' CheckConTainerUp writes a matched bill's code into OrderBillCode, not here, even when it
    ''' stores that bill as OutOrderBillID.
    ''' </summary>
    Public Property OutOrderBillCode() As String
        Get
            OutOrderBillCode = strOutOrderBillCode
        End Get
        Set(ByVal Rhs As String)
            If strOutOrderBillCode = Rhs Then Exit Property
            strOutOrderBillCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutEIRCode() As String
        Get
            OutEIRCode = strOutEIRCode
        End Get
        Set(ByVal Rhs As String)
            If strOutEIRCode = Rhs Then Exit Property
            strOutEIRCode = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutImExType() As Integer
        Get
            OutImExType = lOutImExType
        End Get
        Set(ByVal Rhs As Integer)
            If lOutImExType = Rhs Then Exit Property
            lOutImExType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ShippingDate() As DateTime
        Get
            ShippingDate = dtShippingDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtShippingDate = Rhs Then Exit Property
            dtShippingDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutShippingDate() As DateTime
        Get
            OutShippingDate = dtOutShippingDate
        End Get
        Set(ByVal Rhs As DateTime)
            If dtOutShippingDate = Rhs Then Exit Property
            dtOutShippingDate = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutCargoNameC() As String
        Get
            OutCargoNameC = strOutCargoNameC
        End Get
        Set(ByVal Rhs As String)
            If strOutCargoNameC = Rhs Then Exit Property
            strOutCargoNameC = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' A positive value takes precedence in CheckConTainerUp. Its branch runs even when OrderBillID
    ''' is also set, and that branch writes nothing back to the row.
    ''' </summary>
    Public Property OutOrderBillID() As Integer
        Get
            OutOrderBillID = lOutOrderBillID
        End Get
        Set(ByVal Rhs As Integer)
            If lOutOrderBillID = Rhs Then Exit Property
            lOutOrderBillID = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutDestType() As Integer
        Get
            OutDestType = lOutDestType
        End Get
        Set(ByVal Rhs As Integer)
            If lOutDestType = Rhs Then Exit Property
            lOutDestType = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property OutConYInOutNote() As String
        Get
            OutConYInOutNote = strOutConYInOutNote
        End Get
        Set(ByVal Rhs As String)
            If strOutConYInOutNote = Rhs Then Exit Property
            strOutConYInOutNote = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYFloor() As Integer
        Get
            ConYFloor = lConYFloor
        End Get
        Set(ByVal Rhs As Integer)
            If lConYFloor = Rhs Then Exit Property
            lConYFloor = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYCol() As Integer
        Get
            ConYCol = lConYCol
        End Get
        Set(ByVal Rhs As Integer)
            If lConYCol = Rhs Then Exit Property
            lConYCol = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYRow() As Integer
        Get
            ConYRow = lConYRow
        End Get
        Set(ByVal Rhs As Integer)
            If lConYRow = Rhs Then Exit Property
            lConYRow = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    Public Property ConYRegion() As String
        Get
            ConYRegion = strConYRegion
        End Get
        Set(ByVal Rhs As String)
            If strConYRegion = Rhs Then Exit Property
            strConYRegion = Rhs : Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Loads by lKey, or by the current ID when lKey is omitted. On success the fields, the ID and
    ''' status stObject all come from the stored row. A failure after the key check clears the
    ''' object, so a failed load also discards whatever it held before.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean   '从数据库加载
        On Error GoTo L1
        ' A key of 0 is accepted; only negative keys are rejected. A negative key returns False
        ' without touching the fields or the message.
        If lKey < 0 Then lKey = lConYInOutID
        If lKey < 0 Then Exit Function
        ' The result stays False on every path that does not reach the success assignment below.
        LoadFromDB = False
        ' The connection is tested on every load, so a service that dropped after SetService also
        ' ends in L1 and clears the object.
        If G_objService.DB_IsConnect Then
            ' Any failure from here on goes to L1. There, ClearData wipes every field, so unsaved
            ' edits are lost and the object goes back to stNew with ID -1.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            ' The ID is stored only after the row was found. The status then becomes stObject, so
            ' later setter calls mark it stUpdate.
            lConYInOutID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stObject
        Exit Function
L1:
        Call ClearData()
        ' Any fixed message set above is kept, and ErrorToString() is appended after it.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row, so the next SaveToDB inserts a new
    ''' row. If the row is already loaded and unchanged, the fields are reused without a reload.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' An omitted key means the current row. With unsaved edits (stUpdate), the same key does
        ' not take the shortcut below, so the stored row is reloaded and those edits are replaced.
        If lKey < 0 Then lKey = lConYInOutID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lConYInOutID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stObject Then
            ' As on the reload path, the ID drops to -1; the insert assigns the real ID.
            lConYInOutID = -1
            ' stNew also shields the copy from ChangeObjStatus, so edits made before saving keep
            ' it an insert.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' -1 marks the copy as not yet stored; the insert assigns the real ID.
            lConYInOutID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stNew
            CopyFromDB = True
        Else
            ' On this path LoadFromDB has already cleared the fields and recorded its message, so
            ' a failed copy leaves an empty stNew object rather than the earlier contents.
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' On success the fields are reloaded from the stored row, so values that the linking step
    ''' wrote through its helper instance, such as an order ID or OrderBillCode, appear on this
    ''' object once the call returns.
    ''' </summary>
    Public Function SaveToDB() As Boolean    '保存数据
        Dim strSQL As String
        On Error GoTo L2
        ' Tested before the status switch, so even an unchanged stObject fails when the connection
        ' is gone.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        ' stNew inserts, and stUpdate rewrites the row named by lConYInOutID. stObject has nothing
        ' to write and succeeds. stDeleted or any other status fails.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.stNew
                ' The insert is built from the current fields, including any order IDs the caller
                ' set, and CheckConTainerUp then works from those stored values.
                strSQL = Me.GetInsertSQL()
                ' The ID field is overwritten before the check below, so a failed insert leaves
                ' its result here while the status stays stNew, and the next save tries another
                ' insert.
                lConYInOutID = G_objService.DB_GetInsertID(strSQL, False)
                ' A zero or negative ID from DB_GetInsertID is treated as a failed insert.
                If lConYInOutID > 0 Then
                    ' This runs after the insert because CheckConTainerUp reloads the row by the
                    ' ID the insert just returned.
                    Call CheckConTainerUp(lConYInOutID)
                    ' Its result is not used; SaveToDB reports success once the write and the
                    ' linking step have run.
                    Call LoadDataFromDB(lConYInOutID)
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stObject
                    SaveToDB = True
                    ' Both order IDs use -1 for "none" (see ClearData), so only positive IDs get
                    ' their summary rebuilt. These are the stored values, reloaded after
                    ' CheckConTainerUp may have written a link to the row.
                    If lOrderBillID > 0 Then
                        ' MakeFactConTainerCount picks its branch from this instance's
                        ' lOutOrderBillID. When both order IDs hold the same value, both calls
                        ' therefore count by OutOrderBillID.
                        Call MakeFactConTainerCount(lOrderBillID)
                    End If
                    If lOutOrderBillID > 0 Then
                        Call MakeFactConTainerCount(lOutOrderBillID)
                    End If
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L2
                End If

            Case CalvoBex.SysConst.SysObjStatusConstants.stUpdate
                strSQL = Me.GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' Set before the linking step, so an error raised inside that step leaves the
                    ' object at stObject even though the row itself was already rewritten.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stObject
                    ' An update of a row that already holds a claimed line searches again, and
                    ' nothing releases the earlier claim first.
                    Call CheckConTainerUp(lConYInOutID)
                    Call LoadDataFromDB(lConYInOutID)
                    SaveToDB = True
                    If lOrderBillID > 0 Then
                        Call MakeFactConTainerCount(lOrderBillID)
                    End If
                    If lOutOrderBillID > 0 Then
                        Call MakeFactConTainerCount(lOutOrderBillID)
                    End If
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L2
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.stObject
                ' No write happens, so neither the linking step nor the fee posting runs for an
                ' unchanged object.
                SaveToDB = True
            Case Else
                ' stDeleted lands here; in this class it can be set only through the ObjStatus
                ' setter.
                strErrorMsg = "当前对象状态错误!"
                GoTo L2
        End Select
        Exit Function
L2:
        ' Errors raised in CheckConTainerUp or MakeFactConTainerCount also arrive here, after the
        ' row was already written, so False does not by itself mean the row is unchanged.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by lKey, or by the current ID when lKey is omitted. The steps run in this order:
    ''' free the claimed container line, delete the row, recount the order summary, clear the
    ''' fields when lKey is this object's own row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' These hold the deleted row's order IDs, read before the row disappears, so the recount
        ' below can still find the bills.
        Dim lOldOBLID As Integer
        Dim lOldOutOBLID As Integer
        ' A separate instance reads the old values, and the recount later runs on it so that it
        ' uses the deleted row's lOutOrderBillID.
        Dim objOld As New ConYInOut
        Dim strSQL As String
        On Error GoTo L1
        ' An omitted key deletes this object's own row, which also leads to the status change and
        ' ClearData further down.
        If lKey < 0 Then lKey = lConYInOutID
        If lKey < 0 Then
            ' A negative key fails with this message before any database call.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' This must run before the Delete. CheckConTainerClear reloads the row by lKey to find
            ' the container line that was claimed for it, and that row is gone afterwards.
            Call CheckConTainerClear(lKey)
            ' The orders to recount are read from the stored row named by lKey.
            objOld.SetService(G_objService)
            ' A failed load leaves objOld cleared with both order IDs at -1, so no bill is
            ' recounted after the delete.
            objOld.LoadFromDB(lKey)
            lOldOBLID = objOld.OrderBillID
            lOldOutOBLID = objOld.OutOrderBillID
            ' lKey is an Integer, so it is concatenated as a number without quotes.
            strSQL = "Delete From ConYInOut Where ConYInOutID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only the status changes here; ClearData at the end then resets the ID and all
                ' fields.
                If lKey = lConYInOutID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stNew
                If lOldOBLID > 0 Then
                    ' Runs after the Delete, so the removed row no longer counts. With in and out
                    ' order both set to the same ID, both calls take the OutOrderBillID branch,
                    ' because objOld's lOutOrderBillID equals that ID.
                    Call objOld.MakeFactConTainerCount(lOldOBLID)
                End If
                If lOldOutOBLID > 0 Then
                    Call objOld.MakeFactConTainerCount(lOldOutOBLID)
                End If
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' The line freed by CheckConTainerClear stays free on this path even though the
                ' row was not deleted.
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only this object's own row being deleted clears it.
        If lKey = lConYInOutID Then Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills every field except lConYInOutID from the row with key lKey; the caller sets the ID. A
    ''' missing row gives False and adds no message. The columns read here must stay in step with
    ''' those written by GetInsertSQL and GetUpdateSQL.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' The recordset is closed on both the found and not-found paths, and by the handler when
        ' an error left it open.
        Dim recData As Recordset
        On Error GoTo L0
        ' The key is concatenated as a number. Select * means every column name read below must
        ' exist in the table; an unknown name makes Fields() raise, and the handler returns False.
        recData = G_objService.DB_ExecSelectSQL("Select * From ConYInOut Where ConYInOutID = " & lKey, False)
        If recData.EOF Then '如果找不到记录，则返回假
            LoadDataFromDB = False
            ' Closed here because this path exits before L0 and never reaches the handler's Close.
            recData.Close()
            Exit Function
        End If
        ' True is set before the reads. An error partway through goes to L0, which sets False
        ' again, but the fields assigned before the error keep their new values.
        LoadDataFromDB = True
        ' Fields are assigned directly rather than through the setters, so loading does not move
        ' the status. Numbers pass through SB_MyVal, text through SB_MyTrim and dates through
        ' DB_MyDate.
        lOrderBillID = G_objService.SB_MyVal(recData.Fields("OrderBillID").Value)
        lConYInnerType = G_objService.SB_MyVal(recData.Fields("ConYInnerType").Value)
        lConYInOutType = G_objService.SB_MyVal(recData.Fields("ConYInOutType").Value)
        strConYInOutNote = G_objService.SB_MyTrim(recData.Fields("ConYInOutNote").Value)
        strContainerCode = G_objService.SB_MyTrim(recData.Fields("ContainerCode").Value)
        strConInOutCode = G_objService.SB_MyTrim(recData.Fields("ConInOutCode").Value)
        strCustomerCode = G_objService.SB_MyTrim(recData.Fields("CustomerCode").Value)
        strCustomerNo = G_objService.SB_MyTrim(recData.Fields("CustomerNo").Value)
        strOwnerNo = G_objService.SB_MyTrim(recData.Fields("OwnerNo").Value)
        dtMakingDate = G_objService.DB_MyDate(recData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(recData.Fields("MakingPersonNo").Value)
        lGoodBadStatus = G_objService.SB_MyVal(recData.Fields("GoodBadStatus").Value)
        lFullEmptyStatus = G_objService.SB_MyVal(recData.Fields("FullEmptyStatus").Value)
        lInOutDestType = G_objService.SB_MyVal(recData.Fields("InOutDestType").Value)
        lImExType = G_objService.SB_MyVal(recData.Fields("ImExType").Value)
        strVessleNo = G_objService.SB_MyTrim(recData.Fields("VessleNo").Value)
        strVessleName = G_objService.SB_MyTrim(recData.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(recData.Fields("Voyage").Value)
        strDRCode = G_objService.SB_MyTrim(recData.Fields("DRCode").Value)
        strBLCode = G_objService.SB_MyTrim(recData.Fields("BLCode").Value)
        strOrderBillCode = G_objService.SB_MyTrim(recData.Fields("OrderBillCode").Value)
        strEIRCode = G_objService.SB_MyTrim(recData.Fields("EIRCode").Value)
        strConYInvoCode = G_objService.SB_MyTrim(recData.Fields("ConYInvoCode").Value)
        strDepartmentNo = G_objService.SB_MyTrim(recData.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(recData.Fields("SectionNo").Value)
        strSalesNo = G_objService.SB_MyTrim(recData.Fields("SalesNo").Value)
        strOpNo = G_objService.SB_MyTrim(recData.Fields("OpNo").Value)
        strSealCode = G_objService.SB_MyTrim(recData.Fields("SealCode").Value)
        strCargoNameC = G_objService.SB_MyTrim(recData.Fields("CargoNameC").Value)
        lConChkFlag = G_objService.SB_MyVal(recData.Fields("ConChkFlag").Value)
        strConChkPersonNo = G_objService.SB_MyTrim(recData.Fields("ConChkPersonNo").Value)
        dtConChkDate = G_objService.DB_MyDate(recData.Fields("ConChkDate").Value)
        strTruckCode = G_objService.SB_MyTrim(recData.Fields("TruckCode").Value)
        strTruckDriver = G_objService.SB_MyTrim(recData.Fields("TruckDriver").Value)
        strTruckCompany = G_objService.SB_MyTrim(recData.Fields("TruckCompany").Value)
        strFee1No = G_objService.SB_MyTrim(recData.Fields("Fee1No").Value)
        ' Amounts pass through SB_MyVal like the integer columns, and the result is then stored in
        ' a Decimal field.
        cFee1Amout = G_objService.SB_MyVal(recData.Fields("Fee1Amout").Value)
        strFee2No = G_objService.SB_MyTrim(recData.Fields("Fee2No").Value)
        cFee2Amout = G_objService.SB_MyVal(recData.Fields("Fee2Amout").Value)
        strFee3No = G_objService.SB_MyTrim(recData.Fields("Fee3No").Value)
        cFee3Amout = G_objService.SB_MyVal(recData.Fields("Fee3Amout").Value)
        strFee4No = G_objService.SB_MyTrim(recData.Fields("Fee4No").Value)
        cFee4Amout = G_objService.SB_MyVal(recData.Fields("Fee4Amout").Value)
        strFee5No = G_objService.SB_MyTrim(recData.Fields("Fee5No").Value)
        cFee5Amout = G_objService.SB_MyVal(recData.Fields("Fee5Amout").Value)
        lPrcRepairStatus = G_objService.SB_MyVal(recData.Fields("PrcRepairStatus").Value)
        lPrcCleanStaus = G_objService.SB_MyVal(recData.Fields("PrcCleanStaus").Value)
        strFee6No = G_objService.SB_MyTrim(recData.Fields("Fee6No").Value)
        cFee6Amout = G_objService.SB_MyVal(recData.Fields("Fee6Amout").Value)
        strFee7No = G_objService.SB_MyTrim(recData.Fields("Fee7No").Value)
        cFee7Amout = G_objService.SB_MyVal(recData.Fields("Fee7Amout").Value)
        strFee8No = G_objService.SB_MyTrim(recData.Fields("Fee8No").Value)
        cFee8Amout = G_objService.SB_MyVal(recData.Fields("Fee8Amout").Value)
        strConYLCNo = G_objService.SB_MyTrim(recData.Fields("ConYLCNo").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(recData.Fields("ContainerTypeNo").Value)
        dtInOutDate = G_objService.DB_MyDate(recData.Fields("InOutDate").Value)
        lInOutStatus = G_objService.SB_MyVal(recData.Fields("InOutStatus").Value)
        lOutConYInnerType = G_objService.SB_MyVal(recData.Fields("OutConYInnerType").Value)
        lOutConYInOutType = G_objService.SB_MyVal(recData.Fields("OutConYInOutType").Value)
        strOutConInOutCode = G_objService.SB_MyTrim(recData.Fields("OutConInOutCode").Value)
        dtOutInOutDate = G_objService.DB_MyDate(recData.Fields("OutInOutDate").Value)
        lOutConYStatus = G_objService.SB_MyVal(recData.Fields("OutConYStatus").Value)
        dtOutMakingDate = G_objService.DB_MyDate(recData.Fields("OutMakingDate").Value)
        strOutMakingPersonNo = G_objService.SB_MyTrim(recData.Fields("OutMakingPersonNo").Value)
        strOutTruckCode = G_objService.SB_MyTrim(recData.Fields("OutTruckCode").Value)
        strOutTruckDriver = G_objService.SB_MyTrim(recData.Fields("OutTruckDriver").Value)
        strOutTruckCompany = G_objService.SB_MyTrim(recData.Fields("OutTruckCompany").Value)
        strOutConYInvoCode = G_objService.SB_MyTrim(recData.Fields("OutConYInvoCode").Value)
        lOutFullEmptyStatus = G_objService.SB_MyVal(recData.Fields("OutFullEmptyStatus").Value)
        lOutGoodBadStatus = G_objService.SB_MyVal(recData.Fields("OutGoodBadStatus").Value)
        strOutOpNo = G_objService.SB_MyTrim(recData.Fields("OutOpNo").Value)
        strOutSealCode = G_objService.SB_MyTrim(recData.Fields("OutSealCode").Value)
        strOutCustomerNo = G_objService.SB_MyTrim(recData.Fields("OutCustomerNo").Value)
        strOutCustomerCode = G_objService.SB_MyTrim(recData.Fields("OutCustomerCode").Value)
        strOutOwnerNo = G_objService.SB_MyTrim(recData.Fields("OutOwnerNo").Value)
        strOutVessleName = G_objService.SB_MyTrim(recData.Fields("OutVessleName").Value)
        strOutVoyage = G_objService.SB_MyTrim(recData.Fields("OutVoyage").Value)
        strOutDRCode = G_objService.SB_MyTrim(recData.Fields("OutDRCode").Value)
        strOutBLCode = G_objService.SB_MyTrim(recData.Fields("OutBLCode").Value)
        strOutOrderBillCode = G_objService.SB_MyTrim(recData.Fields("OutOrderBillCode").Value)
        strOutEIRCode = G_objService.SB_MyTrim(recData.Fields("OutEIRCode").Value)
        lOutImExType = G_objService.SB_MyVal(recData.Fields("OutImExType").Value)
        dtShippingDate = G_objService.DB_MyDate(recData.Fields("ShippingDate").Value)
        dtOutShippingDate = G_objService.DB_MyDate(recData.Fields("OutShippingDate").Value)
        strOutCargoNameC = G_objService.SB_MyTrim(recData.Fields("OutCargoNameC").Value)
        ' Elsewhere in this class only a positive value here counts as a linked out order, so a
        ' stored 0 is treated like -1 by SaveToDB, MakeFactConTainerCount and CheckConTainerUp.
        lOutOrderBillID = G_objService.SB_MyVal(recData.Fields("OutOrderBillID").Value)
        lOutDestType = G_objService.SB_MyVal(recData.Fields("OutDestType").Value)
        strOutConYInOutNote = G_objService.SB_MyTrim(recData.Fields("OutConYInOutNote").Value)
        lConYFloor = G_objService.SB_MyVal(recData.Fields("ConYFloor").Value)
        lConYCol = G_objService.SB_MyVal(recData.Fields("ConYCol").Value)
        lConYRow = G_objService.SB_MyVal(recData.Fields("ConYRow").Value)
        strConYRegion = G_objService.SB_MyTrim(recData.Fields("ConYRegion").Value)
        recData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
        ' recData is still Nothing when DB_ExecSelectSQL itself failed, which is why it is tested
        ' before Close.
        If Not recData Is Nothing AndAlso recData.State = ADODB.ObjectStateEnum.adStateOpen Then recData.Close()
    End Function

    ''' <summary>
    ''' Rewrites every column of the row named by lConYInOutID, not only the changed ones. String
    ''' values go through SB_FormatSQLString before being quoted, and new text columns should do the
    ''' same. Dates are written as "yyyy-MM-dd HH:mm:ss" text, so an unset date from ClearData is
    ''' stored as "1900-01-01 00:00:00", not NULL.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Integer and Decimal fields are concatenated without quotes, using Visual Basic's default
        ' conversion to text.
        strSQL = "Update ConYInOut Set "
        ' A -1 from ClearData is written as -1, so the stored row keeps the no-order marker that
        ' CheckConTainerUp tests for.
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "ConYInnerType=" & lConYInnerType & ","
        strSQL = strSQL & "ConYInOutType=" & lConYInOutType & ","
        strSQL = strSQL & "ConYInOutNote='" & G_objService.SB_FormatSQLString(strConYInOutNote) & "',"
        strSQL = strSQL & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "ConInOutCode='" & G_objService.SB_FormatSQLString(strConInOutCode) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "OwnerNo='" & G_objService.SB_FormatSQLString(strOwnerNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "GoodBadStatus=" & lGoodBadStatus & ","
        strSQL = strSQL & "FullEmptyStatus=" & lFullEmptyStatus & ","
        strSQL = strSQL & "InOutDestType=" & lInOutDestType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "OrderBillCode='" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "EIRCode='" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & "ConYInvoCode='" & G_objService.SB_FormatSQLString(strConYInvoCode) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "OpNo='" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "SealCode='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL = strSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "ConChkFlag=" & lConChkFlag & ","
        strSQL = strSQL & "ConChkPersonNo='" & G_objService.SB_FormatSQLString(strConChkPersonNo) & "',"
        strSQL = strSQL & "ConChkDate='" & Format(dtConChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TruckCode='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "TruckDriver='" & G_objService.SB_FormatSQLString(strTruckDriver) & "',"
        strSQL = strSQL & "TruckCompany='" & G_objService.SB_FormatSQLString(strTruckCompany) & "',"
        strSQL = strSQL & "Fee1No='" & G_objService.SB_FormatSQLString(strFee1No) & "',"
        strSQL = strSQL & "Fee1Amout=" & cFee1Amout & ","
        strSQL = strSQL & "Fee2No='" & G_objService.SB_FormatSQLString(strFee2No) & "',"
        strSQL = strSQL & "Fee2Amout=" & cFee2Amout & ","
        strSQL = strSQL & "Fee3No='" & G_objService.SB_FormatSQLString(strFee3No) & "',"
        strSQL = strSQL & "Fee3Amout=" & cFee3Amout & ","
        strSQL = strSQL & "Fee4No='" & G_objService.SB_FormatSQLString(strFee4No) & "',"
        strSQL = strSQL & "Fee4Amout=" & cFee4Amout & ","
        strSQL = strSQL & "Fee5No='" & G_objService.SB_FormatSQLString(strFee5No) & "',"
        strSQL = strSQL & "Fee5Amout=" & cFee5Amout & ","
        strSQL = strSQL & "PrcRepairStatus=" & lPrcRepairStatus & ","
        strSQL = strSQL & "PrcCleanStaus=" & lPrcCleanStaus & ","
        strSQL = strSQL & "Fee6No='" & G_objService.SB_FormatSQLString(strFee6No) & "',"
        strSQL = strSQL & "Fee6Amout=" & cFee6Amout & ","
        strSQL = strSQL & "Fee7No='" & G_objService.SB_FormatSQLString(strFee7No) & "',"
        strSQL = strSQL & "Fee7Amout=" & cFee7Amout & ","
        strSQL = strSQL & "Fee8No='" & G_objService.SB_FormatSQLString(strFee8No) & "',"
        strSQL = strSQL & "Fee8Amout=" & cFee8Amout & ","
        strSQL = strSQL & "ConYLCNo='" & G_objService.SB_FormatSQLString(strConYLCNo) & "',"
        strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "InOutDate='" & Format(dtInOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InOutStatus=" & lInOutStatus & ","
        strSQL = strSQL & "OutConYInnerType=" & lOutConYInnerType & ","
        strSQL = strSQL & "OutConYInOutType=" & lOutConYInOutType & ","
        strSQL = strSQL & "OutConInOutCode='" & G_objService.SB_FormatSQLString(strOutConInOutCode) & "',"
        strSQL = strSQL & "OutInOutDate='" & Format(dtOutInOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutConYStatus=" & lOutConYStatus & ","
        strSQL = strSQL & "OutMakingDate='" & Format(dtOutMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutMakingPersonNo='" & G_objService.SB_FormatSQLString(strOutMakingPersonNo) & "',"
        strSQL = strSQL & "OutTruckCode='" & G_objService.SB_FormatSQLString(strOutTruckCode) & "',"
        strSQL = strSQL & "OutTruckDriver='" & G_objService.SB_FormatSQLString(strOutTruckDriver) & "',"
        strSQL = strSQL & "OutTruckCompany='" & G_objService.SB_FormatSQLString(strOutTruckCompany) & "',"
        strSQL = strSQL & "OutConYInvoCode='" & G_objService.SB_FormatSQLString(strOutConYInvoCode) & "',"
        strSQL = strSQL & "OutFullEmptyStatus=" & lOutFullEmptyStatus & ","
        strSQL = strSQL & "OutGoodBadStatus=" & lOutGoodBadStatus & ","
        strSQL = strSQL & "OutOpNo='" & G_objService.SB_FormatSQLString(strOutOpNo) & "',"
        strSQL = strSQL & "OutSealCode='" & G_objService.SB_FormatSQLString(strOutSealCode) & "',"
        strSQL = strSQL & "OutCustomerNo='" & G_objService.SB_FormatSQLString(strOutCustomerNo) & "',"
        strSQL = strSQL & "OutCustomerCode='" & G_objService.SB_FormatSQLString(strOutCustomerCode) & "',"
        strSQL = strSQL & "OutOwnerNo='" & G_objService.SB_FormatSQLString(strOutOwnerNo) & "',"
        strSQL = strSQL & "OutVessleName='" & G_objService.SB_FormatSQLString(strOutVessleName) & "',"
        strSQL = strSQL & "OutVoyage='" & G_objService.SB_FormatSQLString(strOutVoyage) & "',"
        strSQL = strSQL & "OutDRCode='" & G_objService.SB_FormatSQLString(strOutDRCode) & "',"
        strSQL = strSQL & "OutBLCode='" & G_objService.SB_FormatSQLString(strOutBLCode) & "',"
        strSQL = strSQL & "OutOrderBillCode='" & G_objService.SB_FormatSQLString(strOutOrderBillCode) & "',"
        strSQL = strSQL & "OutEIRCode='" & G_objService.SB_FormatSQLString(strOutEIRCode) & "',"
        strSQL = strSQL & "OutImExType=" & lOutImExType & ","
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutShippingDate='" & Format(dtOutShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutCargoNameC='" & G_objService.SB_FormatSQLString(strOutCargoNameC) & "',"
        ' Written like OrderBillID, so -1 stays -1 in the table.
        strSQL = strSQL & "OutOrderBillID=" & lOutOrderBillID & ","
        strSQL = strSQL & "OutDestType=" & lOutDestType & ","
        strSQL = strSQL & "OutConYInOutNote='" & G_objService.SB_FormatSQLString(strOutConYInOutNote) & "',"
        strSQL = strSQL & "ConYFloor=" & lConYFloor & ","
        strSQL = strSQL & "ConYCol=" & lConYCol & ","
        strSQL = strSQL & "ConYRow=" & lConYRow & ","
        ' This last assignment has no trailing comma, because the Where clause follows; a column
        ' added after it needs the comma moved.
        strSQL = strSQL & "ConYRegion='" & G_objService.SB_FormatSQLString(strConYRegion) & "'"
        ' The ID is the only filter. With lConYInOutID = -1 (never stored), the statement matches
        ' no row.
        strSQL = strSQL & " Where ConYInOutID=" & lConYInOutID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are matched by position: the Nth name takes the Nth
    ''' value. A column added to one list must be added at the same place in the other. ConYInOutID
    ''' is not written, because SaveToDB takes the ID from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into ConYInOut ("
        ' Columns appear in the same order as in GetUpdateSQL and LoadDataFromDB.
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ConYInnerType,"
        strSQL = strSQL & "ConYInOutType,"
        strSQL = strSQL & "ConYInOutNote,"
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "ConInOutCode,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "OwnerNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "GoodBadStatus,"
        strSQL = strSQL & "FullEmptyStatus,"
        strSQL = strSQL & "InOutDestType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "DRCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "OrderBillCode,"
        strSQL = strSQL & "EIRCode,"
        strSQL = strSQL & "ConYInvoCode,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "OpNo,"
        strSQL = strSQL & "SealCode,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "ConChkFlag,"
        strSQL = strSQL & "ConChkPersonNo,"
        strSQL = strSQL & "ConChkDate,"
        strSQL = strSQL & "TruckCode,"
        strSQL = strSQL & "TruckDriver,"
        strSQL = strSQL & "TruckCompany,"
        strSQL = strSQL & "Fee1No,"
        strSQL = strSQL & "Fee1Amout,"
        strSQL = strSQL & "Fee2No,"
        strSQL = strSQL & "Fee2Amout,"
        strSQL = strSQL & "Fee3No,"
        strSQL = strSQL & "Fee3Amout,"
        strSQL = strSQL & "Fee4No,"
        strSQL = strSQL & "Fee4Amout,"
        strSQL = strSQL & "Fee5No,"
        strSQL = strSQL & "Fee5Amout,"
        strSQL = strSQL & "PrcRepairStatus,"
        strSQL = strSQL & "PrcCleanStaus,"
        strSQL = strSQL & "Fee6No,"
        strSQL = strSQL & "Fee6Amout,"
        strSQL = strSQL & "Fee7No,"
        strSQL = strSQL & "Fee7Amout,"
        strSQL = strSQL & "Fee8No,"
        strSQL = strSQL & "Fee8Amout,"
        strSQL = strSQL & "ConYLCNo,"
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "InOutDate,"
        strSQL = strSQL & "InOutStatus,"
        strSQL = strSQL & "OutConYInnerType,"
        strSQL = strSQL & "OutConYInOutType,"
        strSQL = strSQL & "OutConInOutCode,"
        strSQL = strSQL & "OutInOutDate,"
        strSQL = strSQL & "OutConYStatus,"
        strSQL = strSQL & "OutMakingDate,"
        strSQL = strSQL & "OutMakingPersonNo,"
        strSQL = strSQL & "OutTruckCode,"
        strSQL = strSQL & "OutTruckDriver,"
        strSQL = strSQL & "OutTruckCompany,"
        strSQL = strSQL & "OutConYInvoCode,"
        strSQL = strSQL & "OutFullEmptyStatus,"
        strSQL = strSQL & "OutGoodBadStatus,"
        strSQL = strSQL & "OutOpNo,"
        strSQL = strSQL & "OutSealCode,"
        strSQL = strSQL & "OutCustomerNo,"
        strSQL = strSQL & "OutCustomerCode,"
        strSQL = strSQL & "OutOwnerNo,"
        strSQL = strSQL & "OutVessleName,"
        strSQL = strSQL & "OutVoyage,"
        strSQL = strSQL & "OutDRCode,"
        strSQL = strSQL & "OutBLCode,"
        strSQL = strSQL & "OutOrderBillCode,"
        strSQL = strSQL & "OutEIRCode,"
        strSQL = strSQL & "OutImExType,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "OutShippingDate,"
        strSQL = strSQL & "OutCargoNameC,"
        strSQL = strSQL & "OutOrderBillID,"
        strSQL = strSQL & "OutDestType,"
        strSQL = strSQL & "OutConYInOutNote,"
        strSQL = strSQL & "ConYFloor,"
        strSQL = strSQL & "ConYCol,"
        strSQL = strSQL & "ConYRow,"
        ' Last column name without a comma, followed by the switch to the value list.
        strSQL = strSQL & "ConYRegion"
        strSQL = strSQL & ") Values("
        ' The empty string only starts the concatenation. The value list begins with OrderBillID
        ' to match the first column.
        strSQL = strSQL & "" & lOrderBillID & ","
        strSQL = strSQL & "" & lConYInnerType & ","
        strSQL = strSQL & "" & lConYInOutType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYInOutNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConInOutCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOwnerNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "" & lGoodBadStatus & ","
        strSQL = strSQL & "" & lFullEmptyStatus & ","
        strSQL = strSQL & "" & lInOutDestType & ","
        strSQL = strSQL & "" & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYInvoCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "" & lConChkFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConChkPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtConChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckDriver) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompany) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee1No) & "',"
        strSQL = strSQL & "" & cFee1Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee2No) & "',"
        strSQL = strSQL & "" & cFee2Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee3No) & "',"
        strSQL = strSQL & "" & cFee3Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee4No) & "',"
        strSQL = strSQL & "" & cFee4Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee5No) & "',"
        strSQL = strSQL & "" & cFee5Amout & ","
        strSQL = strSQL & "" & lPrcRepairStatus & ","
        strSQL = strSQL & "" & lPrcCleanStaus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee6No) & "',"
        strSQL = strSQL & "" & cFee6Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee7No) & "',"
        strSQL = strSQL & "" & cFee7Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFee8No) & "',"
        strSQL = strSQL & "" & cFee8Amout & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYLCNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "'" & Format(dtInOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & lInOutStatus & ","
        strSQL = strSQL & "" & lOutConYInnerType & ","
        strSQL = strSQL & "" & lOutConYInOutType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutConInOutCode) & "',"
        strSQL = strSQL & "'" & Format(dtOutInOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & lOutConYStatus & ","
        strSQL = strSQL & "'" & Format(dtOutMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutTruckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutTruckDriver) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutTruckCompany) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutConYInvoCode) & "',"
        strSQL = strSQL & "" & lOutFullEmptyStatus & ","
        strSQL = strSQL & "" & lOutGoodBadStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutSealCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutOwnerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutVoyage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutDRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutEIRCode) & "',"
        strSQL = strSQL & "" & lOutImExType & ","
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOutShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoNameC) & "',"
        ' OutOrderBillID sits after OutCargoNameC in both lists, which keeps the positions
        ' aligned.
        strSQL = strSQL & "" & lOutOrderBillID & ","
        strSQL = strSQL & "" & lOutDestType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutConYInOutNote) & "',"
        strSQL = strSQL & "" & lConYFloor & ","
        strSQL = strSQL & "" & lConYCol & ","
        strSQL = strSQL & "" & lConYRow & ","
        ' Last value without a comma, followed by the closing parenthesis.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYRegion) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets to an unsaved object with status stNew and ID -1. Both order IDs use -1, not 0, and
    ''' CheckConTainerUp reads OrderBillID = -1 as "no in order linked". Dates use 1900-01-01 as the
    ''' empty value, and the SQL builders write that out as is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' ClearData is public, so calling it on a loaded object makes the next SaveToDB insert a
        ' new row of cleared values instead of updating the old one.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stNew
        lConYInOutID = -1
        lOrderBillID = -1
        lConYInnerType = 0
        lConYInOutType = 0
        strConYInOutNote = ""
        strContainerCode = ""
        strConInOutCode = ""
        strCustomerCode = ""
        strCustomerNo = ""
        strOwnerNo = ""
        ' CDate turns the literal into a date. The other six date fields below take the same
        ' value.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lGoodBadStatus = 0
        lFullEmptyStatus = 0
        lInOutDestType = 0
        lImExType = 0
        strVessleNo = ""
        strVessleName = ""
        strVoyage = ""
        strDRCode = ""
        strBLCode = ""
        strOrderBillCode = ""
        strEIRCode = ""
        strConYInvoCode = ""
        strDepartmentNo = ""
        strSectionNo = ""
        strSalesNo = ""
        strOpNo = ""
        strSealCode = ""
        strCargoNameC = ""
        lConChkFlag = 0
        strConChkPersonNo = ""
        dtConChkDate = CDate("1900-01-01")
        strTruckCode = ""
        strTruckDriver = ""
        strTruckCompany = ""
        strFee1No = ""
        ' 0.0# is a Double literal, converted to Decimal zero on assignment.
        cFee1Amout = 0.0#
        strFee2No = ""
        cFee2Amout = 0.0#
        strFee3No = ""
        cFee3Amout = 0.0#
        strFee4No = ""
        cFee4Amout = 0.0#
        strFee5No = ""
        cFee5Amout = 0.0#
        lPrcRepairStatus = 0
        lPrcCleanStaus = 0
        strFee6No = ""
        cFee6Amout = 0.0#
        strFee7No = ""
        cFee7Amout = 0.0#
        strFee8No = ""
        cFee8Amout = 0.0#
        strConYLCNo = ""
        strContainerTypeNo = ""
        dtInOutDate = CDate("1900-01-01")
        lInOutStatus = 0
        lOutConYInnerType = 0
        lOutConYInOutType = 0
        strOutConInOutCode = ""
        dtOutInOutDate = CDate("1900-01-01")
        lOutConYStatus = 0
        dtOutMakingDate = CDate("1900-01-01")
        strOutMakingPersonNo = ""
        strOutTruckCode = ""
        strOutTruckDriver = ""
        strOutTruckCompany = ""
        strOutConYInvoCode = ""
        lOutFullEmptyStatus = 0
        lOutGoodBadStatus = 0
        strOutOpNo = ""
        strOutSealCode = ""
        strOutCustomerNo = ""
        strOutCustomerCode = ""
        strOutOwnerNo = ""
        strOutVessleName = ""
        strOutVoyage = ""
        strOutDRCode = ""
        strOutBLCode = ""
        strOutOrderBillCode = ""
        strOutEIRCode = ""
        lOutImExType = 0
        dtShippingDate = CDate("1900-01-01")
        dtOutShippingDate = CDate("1900-01-01")
        strOutCargoNameC = ""
        lOutOrderBillID = -1
        lOutDestType = 0
        strOutConYInOutNote = ""
        lConYFloor = 0
        lConYCol = 0
        lConYRow = 0
        strConYRegion = ""
    End Sub

    ''' <summary>
    ''' New is the only caller, so a new object and a cleared one start from the same values.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only stObject moves to stUpdate. A new object stays stNew, so its first save still inserts.
    ''' stUpdate and stDeleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus() '变更对象状态
        ' The empty Case arms make stNew, stUpdate and stDeleted explicit no-ops.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.stNew
            Case CalvoBex.SysConst.SysObjStatusConstants.stUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.stObject
                ' This is the only transition the setters cause. Getting back to stObject takes a
                ' successful LoadFromDB or SaveToDB, or the ObjStatus setter.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.stUpdate
            Case CalvoBex.SysConst.SysObjStatusConstants.stDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Links a stored yard row to a container line on a shipping order, then posts its fees. A
    ''' container line is free while StatusCon = 0 and is claimed by setting StatusCon = 1;
    ''' CheckConTainerClear reverses this. Nothing is linked or posted when lConYID cannot be
    ''' loaded.
    ''' </summary>
    Private Sub CheckConTainerUp(ByVal lConYID As Integer)
        If bSkipConTainerUp Then Exit Sub
        ' Holds the OBLInnerType value that each of the three searches filters on.
        Dim lTempObrdID As Integer
        ' One instance serves the whole call, and each branch saves it at most once, so a run
        ' claims or creates at most one container line.
        Dim objConT As AWSvcMain.SvcOrderContainer
        ' The row is reloaded into a separate instance so the matching works on what is stored.
        ' Values written through objConY reach Me when SaveToDB reloads the row afterwards.
        Dim objConY As New ConYInOut
        objConY.SetService(G_objService)
        objConY.bSkipConTainerUp = True
        objConT = New AWSvcMain.SvcOrderContainer
        objConT.SetService(G_objService)
        If objConY.LoadFromDB(lConYID) Then
            ' lTempObrdID starts at 0. InOutStatus = 1 sets 300, and OutConYStatus = 2 is tested
            ' second, so it overrides that with 350. A row with both gives 350, and a row with
            ' neither searches for OBLInnerType 0.
            If objConY.InOutStatus = 1 Then lTempObrdID = 300
            If objConY.OutConYStatus = 2 Then lTempObrdID = 350
            Dim strSQL As String
            Dim recTemp As Recordset
            ' Out side: this looks for an unclaimed line with the same container code and type, on
            ' a bill with the matching inner type, out vessel and out voyage. The query does not
            ' filter on OutOrderBillID itself. The join to SvcOrderCustomer leaves out bills whose
            ' OrderCustomerID has no customer row.
            If objConY.OutOrderBillID > 0 Then
                ' Of the three selected columns, this branch reads only OrderContainerID.
                strSQL = "Select SvcOrderContainer.OrderContainerID,SvcOrderBill.OrderBillID,SvcOrderBill.OrderBillCode"
                strSQL = strSQL & " From SvcOrderContainer,SvcOrderBill,SvcOrderCustomer"
                strSQL = strSQL & " Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderContainer.OrderBillID=SvcOrderBill.OrderBillID"
                strSQL = strSQL & " And  SvcOrderBill.OBLInnerType='" & lTempObrdID & "' And SvcOrderContainer.ContainerCode='" & G_objService.SB_FormatSQLString(objConY.ContainerCode) & "'"
                strSQL = strSQL & " And SvcOrderBill.VessleName='" & G_objService.SB_FormatSQLString(objConY.OutVessleName) & "' And SvcOrderBill.Voyage='" & G_objService.SB_FormatSQLString(objConY.OutVoyage) & "'"
                strSQL = strSQL & " And  SvcOrderContainer.ContainerTypeNo='" & G_objService.SB_FormatSQLString(objConY.ContainerTypeNo) & "'"
                strSQL = strSQL & " And SvcOrderContainer.StatusCon=0"
                recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If recTemp.EOF = False Then
                    ' Only the first returned row is used, and this query has no Order By.
                    If objConT.LoadFromDB(G_objService.SB_MyVal(recTemp.Fields("OrderContainerID").Value)) Then
                        ' Only the claim flag changes. The line's codes stay as they were, and the
                        ' row's order fields are not touched in this branch.
                        objConT.StatusCon = 1
                        objConT.SaveToDB()
                    End If
                Else
                    ' No free line matched, so a new line for one container is created on
                    ' OutOrderBillID and marked claimed at once.
                    objConT.ContainerCode = objConY.ContainerCode
                    objConT.ContainerTypeNo = objConY.ContainerTypeNo
                    objConT.SealCode = objConY.SealCode
                    ' The new line belongs to OutOrderBillID, the bill the row already names, so
                    ' no order field on the row changes.
                    objConT.OrderBillID = objConY.OutOrderBillID
                    objConT.ContainerCount = 1
                    objConT.StatusCon = 1
                    objConT.SaveToDB()
                    ' objConY was loaded and nothing in this branch changed it, so its status is
                    ' stObject and this call returns True without writing.
                    objConY.SaveToDB()
                End If
            ElseIf objConY.OrderBillID = -1 Then
                strSQL = "Select Top 1 SvcOrderContainer.OrderContainerID,SvcOrderBill.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderCustomer.CustomerCode"
                strSQL = strSQL & " From SvcOrderContainer,SvcOrderBill,SvcOrderCustomer"
                strSQL = strSQL & " Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderContainer.OrderBillID=SvcOrderBill.OrderBillID"
                strSQL = strSQL & " And  SvcOrderBill.OBLInnerType=" & lTempObrdID & ""
                ' This branch matches on OutVessleName and OutVoyage, the same pair the out branch
                ' uses, even when InOutStatus is 1 and the match is recorded as the in order.
                strSQL = strSQL & " And SvcOrderBill.VessleName='" & G_objService.SB_FormatSQLString(objConY.OutVessleName) & "' And SvcOrderBill.Voyage='" & G_objService.SB_FormatSQLString(objConY.OutVoyage) & "'"
                strSQL = strSQL & " And  SvcOrderContainer.ContainerTypeNo='" & G_objService.SB_FormatSQLString(objConY.ContainerTypeNo) & "'"
                strSQL = strSQL & " And SvcOrderContainer.ContainerCode='" & G_objService.SB_FormatSQLString(objConY.ContainerCode) & "' And SvcOrderContainer.StatusCon=0 "
                strSQL = strSQL & " Order By SvcOrderContainer.OrderContainerID"
                recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If recTemp.EOF = False Then
                    If objConT.LoadFromDB(G_objService.SB_MyVal(recTemp.Fields("OrderContainerID").Value)) Then
                        ' The line already carries this container code, since the query matched on
                        ' it; the assignment leaves it equal, and the seal is copied over.
                        objConT.ContainerCode = objConY.ContainerCode
                        objConT.SealCode = objConY.SealCode
                        objConT.StatusCon = 1
                        objConT.SaveToDB()
                    End If
                    ' InOutStatus = 1 stores the matched bill as the in order, and any other value
                    ' stores it as the out order. OrderBillCode is set in both cases.
                    If objConY.InOutStatus = 1 Then
                        objConY.OrderBillID = G_objService.SB_MyVal(recTemp.Fields("OrderBillID").Value)
                    Else
                        objConY.OutOrderBillID = G_objService.SB_MyVal(recTemp.Fields("OrderBillID").Value)
                    End If
                    objConY.OrderBillCode = G_objService.SB_MyTrim(recTemp.Fields("OrderBillCode").Value)
                    ' The link fields assigned above move objConY to stUpdate, so this save takes
                    ' SaveToDB's update path. That path runs MakeFactConTainerCount; its
                    ' CheckConTainerUp returns at once, so fees are posted once below.
                    objConY.SaveToDB()
                End If
            Else
                ' An in order is already set, so the search is limited to that bill and uses the
                ' in vessel and voyage. Any OrderBillID other than -1 reaches this branch,
                ' including 0.
                strSQL = "Select SvcOrderContainer.OrderContainerID,SvcOrderBill.OrderBillID,SvcOrderBill.OrderBillCode"
                strSQL = strSQL & " From SvcOrderContainer,SvcOrderBill,SvcOrderCustomer"
                strSQL = strSQL & " Where SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderContainer.OrderBillID=SvcOrderBill.OrderBillID"
                strSQL = strSQL & " And  SvcOrderBill.OBLInnerType=" & lTempObrdID & " And SvcOrderContainer.ContainerCode='" & G_objService.SB_FormatSQLString(objConY.ContainerCode) & "'"
                strSQL = strSQL & " And SvcOrderBill.VessleName='" & G_objService.SB_FormatSQLString(objConY.VessleName) & "' And SvcOrderBill.Voyage='" & G_objService.SB_FormatSQLString(objConY.Voyage) & "'"
                strSQL = strSQL & " And  SvcOrderContainer.ContainerTypeNo='" & G_objService.SB_FormatSQLString(objConY.ContainerTypeNo) & "'"
                ' With the bill fixed, several free lines of the same code and type can still
                ' match. Only the first returned row is claimed.
                strSQL = strSQL & " And SvcOrderContainer.StatusCon=0 And SvcOrderBill.OrderBillID=" & objConY.OrderBillID & ""
                recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If recTemp.EOF = False Then
                    If objConT.LoadFromDB(G_objService.SB_MyVal(recTemp.Fields("OrderContainerID").Value)) Then
                        objConT.SealCode = objConY.SealCode
                        objConT.StatusCon = 1
                        objConT.SaveToDB()
                    End If
                    If objConY.InOutStatus = 1 Then
                        ' With InOutStatus = 1 the in order keeps its ID, and only its code is
                        ' refreshed from the bill.
                        objConY.OrderBillCode = G_objService.SB_MyTrim(recTemp.Fields("OrderBillCode").Value)
                    Else
                        ' The query filters on SvcOrderBill.OrderBillID = objConY.OrderBillID, so
                        ' the out order ends up equal to the in order.
                        objConY.OutOrderBillID = G_objService.SB_MyVal(recTemp.Fields("OrderBillID").Value)
                    End If
                    ' This writes, and reruns the update path, only when the assignment above
                    ' changed a value. An equal value makes the setter return early, and objConY
                    ' stays at stObject.
                    objConY.SaveToDB()
                Else
                    ' No free line matched on the in order, so one is created there with count 1
                    ' and already claimed.
                    objConT.ContainerCode = objConY.ContainerCode
                    objConT.ContainerTypeNo = objConY.ContainerTypeNo
                    objConT.SealCode = objConY.SealCode
                    ' An OrderBillID of 0 also reaches this branch, and the new line is then
                    ' created with OrderBillID 0.
                    objConT.OrderBillID = objConY.OrderBillID
                    objConT.ContainerCount = 1
                    objConT.StatusCon = 1
                    objConT.SaveToDB()
                    objConY.SaveToDB()
                End If
            End If
            ' Fees are posted whether or not a container line was matched. This happens on every
            ' insert and update that reaches here.
            Call CheckConYFeeNo(lConYID)
        End If
    End Sub

    ''' <summary>
    ''' Posts one fee per filled slot of the eight. A slot counts only when its code is not empty
    ''' and its amount is above zero; zero and negative amounts are skipped. Each run posts again,
    ''' and this class does not look for fees posted for the same row by an earlier run.
    ''' </summary>
    Private Sub CheckConYFeeNo(ByVal lConYID As Integer)
        ' A fresh load taken after the helper save in CheckConTainerUp, so the slots are read from
        ' the row as stored.
        Dim objConY As New ConYInOut
        objConY.SetService(G_objService)
        Dim objFee As New AWSvcMain.SvcOrderFee
        objFee.SetService(G_objService)
        ' A failed load posts nothing. Its message stays on the local instance and does not reach
        ' this object's strErrorMsg.
        If objConY.LoadFromDB(lConYID) Then
            ' With Fee1No "F1" at 150 and Fee2No "F2" at 0, only the first slot posts. A slot with
            ' an empty code and amount 80 posts nothing either.
            If Not (objConY.Fee1No = "") And objConY.Fee1Amout > 0# Then
                ' Each call reloads the row by ID once more, so eight filled slots mean nine loads
                ' of the same row within this method.
                Call CheckConYInsertFee(lConYID, objConY.Fee1No, objConY.Fee1Amout)
            End If
            If Not (objConY.Fee2No = "") And objConY.Fee2Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee2No, objConY.Fee2Amout)
            End If
            If Not (objConY.Fee3No = "") And objConY.Fee3Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee3No, objConY.Fee3Amout)
            End If
            If Not (objConY.Fee4No = "") And objConY.Fee4Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee4No, objConY.Fee4Amout)
            End If
            If Not (objConY.Fee5No = "") And objConY.Fee5Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee5No, objConY.Fee5Amout)
            End If
            If Not (objConY.Fee6No = "") And objConY.Fee6Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee6No, objConY.Fee6Amout)
            End If
            If Not (objConY.Fee7No = "") And objConY.Fee7Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee7No, objConY.Fee7Amout)
            End If
            If Not (objConY.Fee8No = "") And objConY.Fee8Amout > 0# Then
                Call CheckConYInsertFee(lConYID, objConY.Fee8No, objConY.Fee8Amout)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one debit fee line for a single slot. The quantity is 1, so unit price, amount and
    ''' printed amount all equal FeeAmount: a slot of 150 gives 1 × 150 = 150. The fee goes to the
    ''' row's in order (OrderBillID) and to CustomerNo, even for an out movement. With no in order
    ''' linked, the out order is used.
    ''' </summary>
    Private Sub CheckConYInsertFee(ByVal lConYID As Integer, ByVal strFeeType As String, ByVal FeeAmount As Decimal)
        Dim objConY As New ConYInOut
        Dim objFee As New AWSvcMain.SvcOrderFee
        objConY.SetService(G_objService)
        objFee.SetService(G_objService)
        ' A failed reload skips this slot without recording anything.
        If objConY.LoadFromDB(lConYID) Then
            objFee.ClearData(False)
            ' For OrderBillID -1 and OutOrderBillID 42, the fee goes to bill 42. OrderBillID 0 is
            ' not negative, so that fee goes to bill 0.
            objFee.OrderBillID = objConY.OrderBillID
            If objConY.OrderBillID < 0 Then objFee.OrderBillID = objConY.OutOrderBillID
            objFee.FeeObjectNo = objConY.CustomerNo
            objFee.FeeTypeNo = strFeeType
            objFee.Unit = 1.0#
            objFee.UnitPrice = FeeAmount
            objFee.FeeAmount = FeeAmount
            objFee.CreditDebitType = 1 '借方
            objFee.PrintAmount = FeeAmount
            ' The fee is stamped with the time of posting, not with the yard row's MakingDate.
            objFee.MakingDate = Now
            objFee.MakingPersonNo = objConY.MakingPersonNo
            ' Out1ID ties the fee back to the yard row it came from.
            objFee.Out1ID = lConYID
            objFee.CurrencyType = 0
            ' The result of the fee save is not checked, and the caller goes on to the next slot
            ' either way.
            objFee.SaveToDB()
        End If
    End Sub

    ''' <summary>
    ''' Frees the container line claimed for this row so CheckConTainerUp can match it again, since
    ''' that method looks for StatusCon = 0. Only rows with a positive in order are handled. The
    ''' line must still carry the row's container and seal code, so a seal changed after the claim
    ''' is not found. Only the first matching line is freed.
    ''' </summary>
    Private Sub CheckConTainerClear(ByVal lConYID As Integer)
        Dim objConT As AWSvcMain.SvcOrderContainer
        Dim objConY As New ConYInOut
        objConY.SetService(G_objService)
        objConT = New AWSvcMain.SvcOrderContainer
        objConT.SetService(G_objService)
        If objConY.LoadFromDB(lConYID) Then
            ' Lines claimed or created on OutOrderBillID by CheckConTainerUp are therefore not
            ' freed here.
            If objConY.OrderBillID > 0 Then

                Dim strSQL As String
                Dim recTemp As Recordset
                ' The join to SvcOrderBill adds no condition beyond the OrderBillID test below.
                ' The match rests on container code, seal, StatusCon = 1 and the bill.
                strSQL = "Select SvcOrderContainer.OrderContainerID From SvcOrderContainer,SvcOrderBill Where SvcOrderBill.OrderBillID=SvcOrderContainer.OrderBillID"
                strSQL = strSQL & " And SvcOrderContainer.ContainerCode='" & G_objService.SB_FormatSQLString(objConY.ContainerCode) & "' And SvcOrderContainer.SealCode='" & G_objService.SB_FormatSQLString(objConY.SealCode) & "'"
                strSQL = strSQL & "  And SvcOrderContainer.StatusCon=1 And SvcOrderContainer.OrderBillID=" & objConY.OrderBillID
                recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If recTemp.EOF = False Then
                    If objConT.LoadFromDB(G_objService.SB_MyVal(recTemp.Fields("OrderContainerID").Value)) Then
                        ' Blanking the codes and resetting StatusCon puts the line back into the
                        ' unclaimed state that CheckConTainerUp searches for.
                        objConT.ContainerCode = ""
                        objConT.SealCode = ""
                        objConT.StatusCon = 0
                        objConT.SaveToDB()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the container-type summary for order bill lOBLID from the yard rows linked to it,
    ''' and stores it in the bill's ArgNote. Each type is written as the type code, "X", and the
    ''' number of rows of that type.
    ''' </summary>
    Private Sub MakeFactConTainerCount(ByVal lOBLID As Integer)
        Dim recData As Recordset, recTemp As Recordset
        Dim i As Integer
        Dim strConNoteC As String
        Dim strTotalConNote As String
        ' The bill is loaded only when there is something to write, and the summary is stored on
        ' its Obj_Sea.ArgNote.
        Dim objOBL As New AWSvcMain.SvcCBWholeBill
        objOBL.SetService(G_objService)
        strTotalConNote = ""
        strConNoteC = ""
        Dim strSQL As String
        ' The branch is chosen by comparing lOBLID with this instance's lOutOrderBillID: the out
        ' order is counted by OutOrderBillID, and any other order by OrderBillID.
        If lOutOrderBillID > 0 And lOBLID = lOutOrderBillID Then
            ' Grouping yields one row per container type. The Count(*) below then counts that
            ' type's rows for the same order.
            strSQL = "Select ContainerTypeNo from ConYInOut where OutOrderBillID=" & lOBLID & " Group by ContainerTypeNo"
            ' One query lists the types, then one Count(*) runs per type, so a bill with three
            ' container types costs four selects.
            recData = G_objService.DB_ExecSelectSQL(strSQL, False)
            If recData.EOF = False Then
                ' The loop runs RecordCount times, so the recordset must report its real row
                ' count. ADO gives -1 where it cannot tell, and then no summary is built.
                For i = 1 To recData.RecordCount
                    ' The type value is trimmed by SB_MyTrim and escaped by SB_FormatSQLString
                    ' before it is quoted into the count query.
                    strSQL = "Select Count(*) From ConYInOut where ContainerTypeNo='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(recData.Fields("ContainerTypeNo").Value)) & "'"
                    strSQL = strSQL & " And OutOrderBillID=" & lOBLID
                    recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If recTemp.EOF = False Then
                        ' Out side: each type is followed by a space. Types A1 with 3 rows and B2
                        ' with 1 row give "A1X3 B2X1 ", trailing space included.
                        strConNoteC = G_objService.SB_MyTrim(recData.Fields("ContainerTypeNo").Value) & "X" & G_objService.SB_MyVal(recTemp.Fields(0).Value) & " "
                    End If
                    ' MoveNext runs before the append, but the appended text was built from the
                    ' row read above, so the order of these two steps does not change the result.
                    recData.MoveNext()
                    If Not (strConNoteC = "") Then
                        strTotalConNote = strTotalConNote & strConNoteC
                    End If
                Next
                ' Nothing is saved when no summary was built here, so the bill keeps its previous
                ' ArgNote.
                If Not (strTotalConNote = "") Then
                    ' A bill that fails to load is left as it was, and no message is recorded.
                    If objOBL.LoadFromDB(lOBLID) Then
                        ' The whole note is replaced, not appended to.
                        objOBL.Obj_Sea.ArgNote = strTotalConNote
                        objOBL.SaveToDB()
                    End If
                End If
            Else
                ' No yard row is linked to this order, so its summary is emptied.
                If objOBL.LoadFromDB(lOBLID) Then
                    objOBL.Obj_Sea.ArgNote = ""
                    objOBL.SaveToDB()
                End If
            End If
        Else
            ' For bill 77 with yard rows of types A1, A1 and B2 in OrderBillID, the group query
            ' returns A1 and B2 and the counts are 2 and 1, giving A1X2 and B2X1 in the order the
            ' grouping returns them.
            strSQL = "Select ContainerTypeNo from ConYInOut where OrderBillID=" & lOBLID & " Group by ContainerTypeNo"
            recData = G_objService.DB_ExecSelectSQL(strSQL, False)
            If recData.EOF = False Then
                ' The loop count again comes from RecordCount, as in the out branch.
                For i = 1 To recData.RecordCount
                    strSQL = "Select Count(*) From ConYInOut where ContainerTypeNo='" & G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(recData.Fields("ContainerTypeNo").Value)) & "'"
                    strSQL = strSQL & " And OrderBillID=" & lOBLID
                    recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If recTemp.EOF = False Then
                        ' In side: no separator is added. The same counts give "A1X3B2X1".
                        strConNoteC = G_objService.SB_MyTrim(recData.Fields("ContainerTypeNo").Value) & "X" & G_objService.SB_MyVal(recTemp.Fields(0).Value) & ""
                    End If
                    recData.MoveNext()
                    If Not (strConNoteC = "") Then
                        strTotalConNote = strTotalConNote & strConNoteC
                    End If
                Next
                If Not (strTotalConNote = "") Then
                    ' The whole ArgNote is replaced, as in the out branch.
                    If objOBL.LoadFromDB(lOBLID) Then
                        objOBL.Obj_Sea.ArgNote = strTotalConNote
                        objOBL.SaveToDB()
                    End If
                End If
            Else
                ' No yard row is linked to this order, so its summary is emptied.
                If objOBL.LoadFromDB(lOBLID) Then
                    objOBL.Obj_Sea.ArgNote = ""
                    objOBL.SaveToDB()
                End If
            End If
        End If
    End Sub

End Class
