' Holds one SysAccLog row in memory and moves it to and from the database through G_objService,
' which SetService assigns only when it reports a live connection. A new or cleared object is a
' New_Record with key -1. LoadFromDB fills every field from a row and marks it No_Change, and
' after that any setter that really changes a value turns it into Alter_Record through
' ChangeObjStatus. SaveToDB picks the INSERT from GetInsertSQL or the UPDATE from GetUpdateSQL
' based on that status. CopyFromDB loads a row but drops its key so the next save inserts a new
' row. The load, save and delete methods trap errors, return False and add the reason to
' ErrorMessage.
Imports CalvoBex.SysConst
Imports ADODB

''' <summary>
''' One instance is one log row: the private fields mirror the table's columns one to one, and
''' lAccLogID is the key that LoadFromDB, Delete and GetUpdateSQL use.
''' </summary>
Public Class SysAccLog
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New_Record inserts, Alter_Record updates, No_Change saves nothing and
    ''' returns True, and any other value, such as Virtual_Record, fails with the state error. Only
    ''' ChangeObjStatus, the ObjStatus setter and the load, save, copy and clear methods change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths join a fixed message with ErrorToString(). Paths that assign with = replace
    ''' earlier text, while the Quit handlers append to it. ClearData does not reset it, so when a
    ''' nested failure hits both LoadDataFromDB and LoadFromDB, the text is added twice.
    ''' </summary>
    Private strErrorMsg As String

    ' Fields
    Private lAccLogID As Integer
    ''' <summary>
    ''' Type and flag fields such as this one are reset to 0 by ClearData, while the reference ID
    ''' fields are reset to -1.
    ''' </summary>
    Private lAccLogType As Integer
    Private lAccountID As Integer
    ''' <summary>
    ''' GetUpdateSQL writes this value back, but GetInsertSQL ignores it and stores the current
    ''' clock time in its place, so for a new record the value set here is not what gets saved.
    ''' </summary>
    Private dtOperateDate As DateTime
    Private strOperatePersonNo As String
    ''' <summary>
    ''' String fields are reset to "" by ClearData. They are passed through SB_FormatSQLString and
    ''' wrapped in single quotes in both SQL builders.
    ''' </summary>
    Private strInvoiceCode As String
    Private strCallCode As String
    Private strCheckCode As String
    Private strSubAccountCode As String
    ''' <summary>
    ''' Kept as Decimal and written with the invariant culture in both SQL builders, so the text in
    ''' the SQL does not depend on the machine's regional settings.
    ''' </summary>
    Private cOverFeeAmount As Decimal
    Private strOperateNote As String
    Private lTransFlag As Integer
    Private dtTransDate As DateTime
    Private strBankNo As String
    Private lAccountPayType As Integer
    Private strFeeTypeNo As String
    ''' <summary>
    ''' This and the other ID fields down to lOrderBillID are reset to -1 by ClearData. The -1 is
    ''' written as is into INSERT and UPDATE, so an unset reference is stored as -1, not NULL.
    ''' </summary>
    Private lWMSInPreMainID As Integer
    Private lWMSInMainID As Integer
    Private lWMSOutPreMainID As Integer
    Private lWMSOutMainID As Integer
    Private lWMSStkFeeMakeID As Integer
    Private lWMSOutSaleID As Integer
    Private lWMSInventoryID As Integer
    Private lWMSPalletID As Integer
    Private lWMSMortgageID As Integer
    Private lWMSProcessID As Integer
    Private lTrkCarBillID As Integer
    Private lTrkTruckBillID As Integer
    Private lTrkProcessID As Integer
    Private lConMConID As Integer
    Private lConBillID As Integer
    Private lHBillID As Integer
    Private lOrderFeeID As Integer
    Private lInvoiceID As Integer
    Private lVoucherID As Integer
    Private lVoucherFeeID As Integer
    ''' <summary>
    ''' The one string among the reference columns. It resets to "" and is quoted in SQL like the
    ''' other strings, while lMTType next to it resets to 0.
    ''' </summary>
    Private strMTKeyNo As String
    Private lMTType As Integer
    Private lB2CExpressID As Integer
    Private lPriPriceID As Integer
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOut4ID As Integer
    Private lOut5ID As Integer
    ''' <summary>
    ''' Resets to 0 like the other type fields, not to -1 like the IDs around it.
    ''' </summary>
    Private lMstType As Integer
    Private lOrderBillID As Integer

    ' Methods
    Public Sub New()
        ' The base constructor runs first, then SetDefaultNew puts every field at its ClearData
        ' default, so a fresh object is a New_Record with key -1 and SaveToDB on it inserts.
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method reads G_objService, so this must be called with a connected service
    ''' before LoadFromDB, SaveToDB or Delete.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' On a service that is not connected, this returns False and leaves the previously
        ' assigned service in place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function


    ' Properties
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Unlike the column setters, this does not go through ChangeObjStatus, so a caller can
            ' force any state. For example, setting Alter_Record on an unchanged object makes
            ' SaveToDB issue an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the text built up by the failure paths. Read it after a method returns False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the key does not mark the object as altered. It only chooses which row a later
    ''' LoadFromDB(), Delete() or UPDATE targets.
    ''' </summary>
    Public Property AccLogID() As Integer
        Get
            AccLogID = lAccLogID
        End Get
        Set(ByVal Value As Integer)
            lAccLogID = Value
        End Set
    End Property

    Public Property AccLogType() As Integer
        Get
            AccLogType = lAccLogType
        End Get
        Set(ByVal Value As Integer)
            ' Each column setter from here to OrderBillID follows this pattern: an equal value is
            ' ignored, and a different value calls ChangeObjStatus. For a loaded object, setting
            ' AccLogType from 2 to 3 makes it Alter_Record, while setting 3 again changes nothing.
            If lAccLogType <> Value Then
                lAccLogType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountID() As Integer
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Integer)
            If lAccountID <> Value Then
                lAccountID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateDate() As DateTime
        Get
            OperateDate = dtOperateDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime values are compared exactly, so writing back the same loaded date leaves
            ' the status alone.
            If dtOperateDate <> Value Then
                dtOperateDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperatePersonNo() As String
        Get
            OperatePersonNo = strOperatePersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so setting Nothing on a field
            ' holding "" is not counted as a change.
            If strOperatePersonNo <> Value Then
                strOperatePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CallCode() As String
        Get
            CallCode = strCallCode
        End Get
        Set(ByVal Value As String)
            If strCallCode <> Value Then
                strCallCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckCode() As String
        Get
            CheckCode = strCheckCode
        End Get
        Set(ByVal Value As String)
            If strCheckCode <> Value Then
                strCheckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubAccountCode() As String
        Get
            SubAccountCode = strSubAccountCode
        End Get
        Set(ByVal Value As String)
            If strSubAccountCode <> Value Then
                strSubAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverFeeAmount() As Decimal
        Get
            OverFeeAmount = cOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros, so changing 12.5 to 12.50 does not mark the
            ' record altered.
            If cOverFeeAmount <> Value Then
                cOverFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateNote() As String
        Get
            OperateNote = strOperateNote
        End Get
        Set(ByVal Value As String)
            If strOperateNote <> Value Then
                strOperateNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransDate() As DateTime
        Get
            TransDate = dtTransDate
        End Get
        Set(ByVal Value As DateTime)
            If dtTransDate <> Value Then
                dtTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BankNo() As String
        Get
            BankNo = strBankNo
        End Get
        Set(ByVal Value As String)
            If strBankNo <> Value Then
                strBankNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountPayType() As Integer
        Get
            AccountPayType = lAccountPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInPreMainID() As Integer
        Get
            WMSInPreMainID = lWMSInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInPreMainID <> Value Then
                lWMSInPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInMainID() As Integer
        Get
            WMSInMainID = lWMSInMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInMainID <> Value Then
                lWMSInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOutPreMainID() As Integer
        Get
            WMSOutPreMainID = lWMSOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutPreMainID <> Value Then
                lWMSOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOutMainID() As Integer
        Get
            WMSOutMainID = lWMSOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutMainID <> Value Then
                lWMSOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSStkFeeMakeID() As Integer
        Get
            WMSStkFeeMakeID = lWMSStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            If lWMSStkFeeMakeID <> Value Then
                lWMSStkFeeMakeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOutSaleID() As Integer
        Get
            WMSOutSaleID = lWMSOutSaleID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutSaleID <> Value Then
                lWMSOutSaleID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInventoryID() As Integer
        Get
            WMSInventoryID = lWMSInventoryID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInventoryID <> Value Then
                lWMSInventoryID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSPalletID() As Integer
        Get
            WMSPalletID = lWMSPalletID
        End Get
        Set(ByVal Value As Integer)
            If lWMSPalletID <> Value Then
                lWMSPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSMortgageID() As Integer
        Get
            WMSMortgageID = lWMSMortgageID
        End Get
        Set(ByVal Value As Integer)
            If lWMSMortgageID <> Value Then
                lWMSMortgageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSProcessID() As Integer
        Get
            WMSProcessID = lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            If lWMSProcessID <> Value Then
                lWMSProcessID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkTruckBillID() As Integer
        Get
            TrkTruckBillID = lTrkTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkTruckBillID <> Value Then
                lTrkTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkProcessID() As Integer
        Get
            TrkProcessID = lTrkProcessID
        End Get
        Set(ByVal Value As Integer)
            If lTrkProcessID <> Value Then
                lTrkProcessID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal Value As Integer)
            If lConMConID <> Value Then
                lConMConID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderFeeID() As Integer
        Get
            OrderFeeID = lOrderFeeID
        End Get
        Set(ByVal Value As Integer)
            If lOrderFeeID <> Value Then
                lOrderFeeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceID() As Integer
        Get
            InvoiceID = lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherID <> Value Then
                lVoucherID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherFeeID() As Integer
        Get
            VoucherFeeID = lVoucherFeeID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherFeeID <> Value Then
                lVoucherFeeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTKeyNo() As String
        Get
            MTKeyNo = strMTKeyNo
        End Get
        Set(ByVal Value As String)
            If strMTKeyNo <> Value Then
                strMTKeyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTType() As Integer
        Get
            MTType = lMTType
        End Get
        Set(ByVal Value As Integer)
            If lMTType <> Value Then
                lMTType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CExpressID() As Integer
        Get
            B2CExpressID = lB2CExpressID
        End Get
        Set(ByVal Value As Integer)
            If lB2CExpressID <> Value Then
                lB2CExpressID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriPriceID() As Integer
        Get
            PriPriceID = lPriPriceID
        End Get
        Set(ByVal Value As Integer)
            If lPriPriceID <> Value Then
                lPriPriceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then
                lOut4ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then
                lOut5ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstType() As Integer
        Get
            MstType = lMstType
        End Get
        Set(ByVal Value As Integer)
            If lMstType <> Value Then
                lMstType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property



    ' Methods
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error from here on, including a call on an unassigned G_objService, jumps to
        ' Quit, which clears the object and returns False.
        On Error GoTo Quit
        ' With no argument, the key defaults to -1 and the object's own key is used instead. On a
        ' fresh object that key is also -1, so the next check returns False.
        If lKey < 0 Then
            lKey = lAccLogID
        End If
        ' This early exit comes before any error message is set, so ErrorMessage stays as it was.
        If lKey < 0 Then
            Return False
        End If
        LoadFromDB = False
        ' When there is no connection, the message is set here and Quit appends ErrorToString() to
        ' it.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both for a missing row and for a trapped error. Either
            ' way Quit clears the object, so a failed load leaves a blank New_Record, not the old
            ' data.
            If LoadDataFromDB(lKey) Then
                ' The requested key is stored even though LoadDataFromDB already read AccLogID
                ' from the row.
                lAccLogID = lKey
                LoadFromDB = True
            Else
                GoTo Quit
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Quit
        End If
        ' This runs only on success. Marking No_Change makes later setter calls turn the object
        ' into Alter_Record.
        lObjStatus = SysObjStatusConstants.No_Change
        Exit Function
Quit:
        ' Clearing here drops any half-filled fields and resets the key and status, so the object
        ' is never left holding part of a row.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The key defaults the same way as in LoadFromDB. A negative key on both sides returns
        ' False at once.
        If lKey < 0 Then
            lKey = lAccLogID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' This is a shortcut for when the key is already loaded and unchanged: nothing is
        ' reloaded. As on the reload path below, the key is dropped and the status turns to
        ' New_Record.
        If lKey = lAccLogID And lObjStatus = SysObjStatusConstants.No_Change Then
            lAccLogID = -1
            lObjStatus = SysObjStatusConstants.New_Record
            Return True
        End If
        ' If the load fails, LoadFromDB has already cleared the object, so a failed copy also
        ' leaves a blank New_Record.
        If LoadFromDB(lKey) Then
            ' Dropping the key and marking New_Record makes the next SaveToDB insert the loaded
            ' values as a new row instead of updating the source row.
            lAccLogID = -1
            lObjStatus = SysObjStatusConstants.New_Record
            Return True
        End If
        Return False
    End Function

    Public Function SaveToDB() As Boolean
        ' Errors from the SQL builders or service calls jump to Quit and return False with the
        ' message appended.
        On Error GoTo Quit
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' Each branch either returns or jumps to Quit, so the code after End Select is reached
            ' only when there is no connection.
            Select Case lObjStatus
                Case SysObjStatusConstants.New_Record
                    strSQL = GetInsertSQL()
                    ' The INSERT carries no AccLogID. The key comes back from DB_GetInsertID and
                    ' is stored at once, so the object then points at the new row.
                    lAccLogID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive ID counts as success. A returned 0 or -1 keeps the
                    ' New_Record status, so a retry inserts again.
                    If lAccLogID > 0 Then
                        lObjStatus = SysObjStatusConstants.No_Change
                        Return True
                    End If
                    strErrorMsg = "新增数据错误!"
                    GoTo Quit
                ' The UPDATE writes every column, not just the ones changed, and targets the row
                ' given by lAccLogID.
                Case SysObjStatusConstants.Alter_Record
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.No_Change
                        Return True
                    End If
                    strErrorMsg = "更新数据错误!"
                    GoTo Quit
                ' Nothing to write. This returns True even if the row no longer exists in the
                ' database.
                Case SysObjStatusConstants.No_Change
                    Return True
                ' Reached for Virtual_Record or any other state, which can only come from the
                ' ObjStatus setter.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Quit
            End Select
        End If
        strErrorMsg = "没有数据库联结!"
        GoTo Quit
Quit:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key defaults to the object's own key, the same way as in LoadFromDB.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Quit
        Dim strSQL As String
        If lKey < 0 Then
            lKey = lAccLogID
        End If
        ' A missing key returns False with a prompt message and skips Quit, so no ErrorToString()
        ' text is added.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' The statement removes the row with this key. Success is judged only by what
            ' DB_ExecUpdateSQL returns.
            strSQL = "Delete From SysAccLog Where AccLogID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Quit
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Quit
        End If
        ' Once this object's own row is gone, the object is reset to a blank New_Record entry. A
        ' delete of another row leaves it as it was.
        If lKey = lAccLogID Then ClearData()
        Exit Function
Quit:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo Quit
        Dim Rst As Recordset
        ' The SELECT uses *, so the reads below depend on the column names, not their order. A
        ' renamed or dropped column raises an error that goes to Quit.
        Rst = G_objService.DB_ExecSelectSQL("Select * From SysAccLog Where AccLogID = " & CStr(lKey), False)
        ' No matching row: the recordset is closed and False is returned without a message.
        ' LoadFromDB treats this the same way as an error.
        If Rst.EOF Then
            Rst.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        ' Numbers go through SB_MyVal, dates through DB_MyDate and strings through SB_MyTrim. Any
        ' new column must use the helper for its type and be added to ClearData and both SQL
        ' builders too.
        lAccLogID = G_objService.SB_MyVal(Rst.Fields("AccLogID").Value)
        lAccLogType = G_objService.SB_MyVal(Rst.Fields("AccLogType").Value)
        lAccountID = G_objService.SB_MyVal(Rst.Fields("AccountID").Value)
        dtOperateDate = G_objService.DB_MyDate(Rst.Fields("OperateDate").Value)
        strOperatePersonNo = G_objService.SB_MyTrim(Rst.Fields("OperatePersonNo").Value)
        strInvoiceCode = G_objService.SB_MyTrim(Rst.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(Rst.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(Rst.Fields("CheckCode").Value)
        strSubAccountCode = G_objService.SB_MyTrim(Rst.Fields("SubAccountCode").Value)
        cOverFeeAmount = G_objService.SB_MyVal(Rst.Fields("OverFeeAmount").Value)
        strOperateNote = G_objService.SB_MyTrim(Rst.Fields("OperateNote").Value)
        lTransFlag = G_objService.SB_MyVal(Rst.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(Rst.Fields("TransDate").Value)
        strBankNo = G_objService.SB_MyTrim(Rst.Fields("BankNo").Value)
        lAccountPayType = G_objService.SB_MyVal(Rst.Fields("AccountPayType").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(Rst.Fields("FeeTypeNo").Value)
        lWMSInPreMainID = G_objService.SB_MyVal(Rst.Fields("WMSInPreMainID").Value)
        lWMSInMainID = G_objService.SB_MyVal(Rst.Fields("WMSInMainID").Value)
        lWMSOutPreMainID = G_objService.SB_MyVal(Rst.Fields("WMSOutPreMainID").Value)
        lWMSOutMainID = G_objService.SB_MyVal(Rst.Fields("WMSOutMainID").Value)
        lWMSStkFeeMakeID = G_objService.SB_MyVal(Rst.Fields("WMSStkFeeMakeID").Value)
        lWMSOutSaleID = G_objService.SB_MyVal(Rst.Fields("WMSOutSaleID").Value)
        lWMSInventoryID = G_objService.SB_MyVal(Rst.Fields("WMSInventoryID").Value)
        lWMSPalletID = G_objService.SB_MyVal(Rst.Fields("WMSPalletID").Value)
        lWMSMortgageID = G_objService.SB_MyVal(Rst.Fields("WMSMortgageID").Value)
        lWMSProcessID = G_objService.SB_MyVal(Rst.Fields("WMSProcessID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(Rst.Fields("TrkCarBillID").Value)
        lTrkTruckBillID = G_objService.SB_MyVal(Rst.Fields("TrkTruckBillID").Value)
        lTrkProcessID = G_objService.SB_MyVal(Rst.Fields("TrkProcessID").Value)
        lConMConID = G_objService.SB_MyVal(Rst.Fields("ConMConID").Value)
        lConBillID = G_objService.SB_MyVal(Rst.Fields("ConBillID").Value)
        lHBillID = G_objService.SB_MyVal(Rst.Fields("HBillID").Value)
        lOrderFeeID = G_objService.SB_MyVal(Rst.Fields("OrderFeeID").Value)
        lInvoiceID = G_objService.SB_MyVal(Rst.Fields("InvoiceID").Value)
        lVoucherID = G_objService.SB_MyVal(Rst.Fields("VoucherID").Value)
        lVoucherFeeID = G_objService.SB_MyVal(Rst.Fields("VoucherFeeID").Value)
        strMTKeyNo = G_objService.SB_MyTrim(Rst.Fields("MTKeyNo").Value)
        lMTType = G_objService.SB_MyVal(Rst.Fields("MTType").Value)
        lB2CExpressID = G_objService.SB_MyVal(Rst.Fields("B2CExpressID").Value)
        lPriPriceID = G_objService.SB_MyVal(Rst.Fields("PriPriceID").Value)
        lOut1ID = G_objService.SB_MyVal(Rst.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(Rst.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(Rst.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(Rst.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(Rst.Fields("Out5ID").Value)
        lMstType = G_objService.SB_MyVal(Rst.Fields("MstType").Value)
        lOrderBillID = G_objService.SB_MyVal(Rst.Fields("OrderBillID").Value)
        ' The recordset is closed before the normal exit. The Quit path closes it only if it is
        ' still open.
        Rst.Close()
        Exit Function

Quit:
        ' Rst may be Nothing if the SELECT call itself failed. Checking it first keeps the handler
        ' from raising a second error.
        If Not Rst Is Nothing AndAlso Rst.State <> ObjectStateEnum.adStateClosed Then Rst.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '     连接更行的SQL语句,请不要用来增加记录

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Every column except the key is set from the current fields, including OperateDate and
        ' OperatePersonNo, which the INSERT fills from other sources. An update therefore keeps
        ' whatever values were loaded.
        strSQL = "Update " & "SysAccLog" & " Set "
        strSQL = strSQL & "AccLogType=" & CStr(lAccLogType) & ","
        strSQL = strSQL & "AccountID=" & CStr(lAccountID) & ","
        ' Dates are written as year-month-day and 24-hour time in quotes. The same format string
        ' is used in GetInsertSQL.
        strSQL = strSQL & "OperateDate='" & Format(dtOperateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Each string value goes through SB_FormatSQLString before it is placed between single
        ' quotes. Any new string column should do the same.
        strSQL = strSQL & "OperatePersonNo='" & G_objService.SB_FormatSQLString(strOperatePersonNo) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        ' The amount is written with the invariant culture, so 12.5 gives "12.5" whatever the
        ' current culture's decimal separator.
        strSQL = strSQL & "OverFeeAmount=" & cOverFeeAmount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "OperateNote='" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        strSQL = strSQL & "TransFlag=" & CStr(lTransFlag) & ","
        strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BankNo='" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & "AccountPayType=" & CStr(lAccountPayType) & ","
        strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "WMSInPreMainID=" & CStr(lWMSInPreMainID) & ","
        strSQL = strSQL & "WMSInMainID=" & CStr(lWMSInMainID) & ","
        strSQL = strSQL & "WMSOutPreMainID=" & CStr(lWMSOutPreMainID) & ","
        strSQL = strSQL & "WMSOutMainID=" & CStr(lWMSOutMainID) & ","
        strSQL = strSQL & "WMSStkFeeMakeID=" & CStr(lWMSStkFeeMakeID) & ","
        strSQL = strSQL & "WMSOutSaleID=" & CStr(lWMSOutSaleID) & ","
        strSQL = strSQL & "WMSInventoryID=" & CStr(lWMSInventoryID) & ","
        strSQL = strSQL & "WMSPalletID=" & CStr(lWMSPalletID) & ","
        strSQL = strSQL & "WMSMortgageID=" & CStr(lWMSMortgageID) & ","
        strSQL = strSQL & "WMSProcessID=" & CStr(lWMSProcessID) & ","
        strSQL = strSQL & "TrkCarBillID=" & CStr(lTrkCarBillID) & ","
        strSQL = strSQL & "TrkTruckBillID=" & CStr(lTrkTruckBillID) & ","
        strSQL = strSQL & "TrkProcessID=" & CStr(lTrkProcessID) & ","
        strSQL = strSQL & "ConMConID=" & CStr(lConMConID) & ","
        strSQL = strSQL & "ConBillID=" & CStr(lConBillID) & ","
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "OrderFeeID=" & CStr(lOrderFeeID) & ","
        strSQL = strSQL & "InvoiceID=" & CStr(lInvoiceID) & ","
        strSQL = strSQL & "VoucherID=" & CStr(lVoucherID) & ","
        strSQL = strSQL & "VoucherFeeID=" & CStr(lVoucherFeeID) & ","
        strSQL = strSQL & "MTKeyNo='" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        strSQL = strSQL & "MTType=" & CStr(lMTType) & ","
        strSQL = strSQL & "B2CExpressID=" & CStr(lB2CExpressID) & ","
        strSQL = strSQL & "PriPriceID=" & CStr(lPriPriceID) & ","
        strSQL = strSQL & "Out1ID=" & CStr(lOut1ID) & ","
        strSQL = strSQL & "Out2ID=" & CStr(lOut2ID) & ","
        strSQL = strSQL & "Out3ID=" & CStr(lOut3ID) & ","
        strSQL = strSQL & "Out4ID=" & CStr(lOut4ID) & ","
        strSQL = strSQL & "Out5ID=" & CStr(lOut5ID) & ","
        strSQL = strSQL & "MstType=" & CStr(lMstType) & ","
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ""
        ' The target row is lAccLogID. For a loaded object this is the key that LoadFromDB stored.
        strSQL = strSQL & " Where AccLogID=" & CStr(lAccLogID)
        GetUpdateSQL = strSQL
    End Function

    '     连接新增的SQL语句,请不要用来更行记录

    Public Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out so the database assigns it, and SaveToDB reads it back
        ' through DB_GetInsertID.
        strSQL = "Insert Into SysAccLog ("
        strSQL = strSQL & "AccLogType,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "OperateDate,"
        strSQL = strSQL & "OperatePersonNo,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "OperateNote,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "BankNo,"
        strSQL = strSQL & "AccountPayType,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "WMSInPreMainID,"
        strSQL = strSQL & "WMSInMainID,"
        strSQL = strSQL & "WMSOutPreMainID,"
        strSQL = strSQL & "WMSOutMainID,"
        strSQL = strSQL & "WMSStkFeeMakeID,"
        strSQL = strSQL & "WMSOutSaleID,"
        strSQL = strSQL & "WMSInventoryID,"
        strSQL = strSQL & "WMSPalletID,"
        strSQL = strSQL & "WMSMortgageID,"
        strSQL = strSQL & "WMSProcessID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "TrkTruckBillID,"
        strSQL = strSQL & "TrkProcessID,"
        strSQL = strSQL & "ConMConID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderFeeID,"
        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "VoucherID,"
        strSQL = strSQL & "VoucherFeeID,"
        strSQL = strSQL & "MTKeyNo,"
        strSQL = strSQL & "MTType,"
        strSQL = strSQL & "B2CExpressID,"
        strSQL = strSQL & "PriPriceID,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID,"
        strSQL = strSQL & "Out4ID,"
        strSQL = strSQL & "Out5ID,"
        strSQL = strSQL & "MstType,"
        strSQL = strSQL & "OrderBillID"
        strSQL = strSQL & ") Values("
        ' The values must stay in the same order as the column list above. Adding a column means
        ' changing both lists at the same place.
        strSQL = strSQL & CStr(lAccLogType) & ","
        strSQL = strSQL & CStr(lAccountID) & ","
        ' OperateDate is stamped with the current time when the SQL is built, not taken from
        ' dtOperateDate, and the field in memory is not updated to match.
        strSQL = strSQL & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        ' OperatePersonNo is taken from G_objService.LG_GetParaStr(101) instead of
        ' strOperatePersonNo, so the property value is not used for new rows.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        ' The amount is written with the invariant culture, as in GetUpdateSQL.
        strSQL = strSQL & cOverFeeAmount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        strSQL = strSQL & CStr(lTransFlag) & ","
        ' TransDate, unlike OperateDate, is written from the field as it stands, so a cleared
        ' object stores the 1900-01-01 default.
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSQL = strSQL & CStr(lAccountPayType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & CStr(lWMSInPreMainID) & ","
        strSQL = strSQL & CStr(lWMSInMainID) & ","
        strSQL = strSQL & CStr(lWMSOutPreMainID) & ","
        strSQL = strSQL & CStr(lWMSOutMainID) & ","
        strSQL = strSQL & CStr(lWMSStkFeeMakeID) & ","
        strSQL = strSQL & CStr(lWMSOutSaleID) & ","
        strSQL = strSQL & CStr(lWMSInventoryID) & ","
        strSQL = strSQL & CStr(lWMSPalletID) & ","
        strSQL = strSQL & CStr(lWMSMortgageID) & ","
        strSQL = strSQL & CStr(lWMSProcessID) & ","
        strSQL = strSQL & CStr(lTrkCarBillID) & ","
        strSQL = strSQL & CStr(lTrkTruckBillID) & ","
        strSQL = strSQL & CStr(lTrkProcessID) & ","
        strSQL = strSQL & CStr(lConMConID) & ","
        strSQL = strSQL & CStr(lConBillID) & ","
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & CStr(lOrderFeeID) & ","
        strSQL = strSQL & CStr(lInvoiceID) & ","
        strSQL = strSQL & CStr(lVoucherID) & ","
        strSQL = strSQL & CStr(lVoucherFeeID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        strSQL = strSQL & CStr(lMTType) & ","
        strSQL = strSQL & CStr(lB2CExpressID) & ","
        strSQL = strSQL & CStr(lPriPriceID) & ","
        strSQL = strSQL & CStr(lOut1ID) & ","
        strSQL = strSQL & CStr(lOut2ID) & ","
        strSQL = strSQL & CStr(lOut3ID) & ","
        strSQL = strSQL & CStr(lOut4ID) & ","
        strSQL = strSQL & CStr(lOut5ID) & ","
        strSQL = strSQL & CStr(lMstType) & ","
        strSQL = strSQL & CStr(lOrderBillID) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '     清除对象的数据

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting the status first makes the cleared object a New_Record with key -1, so
        ' SaveToDB after ClearData inserts. LoadFromDB, Delete and the constructor all rely on
        ' this.
        lObjStatus = SysObjStatusConstants.New_Record
        lAccLogID = -1
        lAccLogType = 0
        lAccountID = -1
        ' The string is converted to a DateTime on assignment, giving midnight of that day. That
        ' value is what GetUpdateSQL and, for TransDate, GetInsertSQL write when no date was set.
        dtOperateDate = "1900-01-01"
        strOperatePersonNo = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        strSubAccountCode = ""
        cOverFeeAmount = 0
        strOperateNote = ""
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        strBankNo = ""
        lAccountPayType = 0
        strFeeTypeNo = ""
        ' ID references reset to -1 so that an unset link is written as -1 in both SQL builders.
        lWMSInPreMainID = -1
        lWMSInMainID = -1
        lWMSOutPreMainID = -1
        lWMSOutMainID = -1
        lWMSStkFeeMakeID = -1
        lWMSOutSaleID = -1
        lWMSInventoryID = -1
        lWMSPalletID = -1
        lWMSMortgageID = -1
        lWMSProcessID = -1
        lTrkCarBillID = -1
        lTrkTruckBillID = -1
        lTrkProcessID = -1
        lConMConID = -1
        lConBillID = -1
        lHBillID = -1
        lOrderFeeID = -1
        lInvoiceID = -1
        lVoucherID = -1
        lVoucherFeeID = -1
        strMTKeyNo = ""
        lMTType = 0
        lB2CExpressID = -1
        lPriPriceID = -1
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lMstType = 0
        lOrderBillID = -1
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by each column setter after a real change. Only No_Change becomes Alter_Record. A
    ''' New_Record stays new so it is still inserted, and Alter_Record and Virtual_Record are left
    ''' as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.New_Record
            Case SysObjStatusConstants.Alter_Record
            Case SysObjStatusConstants.No_Change
                lObjStatus = SysObjStatusConstants.Alter_Record
            Case SysObjStatusConstants.Virtual_Record
        End Select
    End Sub
End Class
