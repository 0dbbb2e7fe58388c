' Writes and removes the outbound record that an allocated plan turns into. SaveToDB only ever
' inserts a new header row from the current property values and keeps the new key. Delete reverses
' the outbound step in a fixed order. It first reads which stock lines the record's lines drew
' from, then deletes those lines, unlinks the plan, and deletes the header. After that it
' recomputes each stock line. SetService must be given a connected service before either call,
' since both go through G_objService.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' 生产出库单 (MMSOutMain): the outbound record that MMSOutPreMain.MakeToOutMain writes from a fully
''' allocated plan; its lines are MMSOutItem rows.
''' </summary>
Public Class MMSOutMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' Set only when a call fails, and never cleared by a later success, so read it only after a
    ''' False result.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' -1 means no saved row. Only SaveToDB and ClearData change it, which is why OutMainID has no
    ''' setter.
    ''' </summary>
    Private lOutMainID As Integer
    Private strOutMainCode As String
    Private dtOutMainDate As Date
    Private lOutMainType As Integer
    Private strOutPersonNo As String
    Private strDepartmentNo As String
    Private strBuyerNo As String
    Private strOutCustomerNo As String
    Private strWareHouseNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private strCustomerContactor As String
    Private strCustomerCode As String
    ''' <summary>
    ''' Both link IDs start at -1 from ClearData and are written unchanged by SaveToDB, so an unset
    ''' link is stored as -1.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer

    ''' <summary>
    ''' Starting from ClearData gives a new object ID -1 and both dates set to the moment of
    ''' construction.
    ''' </summary>
    Public Sub New()
        ClearData()
    End Sub

    ''' <summary>
    ''' Accepts only a connected service; a disconnected one is refused and the previously stored
    ''' service stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public ReadOnly Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
    End Property

    Public Property OutMainCode() As String
        Get
            Return strOutMainCode
        End Get
        Set(ByVal Value As String)
            strOutMainCode = Value
        End Set
    End Property

    Public Property OutMainDate() As Date
        Get
            Return dtOutMainDate
        End Get
        Set(ByVal Value As Date)
            dtOutMainDate = Value
        End Set
    End Property

    Public Property OutMainType() As Integer
        Get
            Return lOutMainType
        End Get
        Set(ByVal Value As Integer)
            lOutMainType = Value
        End Set
    End Property

    Public Property OutPersonNo() As String
        Get
            Return strOutPersonNo
        End Get
        Set(ByVal Value As String)
            strOutPersonNo = Value
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            strDepartmentNo = Value
        End Set
    End Property

    Public Property BuyerNo() As String
        Get
            Return strBuyerNo
        End Get
        Set(ByVal Value As String)
            strBuyerNo = Value
        End Set
    End Property

    Public Property OutCustomerNo() As String
        Get
            Return strOutCustomerNo
        End Get
        Set(ByVal Value As String)
            strOutCustomerNo = Value
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            strWareHouseNo = Value
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            dtMakingDate = Value
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            strMakingPersonNo = Value
        End Set
    End Property

    Public Property CustomerTel() As String
        Get
            Return strCustomerTel
        End Get
        Set(ByVal Value As String)
            strCustomerTel = Value
        End Set
    End Property

    Public Property CustomerFax() As String
        Get
            Return strCustomerFax
        End Get
        Set(ByVal Value As String)
            strCustomerFax = Value
        End Set
    End Property

    Public Property CustomerEmail() As String
        Get
            Return strCustomerEmail
        End Get
        Set(ByVal Value As String)
            strCustomerEmail = Value
        End Set
    End Property

    Public Property CustomerContactor() As String
        Get
            Return strCustomerContactor
        End Get
        Set(ByVal Value As String)
            strCustomerContactor = Value
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            strCustomerCode = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            lOrderBillID = Value
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            lHBillID = Value
        End Set
    End Property

    '新增出库单(编号由数据库产生)
    Public Function SaveToDB() As Boolean
        ' Checked first so a missing connection gives a readable message instead of a failed
        ' insert.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Return False
        End If
        ' Every call inserts a new row, binding the seventeen values positionally in column order,
        ' and there is no update path. Calling it again on the same object adds a second row, and
        ' the key of the newest row comes back from SubParaInsertID.
        lOutMainID = SubParaInsertID(G_objService, "Insert Into MMSOutMain (OutMainCode,OutMainDate,OutMainType,OutPersonNo,DepartmentNo,BuyerNo,OutCustomerNo,WareHouseNo,MakingDate,MakingPersonNo,CustomerTel,CustomerFax,CustomerEmail,CustomerContactor,CustomerCode,OrderBillID,HBillID) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)",
            strOutMainCode, dtOutMainDate, lOutMainType, strOutPersonNo, strDepartmentNo, strBuyerNo, strOutCustomerNo, strWareHouseNo, dtMakingDate, strMakingPersonNo,
            strCustomerTel, strCustomerFax, strCustomerEmail, strCustomerContactor, strCustomerCode, lOrderBillID, lHBillID)
        ' A key below 1 counts as a failed insert; lOutMainID then keeps that returned value
        ' rather than -1.
        If lOutMainID < 1 Then
            strErrorMsg = "新增数据错误!"
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' 删除出库单: its MMSOutItem lines go first, the plan linked to it is set back to not-out
    ''' (OutMainID=-1), and the stock lines it took from get their outbound totals recomputed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' With no argument the object's own key is used; after ClearData that is -1 and the call
        ' is refused.
        If lKey < 0 Then lKey = lOutMainID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        ' The stock line IDs are read before the detail rows are deleted, because afterwards
        ' nothing links them to this record. Distinct lists each stock line once even when several
        ' lines drew from it.
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select Distinct InItemID From MMSOutItem Where OutMainID=?", lKey)
        If Not SubParaExec(G_objService, "Delete From MMSOutItem Where OutMainID=?", lKey) Then
            strErrorMsg = "删除出库明细错误!"
            Return False
        End If
        ' Setting the plan's OutMainID back to -1 lets MMSOutPreItem allocate and cancel again,
        ' since both refuse while OutMainID is above 0.
        SubParaExec(G_objService, "Update MMSOutPreMain Set OutMainID=-1 Where OutMainID=?", lKey)
        If Not SubParaExec(G_objService, "Delete From MMSOutMain Where OutMainID=?", lKey) Then
            strErrorMsg = "删除数据错误!"
            Return False
        End If
        ' Totals are recomputed only after the detail and header rows are gone, so each stock
        ' line's figures no longer count the removed lines.
        Dim objInItem As New MMSInItem
        objInItem.SetService(G_objService)
        Do While Not rs.EOF
            objInItem.CheckTotal(G_objService.SB_MyVal(rs.Fields("InItemID").Value))
            rs.MoveNext()
        Loop
        ' Resetting to ID -1 means a second Delete without a key is refused instead of running
        ' against the same rows.
        ClearData()
        Return True
    End Function

    ''' <summary>
    ''' Text fields become empty strings and IDs -1. Both dates take the current time, so a record
    ''' saved without setting them carries the time of the last reset.
    ''' </summary>
    Public Sub ClearData()
        lOutMainID = -1
        strOutMainCode = ""
        dtOutMainDate = Now
        lOutMainType = 0
        strOutPersonNo = ""
        strDepartmentNo = ""
        strBuyerNo = ""
        strOutCustomerNo = ""
        strWareHouseNo = ""
        dtMakingDate = Now
        strMakingPersonNo = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strCustomerContactor = ""
        strCustomerCode = ""
        lOrderBillID = -1
        lHBillID = -1
    End Sub
End Class
