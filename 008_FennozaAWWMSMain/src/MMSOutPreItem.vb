' Holds one line of an outbound plan and keeps it in step with its stock allocation. LoadFromDB
' and SaveToDB move the line's own fields, and an object status chooses between insert, update or
' nothing on save. Allocation is done apart from that status. MakeItemAllocateAuto and
' MakeItemAllocateCancel add or delete detail rows, ask MMSInItem to recompute each touched stock
' line, and then call SubCheckReady to write the new allocated total. Allocation, cancelling and
' Delete all refuse once their conditions show the plan already shipped or the line already
' allocated.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' 生产预出库明细 (MMSOutPreItem): one line of an MMS outbound plan. Its stock allocation lives in
''' MMSOutPreItemDtl (OutPreItemID, InItemID, PreItemDtlQty); ReadyItemQty is the allocated total.
''' </summary>
Public Class MMSOutPreItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Chooses SaveToDB's path: Initial inserts, Modified updates, Saved does nothing. ClearData
    ''' sets Initial, LoadFromDB and a successful save set Saved, and setters move Saved to
    ''' Modified.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' No property exposes this key; only LoadFromDB, an insert and ClearData set it, and
    ''' LoadFromDB and Delete fall back to it when given no key.
    ''' </summary>
    Private lOutPreItemID As Integer
    Private lOutPreMainID As Integer
    Private cOutPreItemQty As Decimal
    ''' <summary>
    ''' Changed in the database only by SubCheckReady, since an insert stores 0 and the update
    ''' leaves the column out.
    ''' </summary>
    Private cReadyItemQty As Decimal
    Private cOutPreItemPri As Decimal
    Private cOutPreItemAmount As Decimal
    Private strOutPreItemCargoNo As String
    Private strOutPreItemColor As String
    Private strOutPreItemNote As String
    Private cOutPrePackageQty As Decimal
    Private cOutPreQtyPerPackage As Decimal
    Private strOutPreItemPkgPackge As String

    Public Sub New()
        ClearData()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writing this directly picks the next SaveToDB path. For example, setting Initial on a loaded
    ''' line makes the next save insert a copy as a new row.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Like every setter here, it marks a change only when the value differs, so assigning
            ' an equal value keeps a Saved object from being rewritten.
            If lOutPreMainID <> Value Then lOutPreMainID = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemQty() As Decimal
        Get
            Return cOutPreItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreItemQty <> Value Then cOutPreItemQty = Value : ChangeObjStatus()
        End Set
    End Property

    '已配货数量,由配货明细汇总,只读
    Public ReadOnly Property ReadyItemQty() As Decimal
        Get
            Return cReadyItemQty
        End Get
    End Property

    Public Property OutPreItemPri() As Decimal
        Get
            Return cOutPreItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreItemPri <> Value Then cOutPreItemPri = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemAmount() As Decimal
        Get
            Return cOutPreItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreItemAmount <> Value Then cOutPreItemAmount = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemCargoNo() As String
        Get
            Return strOutPreItemCargoNo
        End Get
        Set(ByVal Value As String)
            If strOutPreItemCargoNo <> Value Then strOutPreItemCargoNo = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemColor() As String
        Get
            Return strOutPreItemColor
        End Get
        Set(ByVal Value As String)
            If strOutPreItemColor <> Value Then strOutPreItemColor = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemNote() As String
        Get
            Return strOutPreItemNote
        End Get
        Set(ByVal Value As String)
            If strOutPreItemNote <> Value Then strOutPreItemNote = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPrePackageQty() As Decimal
        Get
            Return cOutPrePackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPrePackageQty <> Value Then cOutPrePackageQty = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreQtyPerPackage() As Decimal
        Get
            Return cOutPreQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreQtyPerPackage <> Value Then cOutPreQtyPerPackage = Value : ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemPkgPackge() As String
        Get
            Return strOutPreItemPkgPackge
        End Get
        Set(ByVal Value As String)
            If strOutPreItemPkgPackge <> Value Then strOutPreItemPkgPackge = Value : ChangeObjStatus()
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The default -1 means reload the current key; an object never loaded or saved has -1 and
        ' returns False without a message.
        If lKey < 0 Then lKey = lOutPreItemID
        If lKey < 0 Then Return False
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select * From MMSOutPreItem Where OutPreItemID=?", lKey)
        ' ClearData also wipes the key and status, and the message is appended to whatever
        ' strErrorMsg already held.
        If rs.EOF Then
            ClearData()
            strErrorMsg = strErrorMsg & "未找到出库明细!"
            rs.Close()
            Return False
        End If
        lOutPreItemID = lKey
        lOutPreMainID = G_objService.SB_MyVal(rs.Fields("OutPreMainID").Value)
        cOutPreItemQty = G_objService.SB_MyVal(rs.Fields("OutPreItemQty").Value)
        cReadyItemQty = G_objService.SB_MyVal(rs.Fields("ReadyItemQty").Value)
        cOutPreItemPri = G_objService.SB_MyVal(rs.Fields("OutPreItemPri").Value)
        cOutPreItemAmount = G_objService.SB_MyVal(rs.Fields("OutPreItemAmount").Value)
        strOutPreItemCargoNo = G_objService.SB_MyTrim(rs.Fields("OutPreItemCargoNo").Value)
        strOutPreItemColor = G_objService.SB_MyTrim(rs.Fields("OutPreItemColor").Value)
        strOutPreItemNote = G_objService.SB_MyTrim(rs.Fields("OutPreItemNote").Value)
        cOutPrePackageQty = G_objService.SB_MyVal(rs.Fields("OutPrePackageQty").Value)
        cOutPreQtyPerPackage = G_objService.SB_MyVal(rs.Fields("OutPreQtyPerPackage").Value)
        strOutPreItemPkgPackge = G_objService.SB_MyTrim(rs.Fields("OutPreItemPkgPackge").Value)
        ' Marked Saved so that only later setter changes cause an update.
        lObjStatus = SysObjStatusConstants.ObjStatusSaved
        rs.Close()
        Return True
    End Function

    Public Function SaveToDB() As Boolean
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjStatusInitial
                ' The allocated total is written as 0 whatever cReadyItemQty holds, because a new
                ' line has no detail rows yet.
                lOutPreItemID = SubParaInsertID(G_objService, "Insert Into MMSOutPreItem (OutPreMainID,OutPreItemQty,ReadyItemQty,OutPreItemPri,OutPreItemAmount,OutPreItemCargoNo,OutPreItemColor,OutPreItemNote,OutPrePackageQty,OutPreQtyPerPackage,OutPreItemPkgPackge) Values (?,?,0,?,?,?,?,?,?,?,?)",
                    lOutPreMainID, cOutPreItemQty, cOutPreItemPri, cOutPreItemAmount, strOutPreItemCargoNo, strOutPreItemColor, strOutPreItemNote, cOutPrePackageQty, cOutPreQtyPerPackage, strOutPreItemPkgPackge)
                If lOutPreItemID < 1 Then
                    strErrorMsg = "新增数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.ObjStatusModified
                ' ReadyItemQty is not in this update, so saving edits cannot overwrite the total
                ' that SubCheckReady maintains.
                If Not SubParaExec(G_objService, "Update MMSOutPreItem Set OutPreMainID=?,OutPreItemQty=?,OutPreItemPri=?,OutPreItemAmount=?,OutPreItemCargoNo=?,OutPreItemColor=?,OutPreItemNote=?,OutPrePackageQty=?,OutPreQtyPerPackage=?,OutPreItemPkgPackge=? Where OutPreItemID=?",
                        lOutPreMainID, cOutPreItemQty, cOutPreItemPri, cOutPreItemAmount, strOutPreItemCargoNo, strOutPreItemColor, strOutPreItemNote, cOutPrePackageQty, cOutPreQtyPerPackage, strOutPreItemPkgPackge, lOutPreItemID) Then
                    strErrorMsg = "更新数据错误!"
                    Return False
                End If
            Case SysObjStatusConstants.ObjStatusSaved
                Return True
            ' Any other status, such as Deleted, is refused.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                Return False
        End Select
        ' Reached only after a successful insert or update; the Saved case has already returned.
        lObjStatus = SysObjStatusConstants.ObjStatusSaved
        Return True
    End Function

    '删除明细:已配货的不可删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOutPreItemID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        ' A line with any allocated quantity is kept, so detail rows are never left pointing at a
        ' deleted line; MakeItemAllocateCancel must run first.
        If MMSSubGetAllocateQty(G_objService, lKey) > 0 Then
            strErrorMsg = "该货物已配货，请先取消配货！"
            Return False
        End If
        If Not SubParaExec(G_objService, "Delete From MMSOutPreItem Where OutPreItemID=?", lKey) Then
            strErrorMsg = "删除数据错误!"
            Return False
        End If
        ClearData()
        Return True
    End Function

    ''' <summary>
    ''' Returns the object to Initial with key -1, so the next SaveToDB inserts rather than updates.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ObjStatusInitial
        lOutPreItemID = -1
        lOutPreMainID = -1
        cOutPreItemQty = 0
        cReadyItemQty = 0
        cOutPreItemPri = 0
        cOutPreItemAmount = 0
        strOutPreItemCargoNo = ""
        strOutPreItemColor = ""
        strOutPreItemNote = ""
        cOutPrePackageQty = 0
        cOutPreQtyPerPackage = 0
        strOutPreItemPkgPackge = ""
    End Sub

    ''' <summary>
    ''' 自动配货: lType 1 重新配货(先取消原配货), 2 追加配货(只配尚缺的数量).
    ''' Stock is taken from confirmed MMSInItem lines of the plan's warehouse and customer with the
    ''' same cargo number, in strOrderBy order (default InItemID), restricted by strAttSQL. A stock
    ''' line's free quantity is InItemQty-InItemAllocQty: InItemAllocQty (MMSInItem.CheckTotal) sums
    ''' every detail row on the line, shipped ones included.
    ''' </summary>
    Public Function MakeItemAllocateAuto(ByVal lType As Integer, ByVal lMyOutPreItemID As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As Boolean
        ' Only lType 1 cancels first. Any other value keeps the existing allocation and adds only
        ' what is still missing.
        If lType = 1 Then
            If Not MakeItemAllocateCancel(lMyOutPreItemID) Then Return False
        End If
        ' Reloading after the cancel gives fresh quantities, cargo number and plan key for the
        ' steps below.
        If Not LoadFromDB(lMyOutPreItemID) Then Return False

        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select WareHouseNo,PreOutCustomerNo,OutMainID From MMSOutPreMain Where OutPreMainID=?", lOutPreMainID)
        If rs.EOF Then
            strErrorMsg = "未找到出库计划！"
            Return False
        End If
        ' Once the plan has an outbound record, stock taken by it must not change.
        If G_objService.SB_MyVal(rs.Fields("OutMainID").Value) > 0 Then
            strErrorMsg = "该订单已实际出库，不可配货！"
            Return False
        End If

        ' Example: OutPreItemQty 100 with 30 already allocated gives cNeed 70. An over-allocated
        ' line gives a negative value and returns True with nothing changed.
        Dim cNeed As Decimal = cOutPreItemQty - MMSSubGetAllocateQty(G_objService, lMyOutPreItemID)
        If cNeed <= 0 Then Return True

        ' The order decides which stock lines are used first; InItemID takes the oldest-entered
        ' lines first.
        If strOrderBy.Length = 0 Then strOrderBy = "MMSInItem.InItemID"
        ' strAttSQL is pasted straight after the stock filter, so it must be empty or begin with
        ' And. The plan's warehouse and customer are read from the first recordset before rs is
        ' reassigned.
        rs = SubParaSQL(G_objService, "Select MMSInItem.InItemID,(MMSInItem.InItemQty-MMSInItem.InItemAllocQty) AS CanQty From MMSInItem,MMSInMain" _
            & " Where MMSInItem.InMainID=MMSInMain.InMainID And MMSInMain.ConfirmFlag=1 And MMSInMain.WareHouseNo=? And MMSInMain.InCustomerNo=?" _
            & " And MMSInItem.InItemCargoNo=? And (MMSInItem.InItemQty-MMSInItem.InItemAllocQty)>0 " & strAttSQL & " Order By " & strOrderBy,
            G_objService.SB_MyTrim(rs.Fields("WareHouseNo").Value), G_objService.SB_MyTrim(rs.Fields("PreOutCustomerNo").Value), strOutPreItemCargoNo)

        Dim objInItem As New MMSInItem, cQty As Decimal
        objInItem.SetService(G_objService)
        ' Stops when stock runs out or the need is met. For example, with free quantities 50 and
        ' 40 and a need of 70, it takes 50, then 20, leaving 0.
        Do While Not rs.EOF And cNeed > 0
            cQty = G_objService.SB_MyVal(rs.Fields("CanQty").Value)
            ' Capping at cNeed means the last stock line used may keep part of its free quantity.
            If cQty > cNeed Then cQty = cNeed
            SubParaExec(G_objService, "Insert Into MMSOutPreItemDtl (OutPreItemID,InItemID,PreItemDtlQty) Values (?,?,?)", lMyOutPreItemID, G_objService.SB_MyVal(rs.Fields("InItemID").Value), cQty)
            ' Recomputing each stock line right after its insert makes later allocations see the
            ' smaller free quantity.
            objInItem.CheckTotal(G_objService.SB_MyVal(rs.Fields("InItemID").Value))
            cNeed = cNeed - cQty
            rs.MoveNext()
        Loop
        ' The total is written even when stock ran short, so a partial allocation is kept and
        ' visible.
        SubCheckReady(lMyOutPreItemID)

        ' Rows already inserted stay. For example, with only 50 free against a need of 70, the
        ' message reports 20 still missing.
        If cNeed > 0 Then
            strErrorMsg = strOutPreItemCargoNo & "库存不足，尚缺" & cNeed & "！"
            Return False
        End If
        Return True
    End Function

    '取消配货:删除配货明细,重算库存待出数量与已配货数量
    Public Function MakeItemAllocateCancel(ByVal lMyOutPreItemID As Integer) As Boolean
        ' Keys below 1 cannot name a saved line and are refused before any query.
        If lMyOutPreItemID < 1 Then
            strErrorMsg = "OutPreItemID值无效！"
            Return False
        End If
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select MMSOutPreMain.OutMainID From MMSOutPreItem,MMSOutPreMain Where MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID And MMSOutPreItem.OutPreItemID=?", lMyOutPreItemID)
        ' If the join finds no row, because the line or plan is gone, cancelling still goes ahead
        ' and clears any leftover detail rows.
        If Not rs.EOF Then
            If G_objService.SB_MyVal(rs.Fields("OutMainID").Value) > 0 Then
                strErrorMsg = "对应出库计划已经实际出库，不可取消配货！"
                Return False
            End If
        End If
        ' Stock line IDs are read before the delete, because afterwards nothing links them to this
        ' line.
        rs = SubParaSQL(G_objService, "Select Distinct InItemID From MMSOutPreItemDtl Where OutPreItemID=?", lMyOutPreItemID)
        SubParaExec(G_objService, "Delete From MMSOutPreItemDtl Where OutPreItemID=?", lMyOutPreItemID)
        Dim objInItem As New MMSInItem
        objInItem.SetService(G_objService)
        Do While Not rs.EOF
            objInItem.CheckTotal(G_objService.SB_MyVal(rs.Fields("InItemID").Value))
            rs.MoveNext()
        Loop
        ' After the delete, the recomputed total comes from whatever detail rows remain, normally
        ' none.
        SubCheckReady(lMyOutPreItemID)
        Return True
    End Function

    ''' <summary>
    ''' Writes the field and the column together but leaves lObjStatus alone, since the column is
    ''' outside SaveToDB's update.
    ''' </summary>
    Private Sub SubCheckReady(ByVal lMyOutPreItemID As Integer)
        cReadyItemQty = MMSSubGetAllocateQty(G_objService, lMyOutPreItemID)
        SubParaExec(G_objService, "Update MMSOutPreItem Set ReadyItemQty=? Where OutPreItemID=?", cReadyItemQty, lMyOutPreItemID)
    End Sub

    ''' <summary>
    ''' An Initial object stays Initial when edited, so a line that was never saved still inserts on
    ''' its next save.
    ''' </summary>
    Private Sub ChangeObjStatus()
        If lObjStatus = SysObjStatusConstants.ObjStatusSaved Then lObjStatus = SysObjStatusConstants.ObjStatusModified
    End Sub
End Class
