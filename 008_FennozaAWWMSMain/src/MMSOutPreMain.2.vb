' Maps one row of the MMSOutPreMain table (an outbound plan header) onto an in-memory object and
' drives its workflow through the shared G_objService connection. A caller attaches a connected
' service with SetService, then uses LoadFromDB, CopyFromDB, SaveToDB or Delete; property setters
' and ChangeObjStatus keep lObjStatus in step, and SaveToDB picks INSERT, UPDATE or nothing from
' that status. The workflow methods act on the same row by key: automatic allocation and its
' cancel, the warehouse commit and its cancel, conversion into an MMSOutMain with MMSOutItem rows,
' and its reversal. They read and write the related MMSOutPreItem, MMSOutPreItemDtl and MMSInItem
' rows with SQL built as strings. Progress is judged from OutMainID and PreCommitFlag, where a
' value above 0 means that step is done.
Imports ADODB
Imports CalvoBex.SysConst

Public Class MMSOutPreMain
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Persistence state: NewObj means SaveToDB inserts, ModifiedObj means it updates, RetrieveObj
    ''' means it writes nothing, and any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure text. LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to it rather than reset
    ''' it, so messages can pile up across calls; MakeAllocateAuto is the one method that clears it
    ''' first.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. ClearData sets -1 to mean "no row yet", and SaveToDB fills it with
    ''' the identity value returned by the insert.
    ''' </summary>
    Private lOutPreMainID As Integer
    Private strOutPreMainCode As String
    Private dtOutPreMainDate As Date
    Private lOutPreMainQuantity As Integer
    Private strOutPreMainNote As String
    Private strOutPrePersonNo As String
    Private strDeparmentNo As String
    Private strWareHouseNo As String
    Private strPreBuyerNo As String
    Private lOutMainID As Integer
    Private strOutPreMainFlowNo As String
    Private lOutPreMainPkgQty As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lHBillID As Integer
    Private lOrderBillID As Integer
    Private lPreCommitFlag As Integer
    Private dtPreCommitDate As Date
    Private strPreCommitPersonNo As String
    Private lPreConfirmFlag As Integer
    Private dtPreConfirmDate As Date
    Private strPreConfirmPersonNo As String
    Private strPreOutCustomerNo As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private strCustomerCode As String
    Private cOutPreMainAmount As Decimal
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOutPreMainType As Integer

#Region "    对象层常用方法和属性"
    ''' <summary>
    ''' A new object starts in NewObj status with every field at its ClearData default, so a first
    ''' SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method here reads G_objService, so this must succeed before any of them is
    ''' called. When the service is not connected, the previous G_objService is kept and False is
    ''' returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then '//判断是否能连接上数据库，如果是 则把客户端objSvc复制给G_objService
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Assigning this property sets the status directly and skips ChangeObjStatus, so a caller can
    ''' force NewObj to make the next SaveToDB insert a copy.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '=====================================
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(lValueIn As Integer)
            ' Unlike the other setters this one does not call ChangeObjStatus, so retargeting the
            ' key alone never marks the object as modified.
            lOutPreMainID = lValueIn
        End Set
    End Property

    ''' <summary>
    ''' This pattern holds for all the setters below it: ChangeObjStatus runs only when the value
    ''' really changes, so assigning the same value leaves a RetrieveObj object unmodified. VB
    ''' string comparison treats Nothing and "" as equal.
    ''' </summary>
    Public Property OutPreMainCode() As String
        Get
            Return strOutPreMainCode
        End Get
        Set(strValueIn As String)
            If strOutPreMainCode <> strValueIn Then
                strOutPreMainCode = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainDate() As Date
        Get
            Return dtOutPreMainDate
        End Get
        Set(dtValueIn As Date)
            If dtOutPreMainDate <> dtValueIn Then
                dtOutPreMainDate = dtValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainQuantity() As Integer
        Get
            Return lOutPreMainQuantity
        End Get
        Set(lValueIn As Integer)
            If lOutPreMainQuantity <> lValueIn Then
                lOutPreMainQuantity = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainNote() As String
        Get
            Return strOutPreMainNote
        End Get
        Set(strValueIn As String)
            If strOutPreMainNote <> strValueIn Then
                strOutPreMainNote = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPrePersonNo() As String
        Get
            Return strOutPrePersonNo
        End Get
        Set(strValueIn As String)
            If strOutPrePersonNo <> strValueIn Then
                strOutPrePersonNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeparmentNo() As String
        Get
            Return strDeparmentNo
        End Get
        Set(strValueIn As String)
            If strDeparmentNo <> strValueIn Then
                strDeparmentNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(strValueIn As String)
            If strWareHouseNo <> strValueIn Then
                strWareHouseNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreBuyerNo() As String
        Get
            Return strPreBuyerNo
        End Get
        Set(strValueIn As String)
            If strPreBuyerNo <> strValueIn Then
                strPreBuyerNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
        Set(lValueIn As Integer)
            If lOutMainID <> lValueIn Then
                lOutMainID = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainFlowNo() As String
        Get
            Return strOutPreMainFlowNo
        End Get
        Set(strValueIn As String)
            If strOutPreMainFlowNo <> strValueIn Then
                strOutPreMainFlowNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainPkgQty() As Integer
        Get
            Return lOutPreMainPkgQty
        End Get
        Set(lValueIn As Integer)
            If lOutPreMainPkgQty <> lValueIn Then
                lOutPreMainPkgQty = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(dtValueIn As Date)
            If dtMakingDate <> dtValueIn Then
                dtMakingDate = dtValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(strValueIn As String)
            If strMakingPersonNo <> strValueIn Then
                strMakingPersonNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(lValueIn As Integer)
            If lHBillID <> lValueIn Then
                lHBillID = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(lValueIn As Integer)
            If lOrderBillID <> lValueIn Then
                lOrderBillID = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCommitFlag() As Integer
        Get
            Return lPreCommitFlag
        End Get
        Set(lValueIn As Integer)
            If lPreCommitFlag <> lValueIn Then
                lPreCommitFlag = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCommitDate() As Date
        Get
            Return dtPreCommitDate
        End Get
        Set(dtValueIn As Date)
            If dtPreCommitDate <> dtValueIn Then
                dtPreCommitDate = dtValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCommitPersonNo() As String
        Get
            Return strPreCommitPersonNo
        End Get
        Set(strValueIn As String)
            If strPreCommitPersonNo <> strValueIn Then
                strPreCommitPersonNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreConfirmFlag() As Integer
        Get
            Return lPreConfirmFlag
        End Get
        Set(lValueIn As Integer)
            If lPreConfirmFlag <> lValueIn Then
                lPreConfirmFlag = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreConfirmDate() As Date
        Get
            Return dtPreConfirmDate
        End Get
        Set(dtValueIn As Date)
            If dtPreConfirmDate <> dtValueIn Then
                dtPreConfirmDate = dtValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreConfirmPersonNo() As String
        Get
            Return strPreConfirmPersonNo
        End Get
        Set(strValueIn As String)
            If strPreConfirmPersonNo <> strValueIn Then
                strPreConfirmPersonNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOutCustomerNo() As String
        Get
            Return strPreOutCustomerNo
        End Get
        Set(strValueIn As String)
            If strPreOutCustomerNo <> strValueIn Then
                strPreOutCustomerNo = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerContactor() As String
        Get
            Return strCustomerContactor
        End Get
        Set(strValueIn As String)
            If strCustomerContactor <> strValueIn Then
                strCustomerContactor = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerTel() As String
        Get
            Return strCustomerTel
        End Get
        Set(strValueIn As String)
            If strCustomerTel <> strValueIn Then
                strCustomerTel = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerFax() As String
        Get
            Return strCustomerFax
        End Get
        Set(strValueIn As String)
            If strCustomerFax <> strValueIn Then
                strCustomerFax = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerEmail() As String
        Get
            Return strCustomerEmail
        End Get
        Set(strValueIn As String)
            If strCustomerEmail <> strValueIn Then
                strCustomerEmail = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(strValueIn As String)
            If strCustomerCode <> strValueIn Then
                strCustomerCode = strValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainAmount() As Decimal
        Get
            Return cOutPreMainAmount
        End Get
        Set(cValueIn As Decimal)
            If cOutPreMainAmount <> cValueIn Then
                cOutPreMainAmount = cValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out1ID() As Integer
        Get
            Return lOut1ID
        End Get
        Set(lValueIn As Integer)
            If lOut1ID <> lValueIn Then
                lOut1ID = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out2ID() As Integer
        Get
            Return lOut2ID
        End Get
        Set(lValueIn As Integer)
            If lOut2ID <> lValueIn Then
                lOut2ID = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Return lOut3ID
        End Get
        Set(lValueIn As Integer)
            If lOut3ID <> lValueIn Then
                lOut3ID = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainType() As Integer
        Get
            Return lOutPreMainType
        End Get
        Set(lValueIn As Integer)
            If lOutPreMainType <> lValueIn Then
                lOutPreMainType = lValueIn
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads a row and marks the object RetrieveObj. Without an argument it reloads the current
    ''' key. Any failure, including a missing row, resets every field with ClearData, so the object
    ''' is left empty in NewObj status rather than half-filled.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bRes As Boolean

        ' A negative key (the -1 default) falls back to the current ID. A fresh object has ID -1
        ' from ClearData, so LoadFromDB() with no key returns False at once. Key 0 is passed to
        ' the query.
        If lKey < 0 Then
            lKey = lOutPreMainID
        End If
        If lKey < 0 Then
            Return False
        End If
        '///////////////////////////////////////////////////////////////
        bRes = False
        If G_objService.DB_IsConnect = True Then

            '//调用 LoadDataFromDB(lKey) 把数据库的数据装载到对象
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            End If

            ' LoadDataFromDB leaves the key field alone, so it is set here only once the row has
            ' been read.
            lOutPreMainID = lKey

            '//如果数据没错会执行这句
            bRes = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Status is set only on the success path; the jumps to L1 go straight past it.
        lObjStatus = SysObjStatusConstants.RetrieveObj '//返回对象状态到存储状态
        Return bRes
        '///////////////////////////////////////////////////////////////
L1:
        ' When LoadDataFromDB only found no row, no runtime error is pending, so ErrorToString
        ' adds nothing and strErrorMsg is left as it was before the call.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Makes the object a template for a new row. It loads the record (or keeps what is already
    ''' loaded), then drops the key and sets NewObj so that the next SaveToDB inserts a copy. All
    ''' other fields are kept from the source row, including OrderBillID, OutMainID and the commit
    ''' and confirm flags.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        If lKey < 0 Then
            lKey = lOutPreMainID
        End If
        '///////////////////////////////////////////////////////////////
        If lKey < 0 Then
            Return False
        ElseIf lKey = lOutPreMainID And lObjStatus = SysObjStatusConstants.RetrieveObj Then
            ' No need to reload again

            lOutPreMainID = -1
            ' Example: an object loaded with ID 15 calls CopyFromDB(). The key equals the current
            ' ID and the status is RetrieveObj, so nothing is read again; the ID becomes -1 and
            ' the next save inserts a new row with its own ID.
            lObjStatus = SysObjStatusConstants.NewObj


            Return True
        Else
            ' Any other case, such as a different key or an object with unsaved edits, reloads
            ' from the database first. The edits are lost because LoadFromDB overwrites every
            ' field.
            If LoadFromDB(lKey) = False Then
                Return False
            End If

            ' The same detaching step as the no-reload branch, done after a fresh load.
            lOutPreMainID = -1
            lObjStatus = SysObjStatusConstants.NewObj


            Return True

        End If

        '///////////////////////////////////////////////////////////////
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus. An insert also fills in a default customer and
    ''' flow number, creates an order bill and stores its ID. An update rewrites every column by
    ''' key. RetrieveObj writes nothing. On success the status ends as RetrieveObj.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Select Case lObjStatus '//说明要写入数据库了
            Case SysObjStatusConstants.NewObj              '//在数据库创建一个新对象
                ' These defaults apply only to new objects and are filled in before the connection
                ' is checked. The customer comes from system value 21500 and the flow number from
                ' FL_GenerateFlowNo with 1256, used as given.
                If strPreOutCustomerNo.Length = 0 Then
                    strPreOutCustomerNo = G_objService.DB_GetSystemValue(21500)
                End If
                If strOutPreMainFlowNo.Length = 0 Then
                    strOutPreMainFlowNo = G_objService.FL_GenerateFlowNo(1256, "")
                End If
            Case SysObjStatusConstants.ModifiedObj
            Case SysObjStatusConstants.RetrieveObj
            Case Else '//这里不是 客户端 新建 修改 查看 的状态就报错
                strErrorMsg = "当前对象状态错误!"
                GoTo L2
        End Select

        '//考虑哪些对象写入数据库的
        Dim strSQL As String
        ' A status outside the three handled cases has already jumped to L2, so one of the
        ' branches below always applies.
        If G_objService.DB_IsConnect = True Then

            If lObjStatus = SysObjStatusConstants.NewObj Then
                '//创建SQL
                strSQL = GetInsertSQL()

                ' DB_GetInsertID runs the INSERT and returns the new identity. A value of 0 or
                ' less counts as a failed insert and the status stays NewObj.
                lOutPreMainID = G_objService.DB_GetInsertID((strSQL), False)
                '//获取自增ID
                If lOutPreMainID > 0 Then
                    '////////////////////////////////////////////////
                    lOrderBillID = SubMakeOrderBill(G_objService, 0, SysConst.SysOBLInnerType.OrderBillMMSOut, strWareHouseNo, strPreOutCustomerNo, strOutPreMainFlowNo, strCustomerCode)
                    ' The INSERT already stored the in-memory OrderBillID (-1 after ClearData), so
                    ' the new bill's ID is written back with a separate UPDATE. When
                    ' SubMakeOrderBill returns 0 or less, the row keeps the old value and the save
                    ' still reports success.
                    If lOrderBillID > 0 Then
                        G_objService.DB_ExecUpdateSQL("Update MMSOutPreMain Set OrderBillID=" & lOrderBillID & " Where OutPreMainID=" & lOutPreMainID, False)
                    End If
                    '////////////////////////////////////////////////

                    lObjStatus = SysObjStatusConstants.RetrieveObj
                    Return True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L2
                End If
            ElseIf lObjStatus = SysObjStatusConstants.ModifiedObj Then

                ' The UPDATE is keyed on lOutPreMainID, so the object must have been loaded or
                ' saved before; a NewObj object never reaches this branch.
                strSQL = GetUpdateSQL()

                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    lObjStatus = SysObjStatusConstants.RetrieveObj
                    Return True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L2
                End If
            ElseIf lObjStatus = SysObjStatusConstants.RetrieveObj Then
                ' An unchanged loaded object counts as saved without touching the database.
                Return True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        '///////////////////////////////////////////////////////////////

L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes a header and all of its items, refusing once the plan has been shipped (OutMainID
    ''' &gt; 0) or committed by the warehouse (PreCommitFlag &gt; 0). The checks run on a fresh copy
    ''' loaded by key, so the caller's in-memory values, which may be stale or edited, do not affect
    ''' the decision.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lOutPreMainID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            '///////////////////////////////////////////////////////////
            Dim myOutPreMain As New MMSOutPreMain
            myOutPreMain.SetService(G_objService)
            If myOutPreMain.LoadFromDB(lKey) = False Then
                strErrorMsg = "删除数据错误!" & myOutPreMain.ErrorMessage
                Return False
            End If
            ' OutMainID is -1 when no outbound document exists yet, so only a real link above 0
            ' blocks deletion.
            If myOutPreMain.OutMainID > 0 Then
                strErrorMsg = "已出库，不可删除!"
                Return False
            End If

            If myOutPreMain.PreCommitFlag > 0 Then
                strErrorMsg = "已库管审核，不可删除!"
                Return False
            End If


            Dim myOutPreItem As New MMSOutPreItem()
            myOutPreItem.SetService(G_objService)
            Dim recTemp As Recordset
            ' Child items are deleted one at a time through MMSOutPreItem.Delete rather than with
            ' a single DELETE, so each item's own delete rules run. The first item that fails
            ' stops the whole operation, and the header and any remaining items stay in place.
            recTemp = G_objService.DB_ExecSelectSQL("Select OutPreItemID from MMSOutPreItem Where OutPreMainID=" & lKey, False)
            Do While recTemp.EOF = False
                If myOutPreItem.Delete(CInt(recTemp.Fields("OutPreItemID").Value)) = False Then
                    strErrorMsg = myOutPreItem.ErrorMessage
                    G_objService.Sys_WriteDebug("Delete_MMSOutPreMain_DeleteSubItems", "OutItemID=" & recTemp.Fields("OutPreItemID").Value & "  " & myOutPreItem.ErrorMessage)
                    Return False
                End If
                recTemp.MoveNext()
            Loop

            ' The header is removed only after every child row has been deleted, so the header is
            ' never gone while items still point at it. If this statement fails, the children have
            ' already been deleted.
            strSQL = "Delete From MMSOutPreMain Where OutPreMainID= " & lKey '//定义SQL语句
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then  '//判断 strSQL 语法操作是否成功！
                ' 本身不需要清空数据，但是需要删除全部子表数据
                lObjStatus = SysObjStatusConstants.NewObj
                ' ClearData after the If block also sets NewObj and ID -1, so after a successful
                ' delete the object is an empty new record.
                Delete = True '//如果执行删除成功 会执行这句
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '///////////////////////////////////////////////////////////
        ClearData()
        ' Keeps the success path from falling into L1, which would append error text and set the
        ' result back to False.
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads every column of one row into the fields. It changes neither lOutPreMainID nor
    ''' lObjStatus, so callers that use it directly must set the key themselves. It returns False
    ''' with no message when the row is missing, and it closes the recordset on every exit path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        '///////////////////////////////////////////////////////////////
        Dim recTemp As Recordset

        ' The key is concatenated straight into the SQL; it is typed Integer, so only a number can
        ' appear there.
        recTemp = G_objService.DB_ExecSelectSQL("Select * From MMSOutPreMain Where OutPreMainID = " & lKey, False)

        If recTemp.EOF = True Then
            LoadDataFromDB = False
            recTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' SB_MyTrim is used for text columns, DB_MyDate for dates and SB_MyVal for numeric
        ' columns, including the Decimal amount.
        strOutPreMainCode = G_objService.SB_MyTrim((recTemp.Fields("OutPreMainCode").Value))
        dtOutPreMainDate = G_objService.DB_MyDate((recTemp.Fields("OutPreMainDate").Value))
        lOutPreMainQuantity = G_objService.SB_MyVal((recTemp.Fields("OutPreMainQuantity").Value))
        cOutPreMainAmount = G_objService.SB_MyVal((recTemp.Fields("OutPreMainAmount").Value))
        strOutPreMainNote = G_objService.SB_MyTrim((recTemp.Fields("OutPreMainNote").Value))
        strOutPrePersonNo = G_objService.SB_MyTrim((recTemp.Fields("OutPrePersonNo").Value))
        strDeparmentNo = G_objService.SB_MyTrim((recTemp.Fields("DeparmentNo").Value))
        strWareHouseNo = G_objService.SB_MyTrim((recTemp.Fields("WareHouseNo").Value))
        strPreBuyerNo = G_objService.SB_MyTrim((recTemp.Fields("PreBuyerNo").Value))
        lOutMainID = G_objService.SB_MyVal((recTemp.Fields("OutMainID").Value))
        strOutPreMainFlowNo = G_objService.SB_MyTrim((recTemp.Fields("OutPreMainFlowNo").Value))
        lOutPreMainPkgQty = G_objService.SB_MyVal((recTemp.Fields("OutPreMainPkgQty").Value))
        dtMakingDate = G_objService.DB_MyDate((recTemp.Fields("MakingDate").Value))
        strMakingPersonNo = G_objService.SB_MyTrim((recTemp.Fields("MakingPersonNo").Value))
        lHBillID = G_objService.SB_MyVal((recTemp.Fields("HBillID").Value))
        lOrderBillID = G_objService.SB_MyVal((recTemp.Fields("OrderBillID").Value))
        lPreCommitFlag = G_objService.SB_MyVal((recTemp.Fields("PreCommitFlag").Value))
        dtPreCommitDate = G_objService.DB_MyDate((recTemp.Fields("PreCommitDate").Value))
        strPreCommitPersonNo = G_objService.SB_MyTrim((recTemp.Fields("PreCommitPersonNo").Value))
        lPreConfirmFlag = G_objService.SB_MyVal((recTemp.Fields("PreConfirmFlag").Value))
        dtPreConfirmDate = G_objService.DB_MyDate((recTemp.Fields("PreConfirmDate").Value))
        strPreConfirmPersonNo = G_objService.SB_MyTrim((recTemp.Fields("PreConfirmPersonNo").Value))
        strPreOutCustomerNo = G_objService.SB_MyTrim((recTemp.Fields("PreOutCustomerNo").Value))
        strCustomerContactor = G_objService.SB_MyTrim((recTemp.Fields("CustomerContactor").Value))
        strCustomerTel = G_objService.SB_MyTrim((recTemp.Fields("CustomerTel").Value))
        strCustomerFax = G_objService.SB_MyTrim((recTemp.Fields("CustomerFax").Value))
        strCustomerEmail = G_objService.SB_MyTrim((recTemp.Fields("CustomerEmail").Value))
        strCustomerCode = G_objService.SB_MyTrim((recTemp.Fields("CustomerCode").Value))
        lOut1ID = G_objService.SB_MyVal((recTemp.Fields("Out1ID").Value))
        lOut2ID = G_objService.SB_MyVal((recTemp.Fields("Out2ID").Value))
        lOut3ID = G_objService.SB_MyVal((recTemp.Fields("Out3ID").Value))
        lOutPreMainType = G_objService.SB_MyVal((recTemp.Fields("OutPreMainType").Value))

        '///////////////////////////////////////////////////////////////

        recTemp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if the error happened after it was opened, so a failed query
        ' does not raise a second error here.
        If Not recTemp Is Nothing AndAlso recTemp.State = ADODB.ObjectStateEnum.adStateOpen Then recTemp.Close()

        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Rewrites every column from the fields, keyed by lOutPreMainID. Text goes through
    ''' SB_FormatSQLString, dates are written as 'yyyy-MM-dd HH:mm:ss', and numbers are concatenated
    ''' as they are. A new column has to be added here, in GetInsertSQL, in LoadDataFromDB and in
    ''' ClearData.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTemp As String

        strTemp = "Update MMSOutPreMain Set "
        strTemp = strTemp & "OutPreMainCode='" & G_objService.SB_FormatSQLString(strOutPreMainCode) & "',"
        strTemp = strTemp & "OutPreMainDate='" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "OutPreMainQuantity=" & lOutPreMainQuantity & ","
        strTemp = strTemp & "OutPreMainAmount=" & cOutPreMainAmount & ","
        strTemp = strTemp & "OutPreMainNote='" & G_objService.SB_FormatSQLString(strOutPreMainNote) & "',"
        strTemp = strTemp & "OutPrePersonNo='" & G_objService.SB_FormatSQLString(strOutPrePersonNo) & "',"
        strTemp = strTemp & "DeparmentNo='" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
        strTemp = strTemp & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strTemp = strTemp & "PreBuyerNo='" & G_objService.SB_FormatSQLString(strPreBuyerNo) & "',"
        strTemp = strTemp & "OutMainID=" & lOutMainID & ","
        strTemp = strTemp & "OutPreMainFlowNo='" & G_objService.SB_FormatSQLString(strOutPreMainFlowNo) & "',"
        strTemp = strTemp & "OutPreMainPkgQty=" & lOutPreMainPkgQty & ","
        strTemp = strTemp & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strTemp = strTemp & "HBillID=" & lHBillID & ","
        strTemp = strTemp & "OrderBillID=" & lOrderBillID & ","
        strTemp = strTemp & "PreCommitFlag=" & lPreCommitFlag & ","
        strTemp = strTemp & "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strTemp = strTemp & "PreConfirmFlag=" & lPreConfirmFlag & ","
        strTemp = strTemp & "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strTemp = strTemp & "PreOutCustomerNo='" & G_objService.SB_FormatSQLString(strPreOutCustomerNo) & "',"
        strTemp = strTemp & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strTemp = strTemp & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strTemp = strTemp & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strTemp = strTemp & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strTemp = strTemp & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strTemp = strTemp & "Out1ID=" & lOut1ID & ","
        strTemp = strTemp & "Out2ID=" & lOut2ID & ","
        strTemp = strTemp & "Out3ID=" & lOut3ID & ","
        strTemp = strTemp & "OutPreMainType=" & lOutPreMainType & ""
        ' Only the final assignment before this WHERE has no trailing comma; any column appended
        ' after OutPreMainType must add one to that line.
        strTemp = strTemp & " Where OutPreMainID=" & lOutPreMainID

        GetUpdateSQL = strTemp
    End Function

    ''' <summary>
    ''' Builds the INSERT with two lists kept in the same order: the column names, then the values
    ''' at the same positions. OutPreMainID is not listed because the database assigns it and
    ''' SaveToDB reads it back.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTemp As String

        strTemp = "Insert Into MMSOutPreMain ("
        strTemp = strTemp & "OutPreMainCode,"
        strTemp = strTemp & "OutPreMainDate,"
        strTemp = strTemp & "OutPreMainQuantity,"
        strTemp = strTemp & "OutPreMainAmount,"
        strTemp = strTemp & "OutPreMainNote,"
        strTemp = strTemp & "OutPrePersonNo,"
        strTemp = strTemp & "DeparmentNo,"
        strTemp = strTemp & "WareHouseNo,"
        strTemp = strTemp & "PreBuyerNo,"
        strTemp = strTemp & "OutMainID,"
        strTemp = strTemp & "OutPreMainFlowNo,"
        strTemp = strTemp & "OutPreMainPkgQty,"
        strTemp = strTemp & "MakingDate,"
        strTemp = strTemp & "MakingPersonNo,"
        strTemp = strTemp & "HBillID,"
        strTemp = strTemp & "OrderBillID,"
        strTemp = strTemp & "PreCommitFlag,"
        strTemp = strTemp & "PreCommitDate,"
        strTemp = strTemp & "PreCommitPersonNo,"
        strTemp = strTemp & "PreConfirmFlag,"
        strTemp = strTemp & "PreConfirmDate,"
        strTemp = strTemp & "PreConfirmPersonNo,"
        strTemp = strTemp & "PreOutCustomerNo,"
        strTemp = strTemp & "CustomerContactor,"
        strTemp = strTemp & "CustomerTel,"
        strTemp = strTemp & "CustomerFax,"
        strTemp = strTemp & "CustomerEmail,"
        strTemp = strTemp & "CustomerCode,"
        strTemp = strTemp & "Out1ID,"
        strTemp = strTemp & "Out2ID,"
        strTemp = strTemp & "Out3ID,"
        strTemp = strTemp & "OutPreMainType"
        ' Each value below must stay at the same position as its column name above; a shift stores
        ' data in the wrong columns without raising an error.
        strTemp = strTemp & ") Values("
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutPreMainCode) & "',"
        strTemp = strTemp & "'" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & lOutPreMainQuantity & ","
        strTemp = strTemp & cOutPreMainAmount & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutPreMainNote) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutPrePersonNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreBuyerNo) & "',"
        strTemp = strTemp & lOutMainID & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOutPreMainFlowNo) & "',"
        strTemp = strTemp & lOutPreMainPkgQty & ","
        strTemp = strTemp & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strTemp = strTemp & lHBillID & ","
        strTemp = strTemp & lOrderBillID & ","
        strTemp = strTemp & lPreCommitFlag & ","
        strTemp = strTemp & "'" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strTemp = strTemp & lPreConfirmFlag & ","
        strTemp = strTemp & "'" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPreOutCustomerNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strTemp = strTemp & lOut1ID & ","
        strTemp = strTemp & lOut2ID & ","
        strTemp = strTemp & lOut3ID & ","
        strTemp = strTemp & lOutPreMainType & ""
        strTemp = strTemp & ")"

        GetInsertSQL = strTemp
    End Function

    ''' <summary>
    ''' Resets the object to an unsaved record. Link IDs use -1 for "none", which the "&gt; 0" tests
    ''' elsewhere treat as unset. Dates use 1900-01-01, the same value MakeOutCommitCancel writes
    ''' back, and flags use 0.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.NewObj
        lOutPreMainID = -1
        strOutPreMainCode = ""
        dtOutPreMainDate = CDate("1900-01-01")
        lOutPreMainQuantity = 0
        cOutPreMainAmount = 0
        strOutPreMainNote = ""
        strOutPrePersonNo = ""
        strDeparmentNo = ""
        strWareHouseNo = ""
        strPreBuyerNo = ""
        lOutMainID = -1
        strOutPreMainFlowNo = ""
        lOutPreMainPkgQty = 0
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lHBillID = -1
        lOrderBillID = -1
        lPreCommitFlag = 0
        dtPreCommitDate = CDate("1900-01-01")
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = CDate("1900-01-01")
        strPreConfirmPersonNo = ""
        strPreOutCustomerNo = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strCustomerCode = ""
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOutPreMainType = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only RetrieveObj moves to ModifiedObj. A NewObj object stays new so that SaveToDB still
    ''' inserts it, and ModifiedObj and DeletedObj keep their status.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.NewObj
                ' Don't change status
            Case SysObjStatusConstants.ModifiedObj
                ' Don't change status
            Case SysObjStatusConstants.RetrieveObj
                lObjStatus = SysObjStatusConstants.ModifiedObj
            Case SysObjStatusConstants.DeletedObj
                ' Don't change status
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Turns a fully allocated plan into a real outbound document. It loads the plan, refreshes and
    ''' checks the allocated quantities, checks stock on each allocated lot, then saves an
    ''' MMSOutMain, links it back and creates one MMSOutItem per allocation detail row. Each write
    ''' is a separate statement and nothing here rolls back earlier writes.
    ''' </summary>
    Public Function MakeToOutMain(ByVal lMyOutPreMainID As Integer) As Boolean
        If LoadFromDB(lMyOutPreMainID) = False Then
            Return False
        End If
        ' A plan that already has an outbound document is refused, so one plan cannot produce two.
        If lOutMainID > 0 Then
            strErrorMsg = "此定单已出库，不可进行出库处理!"
            Return False
        End If

        Dim strSQL As String
        Dim recTemp As Recordset
        ' ReadyItemQty is recomputed from the detail rows first, so the completeness check below
        ' uses current numbers and not stored ones.
        strSQL = "Update MMSOutPreItem Set ReadyItemQty=(Select ISNULL(SUM(PreItemDtlQty),0) From MMSOutPreItemDtl Where OutPreItemID=MMSOutPreItem.OutPreItemID) Where MMSOutPreItem.OutPreMainID=" & lMyOutPreMainID
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        ' Every item must be exactly allocated. Example: ordered 10 and allocated 8 returns a row
        ' and blocks the conversion; over-allocation such as 12 against 10 also blocks it.
        strSQL = "Select OutPreItemID,OutPreItemQty,ReadyItemQty from MMSOutPreItem Where OutPreItemQty!=ReadyItemQty And (OutPreMainID=" & lMyOutPreMainID & ")"
        recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If recTemp.EOF = False Then
            strErrorMsg = "未配货完成，不可操作!"
            Return False
        End If

        ' Before the stock check, the shipped and allocated totals are refreshed on every lot that
        ' this plan's details draw from. ISNULL makes a lot with no rows count as 0.
        strSQL = "Update MMSInItem Set InItemOutQty=(Select ISNULL(SUM(OutItemQty),0) From MMSOutItem Where InItemID=MMSInItem.InItemID),"
        strSQL = strSQL & "InItemAllocQty=(Select ISNULL(SUM(PreItemDtlQty),0) From MMSOutPreItemDtl Where MMSOutPreItemDtl.InItemID=MMSInItem.InItemID)"
        strSQL = strSQL & " Where InItemID IN (Select InItemID From MMSOutPreItem,MMSOutPreItemDtl Where MMSOutPreItem.OutPreItemID=MMSOutPreItemDtl.OutPreItemID And (MMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & "))"
        G_objService.DB_ExecUpdateSQL(strSQL, False)
        strSQL = "Select OutPreItemDtlID,InItemQty,MMSInItem.InItemID,InItemQty,InItemOutQty,InItemAllocQty,PreItemDtlQty  From MMSOutPreItem,MMSOutPreItemDtl,MMSInItem "
        strSQL = strSQL & " Where MMSOutPreItem.OutPreItemID = MMSOutPreItemDtl.OutPreItemID"
        strSQL = strSQL & " And MMSOutPreItemDtl.InItemID=MMSInItem.InItemID"
        strSQL = strSQL & " And (MMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ")"
        ' Finds each detail row that wants more than the lot still holds. Example: InItemQty 100
        ' and InItemOutQty 70 leave 30; a detail of 40 gives 30 < 40, so the row is returned and
        ' the method stops.
        strSQL = strSQL & " And (InItemQty-InItemOutQty)<PreItemDtlQty"

        recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        If recTemp.EOF = False Then
            strErrorMsg = "库存错误，不可操作!"
            Dim strError As String

            strError = "OutPreMainID=" & lMyOutPreMainID & "  "

            ' Every offending lot is written to the debug log, one line each, before returning, so
            ' the whole list of problems is recorded at once.
            Do While recTemp.EOF = False
                strError = strError & "InItemID=" & G_objService.SB_MyTrim(recTemp.Fields("InItemID").Value)
                strError = strError & " InQty=" & G_objService.SB_MyTrim(recTemp.Fields("InItemQty").Value)
                strError = strError & " OutQty=" & G_objService.SB_MyTrim(recTemp.Fields("InItemOutQty").Value)
                strError = strError & " AllocQty=" & G_objService.SB_MyTrim(recTemp.Fields("PreItemDtlQty").Value)
                strError = strError & vbNewLine
                recTemp.MoveNext()
            Loop
            G_objService.Sys_WriteDebug("进销存严重错误", strError)
            Return False
        End If

        ' The new header copies the plan's department, buyer, customer, warehouse, contact data,
        ' order bill, HBillID and type. Dates are taken from Now, and the person numbers come from
        ' LG_GetParaStr(101).
        Dim myOutMain As New MMSOutMain
        myOutMain.SetService(G_objService)
        myOutMain.OutMainDate = Now
        myOutMain.OutMainCode = strOutPreMainCode
        myOutMain.OutPersonNo = G_objService.LG_GetParaStr(101)
        myOutMain.DepartmentNo = strDeparmentNo
        myOutMain.BuyerNo = strPreBuyerNo
        myOutMain.OutCustomerNo = strPreOutCustomerNo
        myOutMain.WareHouseNo = strWareHouseNo
        myOutMain.MakingDate = Now
        myOutMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        myOutMain.CustomerTel = strCustomerTel
        myOutMain.CustomerFax = strCustomerFax
        myOutMain.CustomerEmail = strCustomerEmail
        myOutMain.CustomerContactor = strCustomerContactor
        myOutMain.CustomerCode = strCustomerCode
        myOutMain.OrderBillID = lOrderBillID
        myOutMain.HBillID = lHBillID
        myOutMain.OutMainType = lOutPreMainType
        If myOutMain.SaveToDB = True Then
            ' The link is written to the database at once; the in-memory lOutMainID is set only
            ' after all items have been created.
            strSQL = "Update MMSOutPreMain Set OutMainID=" & myOutMain.OutMainID & " Where OutPreMainID=" & lMyOutPreMainID.ToString
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            Dim myOutItem As New MMSOutItem
            myOutItem.SetService(G_objService)
            Dim recItems As Recordset
            ' The join gives one row per allocation detail, so an item allocated from two lots
            ' becomes two MMSOutItem rows.
            recItems = G_objService.DB_ExecSelectSQL("Select * From MMSOutPreItem,MMSOutPreItemDtl Where MMSOutPreItem.OutPreItemID=MMSOutPreItemDtl.OutPreItemID And MMSOutPreItem.OutPreMainID=" & lMyOutPreMainID.ToString, False)
            Do While recItems.EOF = False
                myOutItem.ClearData()
                myOutItem.OutMainID = myOutMain.OutMainID
                myOutItem.OutPreItemID = G_objService.SB_MyVal(recItems.Fields("OutPreItemID").Value)
                myOutItem.InItemID = G_objService.SB_MyVal(recItems.Fields("InItemID").Value)
                myOutItem.OutItemType = G_objService.SB_MyVal(recItems.Fields("OutPreItemTye").Value)
                myOutItem.OutItemCargoNo = G_objService.SB_MyTrim(recItems.Fields("OutPreItemCargoNo").Value)
                myOutItem.OutItemColor = G_objService.SB_MyTrim(recItems.Fields("OutPreItemColor").Value)
                ' The quantity is the detail row's allocated amount, not the item's ordered
                ' quantity.
                myOutItem.OutItemQty = G_objService.SB_MyVal(recItems.Fields("PreItemDtlQty").Value)
                myOutItem.OutItemPri = G_objService.SB_MyVal(recItems.Fields("OutPreItemPri").Value)
                ' The amount is worked out here and not read from the plan: a price of 2.5 and a
                ' quantity of 4 give 10.
                myOutItem.OutItemAmount = myOutItem.OutItemPri * myOutItem.OutItemQty
                myOutItem.OutItemPackge = G_objService.SB_MyTrim(recItems.Fields("OutPreItemPackge").Value)
                ' The first failed item ends the loop. The header, its link to the plan and the
                ' items already saved stay in the database.
                If myOutItem.SaveToDB(-1) = False Then
                    strErrorMsg = "生成OutItem错误!"
                    Return False
                End If
                recItems.MoveNext()
            Loop
            lOutMainID = myOutMain.OutMainID
            Return True
        Else
            strErrorMsg = "生成OutMain错误!" & myOutMain.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Recalculates a header's total quantity, package count and amount from its MMSOutPreItem rows
    ''' with correlated subqueries. The throwaway load only confirms that the row exists; this
    ''' object's own fields are not refreshed, so reload afterwards to see the new totals.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim myOutPreMain As New MMSOutPreMain()
        myOutPreMain.SetService(G_objService)
        If myOutPreMain.LoadFromDB(lKeyID) = True Then
            Dim strSQL As String
            ' A plan with no items gets 0 for each total.
            strSQL = "Update MMSOutPreMain Set OutPreMainQuantity=(Select ISNULL(SUM(OutPreItemQty), 0) From MMSOutPreItem Where MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID),"
            strSQL = strSQL & "OutPreMainPkgQty=(Select ISNULL(SUM(OutPrePackageQty), 0) From MMSOutPreItem Where MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID),"
            ' ISNULL is applied around SUM here, so with no items the amount becomes 0, like
            ' the two quantities.
            strSQL = strSQL & "OutPreMainAmount=(Select ISNULL(SUM(OutPreItemAmount), 0) From MMSOutPreItem Where  MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID)"
            strSQL = strSQL & " Where MMSOutPreMain.OutPreMainID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

    ''' <summary>
    ''' 系统自动配货
    ''' </summary>
    ''' <param name="lType">未定</param>
    ''' <param name="lKeyID">出库CPK</param>
    ''' <param name="strAttSQL">未定</param>
    ''' <param name="strOrderBy">未定</param>
    Public Function MakeAllocateAuto(ByVal lType As Integer, ByVal lKeyID As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As Boolean


        ' LoadDataFromDB is called directly, so the fields are replaced but lObjStatus is not
        ' changed; the key is set by hand on the next line.
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        ' The SELECT queries below use this field, so it must be set before them.
        lOutPreMainID = lKeyID

        ' Allocation needs both a warehouse and a customer; either one empty stops the run before
        ' anything is written.
        If strWareHouseNo.Length = 0 Or strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划仓库和委托客户不能为空，请检查！"
            Return False
        End If

        Dim bRes As Boolean
        bRes = True
        ' Messages are cleared here so that the text returned covers only this run's item
        ' failures.
        strErrorMsg = ""
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可自动配货！"
            Return False
        End If

        Dim strSQL As String
        Dim recTemp As Recordset
        ' This query only checks that the plan has any items at all, so an empty plan gets its own
        ' message.
        strSQL = "SELECT OutPreItemID FROM MMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If recTemp.EOF = True Then
            strErrorMsg = "该出库计划下没有货物，不可自动配货！"
            Return False
        End If

        Dim myOutPreItem As New MMSOutPreItem
        myOutPreItem.SetService(G_objService)

        ' Only items still short are processed. Example: ordered 10 with 10 ready is skipped;
        ' ordered 10 with 6 ready is passed on to be allocated.
        recTemp = G_objService.DB_ExecSelectSQL("Select OutPreItemID From MMSOutPreItem Where (MMSOutPreItem.OutPreMainID=" & lKeyID & ") And (OutPreItemQty-ReadyItemQty)>0", False)
        Do While recTemp.EOF = False
            myOutPreItem.ClearData()
            ' A failing item does not stop the loop; its message is added with a "<BR>" separator
            ' and the final result becomes False, so the other items are still allocated. lType,
            ' strAttSQL and strOrderBy are passed through unchanged.
            If myOutPreItem.MakeItemAllocateAuto(lType, recTemp.Fields("OutPreItemID").Value, strAttSQL, strOrderBy) = False Then
                strErrorMsg = strErrorMsg & myOutPreItem.ErrorMessage & "<BR>"
                bRes = False
            End If
            recTemp.MoveNext()
        Loop
        Return bRes
    End Function
    ''' <summary>
    ''' 取消系统自动配货重置配货数量
    ''' </summary>
    ''' <param name="lKeyID">出库主CPK</param>
    Public Function MakeAllocateCancel(ByVal lKeyID As Integer) As Boolean
        ' As in MakeAllocateAuto, the private loader is used and the key is set by hand for the
        ' query below.
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID

        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可取消配货！"
            Return False
        End If


        Dim myOutPreItem As New MMSOutPreItem
        myOutPreItem.SetService(G_objService)
        Dim strSQL As String
        Dim recTemp As Recordset
        strSQL = "SELECT OutPreItemID FROM MMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Unlike automatic allocation, the first item that fails ends the run; items before it
        ' stay cancelled and the ones after it are not touched. A plan with no items succeeds with
        ' nothing to do.
        Do While recTemp.EOF = False
            myOutPreItem.ClearData()
            If myOutPreItem.MakeItemAllocateCancel(recTemp.Fields("OutPreItemID").Value) = False Then
                strErrorMsg = myOutPreItem.ErrorMessage
                Return False
            End If
            recTemp.MoveNext()
        Loop

        Return True
    End Function

    ''' <summary>
    ''' Reverses MakeToOutMain by deleting the linked MMSOutMain through its own Delete. The plan is
    ''' read into a separate instance, so this object's fields are not changed, and this method
    ''' writes nothing to MMSOutPreMain itself.
    ''' </summary>
    Public Function MakeToOutMainCancel(ByVal lMyOutPreMainID As Integer) As Boolean
        Dim myOutPreMain As New MMSOutPreMain()
        myOutPreMain.SetService(G_objService)
        If myOutPreMain.LoadFromDB(lMyOutPreMainID) Then

        Else
            strErrorMsg = "装载OutPreMain错误!" & myOutPreMain.ErrorMessage
            Return False
        End If
        ' OutMainID is -1 when no outbound document exists, so values below 1 mean there is
        ' nothing to reverse.
        If myOutPreMain.OutMainID < 1 Then
            strErrorMsg = "未出库，不可操作!"
            Return False
        End If
        Dim myOutMain As New MMSOutMain
        myOutMain.SetService(G_objService)
        ' Only MMSOutMain.Delete is called here; it decides what happens to the outbound items and
        ' whether deletion is allowed.
        If myOutMain.Delete(myOutPreMain.OutMainID) = False Then
            strErrorMsg = "删除OutMain错误!" & myOutMain.ErrorMessage
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' 库管确认出库表单
    ''' </summary>
    ''' <param name="lKeyID"></param>
    Public Function MakeOutCommit(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim recTemp As Recordset

        ' Fields are reloaded through the private loader, so lOrderBillID is current for the log
        ' entry below. Neither the key nor the status is changed.
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        ' The checks run in this order: warehouse and customer present, not committed yet, not
        ' shipped yet, then at least one item exists.
        If strWareHouseNo.Length = 0 Or strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库客户和仓库信息不能为空，请检查！"
            Return False
        End If

        If lPreCommitFlag > 0 Then
            strErrorMsg = "该订单已库管确认，不可重复进行操作！"
            Return False
        End If

        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可操作！"
            Return False
        End If

        ' The loop body returns on its first pass, so the loop works as an "if empty" check: a
        ' plan with no items is refused.
        strSQL = "SELECT OutPreItemID FROM MMSOutPreItem WHERE OutPreMainID=" & lKeyID
        recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While recTemp.EOF = True
            strErrorMsg = "该入库信息下没有货物，不可确认收货！"
            Return False
        Loop

        ' The flag is set to 1 and the date comes from the server's GETDATE(). The person number
        ' comes from LG_GetParaStr(101) and is escaped before use. The in-memory lPreCommitFlag
        ' still shows the value from before the update.
        strSQL = "Update MMSOutPreMain Set PreCommitFlag=1,PreCommitDate=GETDATE(),PreCommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where OutPreMainID=" & lKeyID

        Dim blRes As Boolean
        blRes = G_objService.DB_ExecUpdateSQL(strSQL, False)
        ' A log entry is written only when the update succeeds, so each logged N->Y change matches
        ' a real one.
        If blRes = True Then
            ' 记录日志
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_OutPreMain, "出库库管确认(CommitFlag) N->Y", lOrderBillID, -1, -1, lKeyID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        Else
            Return blRes
        End If
    End Function
    ''' <summary>
    ''' 取消库管确认出库表单
    ''' </summary>
    ''' <param name="lKeyID"></param>
    Public Function MakeOutCommitCancel(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        Dim myOutPreMain As New MMSOutPreMain()
        Dim blRes As Boolean = False
        myOutPreMain.SetService(G_objService)
        ' A separate instance is loaded, so this object's fields are neither used for the checks
        ' nor changed by them.
        If myOutPreMain.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "OutPreMainID装载数据错误!"
            blRes = False
            Return blRes
        End If
        ' Only an exact 0 counts as uncommitted; a committed row has 1, as written by
        ' MakeOutCommit.
        If myOutPreMain.PreCommitFlag = 0 Then
            strErrorMsg = "此入库计划当前状态为未确认收货！"
            blRes = False
            Return blRes
        End If

        If myOutPreMain.OutMainID > 0 Then
            strErrorMsg = "已经出库完成，不可操作！"
            blRes = False
            Return blRes
        End If

        ' Restores the same values that ClearData uses for a fresh record: flag 0, date 1900-01-01
        ' and an empty person number.
        strSQL = "Update MMSOutPreMain Set PreCommitFlag=0,PreCommitDate='1900-01-01',PreCommitPersonNo='' Where OutPreMainID=" & lKeyID

        If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
            ' 记录日志
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_OutPreMain, "出库库管确认(CommitFlag) Y->N", myOutPreMain.OrderBillID, -1, -1, lKeyID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        Else
            ' On failure the message is taken from the service, replacing anything already in
            ' strErrorMsg.
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If
    End Function
End Class
