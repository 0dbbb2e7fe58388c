' Maps one row of the SysAccLog table onto an object that has one private field per column, and
' tracks whether those values are new, edited or already stored. SaveToDB uses that status to
' decide between an INSERT, an UPDATE and doing nothing. A caller creates the object, which starts
' cleared as a blank new entry, and gives it a connected service through SetService. It then
' either sets properties and saves to insert, or loads by AccLogID, changes properties and saves
' to update. Each data property setter other than AccLogID moves an Orginal object to Edit when
' its value actually changes. All SQL is built from the fields and run through G_objService.
' SaveToDB and Delete report failure with False plus ErrorMessage, while LoadFromDB only returns
' False.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports CalvoBex.SysFunction

Public Class SysAccLog
    Inherits CalvoBex.SysBaseCargo
    
#Region "基本属性及方法"
    ''' <summary>
    ''' The constructor only resets the fields through SetDefaultNew, so a new object has status
    ''' None, AccLogID -1 and the defaults from ClearData. It does not touch the database. Every
    ''' database method goes through G_objService, which SetService assigns.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' G_objService is not declared in this class, but every load, save and delete runs through it.
    ''' This method hands it over only when the service reports a live connection. If the service is
    ''' not connected, it returns False and leaves G_objService as it was, so the caller must check
    ''' the result before loading or saving.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Holds the save state that SaveToDB switches on. None means insert, Edit means update and
    ''' Orginal means nothing to write. Any other value, such as Locked, makes SaveToDB fail. The
    ''' load, save, delete and clear paths write this field directly, and ChangeObjStatus only ever
    ''' moves it from Orginal to Edit.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the same status again is a no-op. Any other value is taken as given, so a
            ' caller can force Edit to make the next SaveToDB issue an UPDATE, or set Locked to
            ' make it refuse.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Only SaveToDB and Delete write this, and nothing clears it on success. After a True return
    ''' it may still hold the text of an earlier failure, so read it only right after a False return
    ''' from one of those two methods.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region

#Region "属性定义"
    Private lAccLogID As Integer
    ''' <summary>
    ''' This is the key used by LoadFromDB, Delete and the Where clause of GetUpdateSQL. Unlike the
    ''' other setters, it does not call ChangeObjStatus. Setting it on an Edit object therefore
    ''' redirects the next UPDATE to a different row without any other change of state.
    ''' </summary>
    Public Property AccLogID() As Integer
        Get
            AccLogID = lAccLogID
        End Get
        Set(ByVal Value As Integer)
            lAccLogID = Value
        End Set
    End Property


    Private lAccLogType As Integer
    ''' <summary>
    ''' Each data property below follows this pattern. The setter writes the field and calls
    ''' ChangeObjStatus only when the new value differs. For example, after a successful save the
    ''' status is Orginal, and setting AccLogType from 3 to 3 leaves it Orginal, so SaveToDB returns
    ''' True without SQL. Setting it from 3 to 4 moves the status to Edit, and the next SaveToDB
    ''' runs an UPDATE.
    ''' </summary>
    Public Property AccLogType() As Integer
        Get
            AccLogType = lAccLogType
        End Get
        Set(ByVal Value As Integer)
            If lAccLogType <> Value Then
                lAccLogType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lAccountID As Integer
    Public Property AccountID() As Integer
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Integer)
            If lAccountID <> Value Then
                lAccountID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private dtOperateDate As Date
    ''' <summary>
    ''' A Date field that ClearData sets to 1900-01-01. The SQL builders format it as 'yyyy-MM-dd
    ''' HH:mm:ss', so a cleared value is written as '1900-01-01 00:00:00'.
    ''' </summary>
    Public Property OperateDate() As Date
        Get
            OperateDate = dtOperateDate
        End Get
        Set(ByVal Value As Date)
            If dtOperateDate <> Value Then
                dtOperateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strOperatePersonNo As String
    Public Property OperatePersonNo() As String
        Get
            OperatePersonNo = strOperatePersonNo
        End Get
        Set(ByVal Value As String)
            ' String fields start as "" from ClearData, not Nothing. The inequality test therefore
            ' compares ordinary strings, and assigning "" to a cleared field does not mark the
            ' object changed.
            If strOperatePersonNo <> Value Then
                strOperatePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strInvoiceCode As String
    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strCallCode As String
    Public Property CallCode() As String
        Get
            CallCode = strCallCode
        End Get
        Set(ByVal Value As String)
            If strCallCode <> Value Then
                strCallCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strCheckCode As String
    Public Property CheckCode() As String
        Get
            CheckCode = strCheckCode
        End Get
        Set(ByVal Value As String)
            If strCheckCode <> Value Then
                strCheckCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strSubAccountCode As String
    Public Property SubAccountCode() As String
        Get
            SubAccountCode = strSubAccountCode
        End Get
        Set(ByVal Value As String)
            If strSubAccountCode <> Value Then
                strSubAccountCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' This is the only Decimal column. It is cleared to 0D and written into the SQL as bare text
    ''' without quotes. LoadDataFromDB reads it through SB_MyVal like the integer columns.
    ''' </summary>
    Private cOverFeeAmount As Decimal
    Public Property OverFeeAmount() As Decimal
        Get
            OverFeeAmount = cOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cOverFeeAmount <> Value Then
                cOverFeeAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strOperateNote As String
    Public Property OperateNote() As String
        Get
            OperateNote = strOperateNote
        End Get
        Set(ByVal Value As String)
            If strOperateNote <> Value Then
                strOperateNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lTransFlag As Integer
    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private dtTransDate As Date
    Public Property TransDate() As Date
        Get
            TransDate = dtTransDate
        End Get
        Set(ByVal Value As Date)
            If dtTransDate <> Value Then
                dtTransDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strBankNo As String
    Public Property BankNo() As String
        Get
            BankNo = strBankNo
        End Get
        Set(ByVal Value As String)
            If strBankNo <> Value Then
                strBankNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lAccountPayType As Integer
    Public Property AccountPayType() As Integer
        Get
            AccountPayType = lAccountPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strFeeTypeNo As String
    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSInPreMainID As Integer
    ''' <summary>
    ''' The link IDs from here down default to -1 in ClearData, not 0. A row inserted from a blank
    ''' object therefore stores -1 in every link column that the caller did not set.
    ''' </summary>
    Public Property WMSInPreMainID() As Integer
        Get
            WMSInPreMainID = lWMSInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInPreMainID <> Value Then
                lWMSInPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSInMainID As Integer
    Public Property WMSInMainID() As Integer
        Get
            WMSInMainID = lWMSInMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInMainID <> Value Then
                lWMSInMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSOutPreMainID As Integer
    Public Property WMSOutPreMainID() As Integer
        Get
            WMSOutPreMainID = lWMSOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutPreMainID <> Value Then
                lWMSOutPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSOutMainID As Integer
    Public Property WMSOutMainID() As Integer
        Get
            WMSOutMainID = lWMSOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutMainID <> Value Then
                lWMSOutMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSStkFeeMakeID As Integer
    Public Property WMSStkFeeMakeID() As Integer
        Get
            WMSStkFeeMakeID = lWMSStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            If lWMSStkFeeMakeID <> Value Then
                lWMSStkFeeMakeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSOutSaleID As Integer
    Public Property WMSOutSaleID() As Integer
        Get
            WMSOutSaleID = lWMSOutSaleID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutSaleID <> Value Then
                lWMSOutSaleID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSInventoryID As Integer
    Public Property WMSInventoryID() As Integer
        Get
            WMSInventoryID = lWMSInventoryID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInventoryID <> Value Then
                lWMSInventoryID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSPalletID As Integer
    Public Property WMSPalletID() As Integer
        Get
            WMSPalletID = lWMSPalletID
        End Get
        Set(ByVal Value As Integer)
            If lWMSPalletID <> Value Then
                lWMSPalletID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSMortgageID As Integer
    Public Property WMSMortgageID() As Integer
        Get
            WMSMortgageID = lWMSMortgageID
        End Get
        Set(ByVal Value As Integer)
            If lWMSMortgageID <> Value Then
                lWMSMortgageID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSProcessID As Integer
    Public Property WMSProcessID() As Integer
        Get
            WMSProcessID = lWMSProcessID
        End Get
        Set(ByVal Value As Integer)
            If lWMSProcessID <> Value Then
                lWMSProcessID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lTrkCarBillID As Integer
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lTrkTruckBillID As Integer
    Public Property TrkTruckBillID() As Integer
        Get
            TrkTruckBillID = lTrkTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkTruckBillID <> Value Then
                lTrkTruckBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lTrkProcessID As Integer
    Public Property TrkProcessID() As Integer
        Get
            TrkProcessID = lTrkProcessID
        End Get
        Set(ByVal Value As Integer)
            If lTrkProcessID <> Value Then
                lTrkProcessID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lConMConID As Integer
    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal Value As Integer)
            If lConMConID <> Value Then
                lConMConID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lConBillID As Integer
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lHBillID As Integer
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOrderFeeID As Integer
    Public Property OrderFeeID() As Integer
        Get
            OrderFeeID = lOrderFeeID
        End Get
        Set(ByVal Value As Integer)
            If lOrderFeeID <> Value Then
                lOrderFeeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lInvoiceID As Integer
    Public Property InvoiceID() As Integer
        Get
            InvoiceID = lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lVoucherID As Integer
    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherID <> Value Then
                lVoucherID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lVoucherFeeID As Integer
    Public Property VoucherFeeID() As Integer
        Get
            VoucherFeeID = lVoucherFeeID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherFeeID <> Value Then
                lVoucherFeeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strMTKeyNo As String
    ''' <summary>
    ''' MTKeyNo is one of the string columns. It goes through SB_FormatSQLString and is quoted in
    ''' both SQL builders, while its companion MTType is an integer that defaults to 0.
    ''' </summary>
    Public Property MTKeyNo() As String
        Get
            MTKeyNo = strMTKeyNo
        End Get
        Set(ByVal Value As String)
            If strMTKeyNo <> Value Then
                strMTKeyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lMTType As Integer
    Public Property MTType() As Integer
        Get
            MTType = lMTType
        End Get
        Set(ByVal Value As Integer)
            If lMTType <> Value Then
                lMTType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lB2CExpressID As Integer
    Public Property B2CExpressID() As Integer
        Get
            B2CExpressID = lB2CExpressID
        End Get
        Set(ByVal Value As Integer)
            If lB2CExpressID <> Value Then
                lB2CExpressID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lPriPriceID As Integer
    Public Property PriPriceID() As Integer
        Get
            PriPriceID = lPriPriceID
        End Get
        Set(ByVal Value As Integer)
            If lPriPriceID <> Value Then
                lPriPriceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOut1ID As Integer
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOut2ID As Integer
    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOut3ID As Integer
    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOut4ID As Integer
    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then
                lOut4ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOut5ID As Integer
    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then
                lOut5ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lMstType As Integer
    Public Property MstType() As Integer
        Get
            MstType = lMstType
        End Get
        Set(ByVal Value As Integer)
            If lMstType <> Value Then
                lMstType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lOrderBillID As Integer
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lWMSMortReleaseID As Integer
    Public Property WMSMortReleaseID() As Integer
        Get
            WMSMortReleaseID = lWMSMortReleaseID
        End Get
        Set(ByVal Value As Integer)
            If lWMSMortReleaseID <> Value Then
                lWMSMortReleaseID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private lCheckNoteID As Integer
    Public Property CheckNoteID() As Integer
        Get
            CheckNoteID = lCheckNoteID
        End Get
        Set(ByVal Value As Integer)
            If lCheckNoteID <> Value Then
                lCheckNoteID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Private strCRMAGREEMENTNO As String
    ''' <summary>
    ''' CRMAGREEMENTNO is the last column in both GetUpdateSQL and GetInsertSQL, which is why those
    ''' builders end it without a trailing comma. A new column added after it must move that comma.
    ''' </summary>
    Public Property CRMAGREEMENTNO() As String
        Get
            CRMAGREEMENTNO = strCRMAGREEMENTNO
        End Get
        Set(ByVal Value As String)
            If strCRMAGREEMENTNO <> Value Then
                strCRMAGREEMENTNO = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "类操作函数"
    ''' <summary>
    ''' The key defaults to the object's own AccLogID. A fresh object still holds -1, so
    ''' LoadFromDB() with no argument returns False and leaves the fields untouched. A key of 0
    ''' passes both checks and is queried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lAccLogID

        If lKey < 0 Then Return False

        ' LoadDataFromDB fills the fields directly, bypassing the setters, so no status change
        ' happens during the read. The key is copied in afterwards, because the loader never reads
        ' the AccLogID column.
        If LoadDataFromDB(lKey) = True Then
            lAccLogID = lKey
            ' The status becomes Edit, not Orginal. A SaveToDB straight after a load therefore
            ' issues an UPDATE that writes the loaded values back. It also means the CopyFromDB
            ' shortcut never applies to an object that was only loaded.
            lObjStatus = SysObjStatusConstants.Edit
            Return True
        Else
            ' A missing row or a failed read resets the whole object to a blank new entry. For
            ' example, LoadFromDB(99) with no row 99 leaves AccLogID -1 and status None. It also
            ' wipes out any fields that LoadDataFromDB had filled before it failed.
            Call ClearData()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row. The values stay, but AccLogID becomes
    ''' -1 and the status None, so the next SaveToDB inserts a new row. For example, CopyFromDB(30)
    ''' reads row 30 and then detaches it, and saving gives the copy a fresh ID.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lAccLogID

        If lKey < 0 Then Return False

        ' This shortcut runs only when the status is Orginal, and only a successful SaveToDB sets
        ' that. The fields then already match the stored row, so no read is needed. As on the
        ' reload path, lAccLogID drops to -1 and the status to None, so the next SaveToDB inserts.
        If lKey = lAccLogID And lObjStatus = SysObjStatusConstants.Orginal Then
            lAccLogID = -1
            lObjStatus = SysObjStatusConstants.None
            Return True
        End If

        ' This reload path is taken whenever the shortcut does not apply, including for an object
        ' in Edit state. So CopyFromDB(25) on a loaded and edited object rereads row 25 and
        ' discards the unsaved changes. On failure, LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) = True Then
            lAccLogID = -1
            lObjStatus = SysObjStatusConstants.None
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Switches on lObjStatus to choose the write. None inserts, Edit updates, Orginal returns True
    ''' without touching the database, and any other status fails. Every success leaves the status
    ''' at Orginal, so calling it twice in a row writes only once.
    ''' </summary>
    Function SaveToDB() As Boolean
        Dim strSql As String = String.Empty

        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.None
                    strSql = GetInsertSQL()
                    ' The insert SQL leaves AccLogID out, and the new key comes back from
                    ' DB_GetInsertID. The returned value is stored even when it is not positive.
                    ' For example, a return of 101 gives AccLogID 101 with status Orginal, while a
                    ' return of 0 leaves AccLogID 0 with status still None, so a retry inserts
                    ' again.
                    lAccLogID = G_objService.DB_GetInsertID(strSql, False)

                    If lAccLogID > 0 Then
                        lObjStatus = SysObjStatusConstants.Orginal

                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.Edit
                    ' The UPDATE targets the current lAccLogID. If it fails, the status stays Edit
                    ' and the same changes are retried by the next call.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = SysObjStatusConstants.Orginal

                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.Orginal
                    Return True

                ' This branch is reached with Locked, or with any other value set through
                ' ObjStatus. The object's values are not written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False

            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The key defaults to this object's AccLogID. A fresh object with -1 fails at once with an
    ''' error message. A key other than this object's ID deletes that row and leaves this object as
    ''' it is. For example, Delete(40) on an object holding row 25 removes row 40 only.
    ''' </summary>
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String = String.Empty
        If lKey < 0 Then lKey = lAccLogID

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' This checks that the row exists before deleting it. The check reads it into a second
        ' object, so this object's fields are left as they are.
        Dim objChk As New SysAccLog
        ' The checking object is given the same service, so its LoadFromDB reads through the same
        ' connection as the delete that follows.
        objChk.SetService(G_objService)
        If Not objChk.LoadFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer, so CStr yields plain digits. For example, 25 gives "Delete From
        ' SysAccLog Where AccLogID= 25".
        strSql = "Delete From SysAccLog Where AccLogID= " & CStr(lKey)

        Try
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                ' Once this object's own row is gone, the object is reset to a blank new entry.
                ' Saving it again would insert a new row.
                If lKey = lAccLogID Then
                    lObjStatus = SysObjStatusConstants.None
                    Call ClearData()
                End If

                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the row with the given key into the private fields without changing the status or
    ''' AccLogID, and leaves both to LoadFromDB. It returns False when the query yields Nothing or
    ''' no rows, or when any step throws, such as a column missing from the result.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As DataTable

        Try
            ' Select * is read by column name below. Only the first row is used, so if several
            ' rows match, the rest are ignored.
            rsTemp = G_objService.DB_ExecSelectSQLTable("Select * From SysAccLog Where AccLogID= " & CStr(lKey), False)
            If rsTemp Is Nothing Then Return False
            If rsTemp.Rows.Count = 0 Then Return False

            ' Each column is converted by its type. Integer and Decimal columns go through
            ' SB_MyVal, the two date columns through DB_MyDate, and string columns through
            ' SB_MyTrim. Assigning the fields directly, rather than through the properties, keeps
            ' ChangeObjStatus out of the load.
            lAccLogType = G_objService.SB_MyVal(rsTemp.Rows(0)("AccLogType"))
            lAccountID = G_objService.SB_MyVal(rsTemp.Rows(0)("AccountID"))
            dtOperateDate = G_objService.DB_MyDate(rsTemp.Rows(0)("OperateDate"))
            strOperatePersonNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("OperatePersonNo"))
            strInvoiceCode = G_objService.SB_MyTrim(rsTemp.Rows(0)("InvoiceCode"))
            strCallCode = G_objService.SB_MyTrim(rsTemp.Rows(0)("CallCode"))
            strCheckCode = G_objService.SB_MyTrim(rsTemp.Rows(0)("CheckCode"))
            strSubAccountCode = G_objService.SB_MyTrim(rsTemp.Rows(0)("SubAccountCode"))
            cOverFeeAmount = G_objService.SB_MyVal(rsTemp.Rows(0)("OverFeeAmount"))
            strOperateNote = G_objService.SB_MyTrim(rsTemp.Rows(0)("OperateNote"))
            lTransFlag = G_objService.SB_MyVal(rsTemp.Rows(0)("TransFlag"))
            dtTransDate = G_objService.DB_MyDate(rsTemp.Rows(0)("TransDate"))
            strBankNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("BankNo"))
            lAccountPayType = G_objService.SB_MyVal(rsTemp.Rows(0)("AccountPayType"))
            strFeeTypeNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("FeeTypeNo"))
            lWMSInPreMainID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSInPreMainID"))
            lWMSInMainID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSInMainID"))
            lWMSOutPreMainID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSOutPreMainID"))
            lWMSOutMainID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSOutMainID"))
            lWMSStkFeeMakeID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSStkFeeMakeID"))
            lWMSOutSaleID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSOutSaleID"))
            lWMSInventoryID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSInventoryID"))
            lWMSPalletID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSPalletID"))
            lWMSMortgageID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSMortgageID"))
            lWMSProcessID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSProcessID"))
            lTrkCarBillID = G_objService.SB_MyVal(rsTemp.Rows(0)("TrkCarBillID"))
            lTrkTruckBillID = G_objService.SB_MyVal(rsTemp.Rows(0)("TrkTruckBillID"))
            lTrkProcessID = G_objService.SB_MyVal(rsTemp.Rows(0)("TrkProcessID"))
            lConMConID = G_objService.SB_MyVal(rsTemp.Rows(0)("ConMConID"))
            lConBillID = G_objService.SB_MyVal(rsTemp.Rows(0)("ConBillID"))
            lHBillID = G_objService.SB_MyVal(rsTemp.Rows(0)("HBillID"))
            lOrderFeeID = G_objService.SB_MyVal(rsTemp.Rows(0)("OrderFeeID"))
            lInvoiceID = G_objService.SB_MyVal(rsTemp.Rows(0)("InvoiceID"))
            lVoucherID = G_objService.SB_MyVal(rsTemp.Rows(0)("VoucherID"))
            lVoucherFeeID = G_objService.SB_MyVal(rsTemp.Rows(0)("VoucherFeeID"))
            strMTKeyNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("MTKeyNo"))
            lMTType = G_objService.SB_MyVal(rsTemp.Rows(0)("MTType"))
            lB2CExpressID = G_objService.SB_MyVal(rsTemp.Rows(0)("B2CExpressID"))
            lPriPriceID = G_objService.SB_MyVal(rsTemp.Rows(0)("PriPriceID"))
            lOut1ID = G_objService.SB_MyVal(rsTemp.Rows(0)("Out1ID"))
            lOut2ID = G_objService.SB_MyVal(rsTemp.Rows(0)("Out2ID"))
            lOut3ID = G_objService.SB_MyVal(rsTemp.Rows(0)("Out3ID"))
            lOut4ID = G_objService.SB_MyVal(rsTemp.Rows(0)("Out4ID"))
            lOut5ID = G_objService.SB_MyVal(rsTemp.Rows(0)("Out5ID"))
            lMstType = G_objService.SB_MyVal(rsTemp.Rows(0)("MstType"))
            lOrderBillID = G_objService.SB_MyVal(rsTemp.Rows(0)("OrderBillID"))
            lWMSMortReleaseID = G_objService.SB_MyVal(rsTemp.Rows(0)("WMSMortReleaseID"))
            lCheckNoteID = G_objService.SB_MyVal(rsTemp.Rows(0)("CheckNoteID"))
            strCRMAGREEMENTNO = G_objService.SB_MyTrim(rsTemp.Rows(0)("CRMAGREEMENTNO"))

            Return True
        Catch ex As Exception
            ' Failures here are only written to the debug log. No ErrorMessage is set, and some
            ' fields may already hold values from the row, which LoadFromDB then clears.
            Call G_objService.Sys_WriteDebug("SysAccLog.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every column except AccLogID from the private fields, with no
    ''' change tracking per column. Integer and Decimal values are concatenated bare. Dates are
    ''' quoted in 'yyyy-MM-dd HH:mm:ss' form, and strings are quoted after SB_FormatSQLString. For
    ''' example, AccLogType 2 and AccountID 15 start the text as "Update SysAccLog Set AccLogType
    ''' =2,AccountID =15,".
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSql As String = "Update SysAccLog Set "

        strSql = strSql & "AccLogType =" & lAccLogType & ","
        strSql = strSql & "AccountID =" & lAccountID & ","
        strSql = strSql & "OperateDate ='" & Format(dtOperateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "OperatePersonNo ='" & G_objService.SB_FormatSQLString(strOperatePersonNo) & "',"
        strSql = strSql & "InvoiceCode ='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSql = strSql & "CallCode ='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSql = strSql & "CheckCode ='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSql = strSql & "SubAccountCode ='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSql = strSql & "OverFeeAmount =" & cOverFeeAmount & ","
        strSql = strSql & "OperateNote ='" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        strSql = strSql & "TransFlag =" & lTransFlag & ","
        strSql = strSql & "TransDate ='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "BankNo ='" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSql = strSql & "AccountPayType =" & lAccountPayType & ","
        strSql = strSql & "FeeTypeNo ='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSql = strSql & "WMSInPreMainID =" & lWMSInPreMainID & ","
        strSql = strSql & "WMSInMainID =" & lWMSInMainID & ","
        strSql = strSql & "WMSOutPreMainID =" & lWMSOutPreMainID & ","
        strSql = strSql & "WMSOutMainID =" & lWMSOutMainID & ","
        strSql = strSql & "WMSStkFeeMakeID =" & lWMSStkFeeMakeID & ","
        strSql = strSql & "WMSOutSaleID =" & lWMSOutSaleID & ","
        strSql = strSql & "WMSInventoryID =" & lWMSInventoryID & ","
        strSql = strSql & "WMSPalletID =" & lWMSPalletID & ","
        strSql = strSql & "WMSMortgageID =" & lWMSMortgageID & ","
        strSql = strSql & "WMSProcessID =" & lWMSProcessID & ","
        strSql = strSql & "TrkCarBillID =" & lTrkCarBillID & ","
        strSql = strSql & "TrkTruckBillID =" & lTrkTruckBillID & ","
        strSql = strSql & "TrkProcessID =" & lTrkProcessID & ","
        strSql = strSql & "ConMConID =" & lConMConID & ","
        strSql = strSql & "ConBillID =" & lConBillID & ","
        strSql = strSql & "HBillID =" & lHBillID & ","
        strSql = strSql & "OrderFeeID =" & lOrderFeeID & ","
        strSql = strSql & "InvoiceID =" & lInvoiceID & ","
        strSql = strSql & "VoucherID =" & lVoucherID & ","
        strSql = strSql & "VoucherFeeID =" & lVoucherFeeID & ","
        strSql = strSql & "MTKeyNo ='" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        strSql = strSql & "MTType =" & lMTType & ","
        strSql = strSql & "B2CExpressID =" & lB2CExpressID & ","
        strSql = strSql & "PriPriceID =" & lPriPriceID & ","
        strSql = strSql & "Out1ID =" & lOut1ID & ","
        strSql = strSql & "Out2ID =" & lOut2ID & ","
        strSql = strSql & "Out3ID =" & lOut3ID & ","
        strSql = strSql & "Out4ID =" & lOut4ID & ","
        strSql = strSql & "Out5ID =" & lOut5ID & ","
        strSql = strSql & "MstType =" & lMstType & ","
        strSql = strSql & "OrderBillID =" & lOrderBillID & ","
        strSql = strSql & "WMSMortReleaseID =" & lWMSMortReleaseID & ","
        strSql = strSql & "CheckNoteID =" & lCheckNoteID & ","
        ' The last column has no trailing comma, so the Where clause can follow directly. A column
        ' added to the class needs a matching SET item here, in LoadDataFromDB, in GetInsertSQL
        ' and in ClearData.
        strSql = strSql & "CRMAGREEMENTNO ='" & G_objService.SB_FormatSQLString(strCRMAGREEMENTNO) & "'"

        ' The Where clause uses the field, not the AccLogID property. An object whose ID is still
        ' -1 would produce "Where AccLogID =-1", which SaveToDB only reaches if the status was
        ' forced to Edit.
        strSql = strSql & " Where AccLogID =" & CStr(lAccLogID)

        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds the INSERT in two matching halves, a column list and then a value list in the same
    ''' order. Both hold the same 49 columns, AccLogType through CRMAGREEMENTNO. AccLogID is absent,
    ''' and SaveToDB obtains it from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSql As String = "Insert Into SysAccLog ("
        strSql = strSql & "AccLogType,"
        strSql = strSql & "AccountID,"
        strSql = strSql & "OperateDate,"
        strSql = strSql & "OperatePersonNo,"
        strSql = strSql & "InvoiceCode,"
        strSql = strSql & "CallCode,"
        strSql = strSql & "CheckCode,"
        strSql = strSql & "SubAccountCode,"
        strSql = strSql & "OverFeeAmount,"
        strSql = strSql & "OperateNote,"
        strSql = strSql & "TransFlag,"
        strSql = strSql & "TransDate,"
        strSql = strSql & "BankNo,"
        strSql = strSql & "AccountPayType,"
        strSql = strSql & "FeeTypeNo,"
        strSql = strSql & "WMSInPreMainID,"
        strSql = strSql & "WMSInMainID,"
        strSql = strSql & "WMSOutPreMainID,"
        strSql = strSql & "WMSOutMainID,"
        strSql = strSql & "WMSStkFeeMakeID,"
        strSql = strSql & "WMSOutSaleID,"
        strSql = strSql & "WMSInventoryID,"
        strSql = strSql & "WMSPalletID,"
        strSql = strSql & "WMSMortgageID,"
        strSql = strSql & "WMSProcessID,"
        strSql = strSql & "TrkCarBillID,"
        strSql = strSql & "TrkTruckBillID,"
        strSql = strSql & "TrkProcessID,"
        strSql = strSql & "ConMConID,"
        strSql = strSql & "ConBillID,"
        strSql = strSql & "HBillID,"
        strSql = strSql & "OrderFeeID,"
        strSql = strSql & "InvoiceID,"
        strSql = strSql & "VoucherID,"
        strSql = strSql & "VoucherFeeID,"
        strSql = strSql & "MTKeyNo,"
        strSql = strSql & "MTType,"
        strSql = strSql & "B2CExpressID,"
        strSql = strSql & "PriPriceID,"
        strSql = strSql & "Out1ID,"
        strSql = strSql & "Out2ID,"
        strSql = strSql & "Out3ID,"
        strSql = strSql & "Out4ID,"
        strSql = strSql & "Out5ID,"
        strSql = strSql & "MstType,"
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "WMSMortReleaseID,"
        strSql = strSql & "CheckNoteID,"
        strSql = strSql & "CRMAGREEMENTNO"


        ' From here the values must follow the column list above, one for one. Swapping two lines
        ' puts values in the wrong columns, and adding a column to only one half gives a count
        ' mismatch.
        strSql = strSql & ") Values("
        strSql = strSql & CStr(lAccLogType) & ","
        strSql = strSql & CStr(lAccountID) & ","
        ' Dates use the same quoted format as GetUpdateSQL, so a blank object inserts '1900-01-01
        ' 00:00:00' for both OperateDate and TransDate.
        strSql = strSql & "'" & Format(dtOperateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOperatePersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        ' The Decimal amount is written unquoted through CStr. The cleared value 0D becomes 0.
        strSql = strSql & CStr(cOverFeeAmount) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        strSql = strSql & CStr(lTransFlag) & ","
        strSql = strSql & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBankNo) & "',"
        strSql = strSql & CStr(lAccountPayType) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSql = strSql & CStr(lWMSInPreMainID) & ","
        strSql = strSql & CStr(lWMSInMainID) & ","
        strSql = strSql & CStr(lWMSOutPreMainID) & ","
        strSql = strSql & CStr(lWMSOutMainID) & ","
        strSql = strSql & CStr(lWMSStkFeeMakeID) & ","
        strSql = strSql & CStr(lWMSOutSaleID) & ","
        strSql = strSql & CStr(lWMSInventoryID) & ","
        strSql = strSql & CStr(lWMSPalletID) & ","
        strSql = strSql & CStr(lWMSMortgageID) & ","
        strSql = strSql & CStr(lWMSProcessID) & ","
        strSql = strSql & CStr(lTrkCarBillID) & ","
        strSql = strSql & CStr(lTrkTruckBillID) & ","
        strSql = strSql & CStr(lTrkProcessID) & ","
        strSql = strSql & CStr(lConMConID) & ","
        strSql = strSql & CStr(lConBillID) & ","
        strSql = strSql & CStr(lHBillID) & ","
        strSql = strSql & CStr(lOrderFeeID) & ","
        strSql = strSql & CStr(lInvoiceID) & ","
        strSql = strSql & CStr(lVoucherID) & ","
        strSql = strSql & CStr(lVoucherFeeID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        strSql = strSql & CStr(lMTType) & ","
        strSql = strSql & CStr(lB2CExpressID) & ","
        strSql = strSql & CStr(lPriPriceID) & ","
        strSql = strSql & CStr(lOut1ID) & ","
        strSql = strSql & CStr(lOut2ID) & ","
        strSql = strSql & CStr(lOut3ID) & ","
        strSql = strSql & CStr(lOut4ID) & ","
        strSql = strSql & CStr(lOut5ID) & ","
        strSql = strSql & CStr(lMstType) & ","
        strSql = strSql & CStr(lOrderBillID) & ","
        strSql = strSql & CStr(lWMSMortReleaseID) & ","
        strSql = strSql & CStr(lCheckNoteID) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCRMAGREEMENTNO) & "'"

        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

#End Region

#Region "内部函数"
    ''' <summary>
    ''' Resets every field to its blank default and the status to None, which makes the object a new
    ''' entry that SaveToDB will insert. LoadFromDB calls it on failure and Delete calls it after
    ''' removing the object's own row. Being Public, callers can also use it to reuse an object. The
    ''' bCopy argument is not read.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.None

        ' AccountID and the link IDs start at -1, while the type and flag fields (AccLogType,
        ' TransFlag, AccountPayType, MTType, MstType) start at 0. With AccLogID at -1,
        ' LoadFromDB() and Delete() without a key refuse to run.
        lAccLogID = -1
        lAccLogType = 0
        lAccountID = -1
        ' With Option Strict Off, this string is converted implicitly to a Date. The same default
        ' is used for TransDate.
        dtOperateDate = "1900-01-01"
        strOperatePersonNo = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        strSubAccountCode = ""
        cOverFeeAmount = 0D
        strOperateNote = ""
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        strBankNo = ""
        lAccountPayType = 0
        strFeeTypeNo = ""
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
        lWMSMortReleaseID = -1
        lCheckNoteID = -1
        strCRMAGREEMENTNO = ""

    End Sub

    ''' <summary>
    ''' Used only by the constructor. A new object is thus the same as one just cleared: status
    ''' None, AccLogID -1, with every default from ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Called by each data setter when a value actually changes. Only Orginal moves, to Edit. None
    ''' stays None, so a new object that is edited still inserts. Edit stays Edit. Locked stays
    ''' Locked, so the value changes in memory but SaveToDB still refuses.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.None

            Case SysObjStatusConstants.Edit

            Case SysObjStatusConstants.Orginal
                lObjStatus = SysObjStatusConstants.Edit

            Case SysObjStatusConstants.Locked

        End Select
    End Sub
#End Region
End Class
