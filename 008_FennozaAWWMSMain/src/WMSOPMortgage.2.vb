' Holds one WMSOPMortgage row in memory and moves it to and from the database through the shared
' G_objService connection. It also runs the pledge and release operations that tie WMSPalletDtl
' stock rows to a mortgage. A caller first hands over a connected service with SetService, then
' either loads a row with LoadFromDB or starts from the cleared state, edits through the
' properties, and persists with SaveToDB. Property setters move the object from Unchanged to
' Changed, and SaveToDB chooses INSERT, UPDATE or nothing from that status, so the status field is
' the state every persistence method reads and writes. Delete refuses confirmed or referenced
' records, MakeConfirm and MakeConfirmCancel toggle the confirmation flag directly in the
' database, and MakeAddPalletDtl and MakeRemovePalletDtl split or merge pallet detail rows and log
' each move in WMSInItemCustom.
Imports System
Imports ADODB

Imports CalvoBex
Imports CalvoBex.sysConst
Imports CalvoBex.sysFuns
Imports CalvoBex.sysFunEx


''' <summary>
''' G_objService is inherited from SysBaseCargo, and every database call in this class goes through
''' it, so nothing here can reach the database before SetService succeeds.
''' </summary>
Public Class WMSOPMortgage
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Starts at 0 only until the constructor's ClearData sets it to New; this status decides what
    ''' SaveToDB does.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = 0
    ''' <summary>
    ''' Holds the last error text. Error paths overwrite it with a message and then append
    ''' ErrorToString() output, and no method resets it on success, so read it only after a False
    ''' result.
    ''' </summary>
    Private strErrorMsg As String = ""
    ''' <summary>
    ''' Primary key, with -1 meaning no row yet. GetUpdateSQL uses it in the WHERE clause.
    ''' </summary>
    Private lMortgageID As Int32
    Private strMortgageFlowNo As String
    Private lMortgageType As Int32
    Private strCustomerNo As String
    Private strWareHouseNo As String
    Private strBankNo As String
    Private strMortgageCode As String
    Private lMortgageLevel As Int32
    ''' <summary>
    ''' Date fields use 1900-01-01, set in ClearData, to mean no date; MakeConfirmCancel writes the
    ''' same value for CloseDate.
    ''' </summary>
    Private dtMortgageDate As Date
    Private strMortgageNote As String
    Private lMortgageStatus As Int32
    Private strMortgageCargoNo As String
    Private dMortgageQty As Double
    Private dMortgageUnitPrice As Double
    Private dMortgageAmount As Double
    Private dMortgageRate As Double
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private dtCloseDate As Date
    Private strClosePersonNo As String
    ''' <summary>
    ''' A CloseFlag of 1 marks a confirmed record: MakeConfirm sets it, MakeConfirmCancel clears it,
    ''' and DataCheckDelete refuses to delete while it is 1.
    ''' </summary>
    Private lCloseFlag As Int32
    Private dtReleaseDate As Date
    Private strReleasePersonNo As String
    Private lReleaseFlag As Int32
    ''' <summary>
    ''' Construction leaves a blank New record with MortgageID -1; SetService must follow before any
    ''' database call.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.SetDefaultNew()
    End Sub




    ''' <summary>
    ''' Stores the service only when its connection is open. On False the previous G_objService
    ''' stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function




    ''' <summary>
    ''' Lets callers force a status. LoadFromDB and SaveToDB set Unchanged through this property,
    ''' while ChangeObjStatus, CopyFromDB, Delete and ClearData write the field directly.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters this one does not call ChangeObjStatus, so assigning an ID alone
    ''' does not make SaveToDB issue an UPDATE. On a Changed object it changes which row the UPDATE
    ''' targets.
    ''' </summary>
    Public Property MortgageID() As Int32
        Get
            Return lMortgageID
        End Get
        Set(ByVal Value As Int32)
            lMortgageID = Value
        End Set
    End Property

    Public Property MortgageFlowNo() As String
        Get
            Return strMortgageFlowNo
        End Get
        Set(ByVal Value As String)

            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them does not count as a change. The same pattern in every setter below
            ' marks the object Changed only when the value really differs.
            If strMortgageFlowNo <> Value Then
                strMortgageFlowNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageType() As Int32
        Get
            Return lMortgageType
        End Get
        Set(ByVal Value As Int32)

            If lMortgageType <> Value Then
                lMortgageType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)

            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)

            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BankNo() As String
        Get
            Return strBankNo
        End Get
        Set(ByVal Value As String)

            If strBankNo <> Value Then
                strBankNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageCode() As String
        Get
            Return strMortgageCode
        End Get
        Set(ByVal Value As String)

            If strMortgageCode <> Value Then
                strMortgageCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageLevel() As Int32
        Get
            Return lMortgageLevel
        End Get
        Set(ByVal Value As Int32)

            If lMortgageLevel <> Value Then
                lMortgageLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageDate() As Date
        Get
            Return dtMortgageDate
        End Get
        Set(ByVal Value As Date)

            If dtMortgageDate <> Value Then
                dtMortgageDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageNote() As String
        Get
            Return strMortgageNote
        End Get
        Set(ByVal Value As String)

            If strMortgageNote <> Value Then
                strMortgageNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageStatus() As Int32
        Get
            Return lMortgageStatus
        End Get
        Set(ByVal Value As Int32)

            If lMortgageStatus <> Value Then
                lMortgageStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageCargoNo() As String
        Get
            Return strMortgageCargoNo
        End Get
        Set(ByVal Value As String)

            If strMortgageCargoNo <> Value Then
                strMortgageCargoNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageQty() As Double
        Get
            Return dMortgageQty
        End Get
        Set(ByVal Value As Double)

            ' Doubles are compared exactly, so re-entering the same number leaves the status
            ' untouched.
            If dMortgageQty <> Value Then
                dMortgageQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageUnitPrice() As Double
        Get
            Return dMortgageUnitPrice
        End Get
        Set(ByVal Value As Double)

            If dMortgageUnitPrice <> Value Then
                dMortgageUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageAmount() As Double
        Get
            Return dMortgageAmount
        End Get
        Set(ByVal Value As Double)

            If dMortgageAmount <> Value Then
                dMortgageAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MortgageRate() As Double
        Get
            Return dMortgageRate
        End Get
        Set(ByVal Value As Double)

            If dMortgageRate <> Value Then
                dMortgageRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)

            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)

            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CloseDate() As Date
        Get
            Return dtCloseDate
        End Get
        Set(ByVal Value As Date)

            If dtCloseDate <> Value Then
                dtCloseDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClosePersonNo() As String
        Get
            Return strClosePersonNo
        End Get
        Set(ByVal Value As String)

            If strClosePersonNo <> Value Then
                strClosePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CloseFlag() As Int32
        Get
            Return lCloseFlag
        End Get
        Set(ByVal Value As Int32)

            If lCloseFlag <> Value Then
                lCloseFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseDate() As Date
        Get
            Return dtReleaseDate
        End Get
        Set(ByVal Value As Date)

            If dtReleaseDate <> Value Then
                dtReleaseDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleasePersonNo() As String
        Get
            Return strReleasePersonNo
        End Get
        Set(ByVal Value As String)

            If strReleasePersonNo <> Value Then
                strReleasePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReleaseFlag() As Int32
        Get
            Return lReleaseFlag
        End Get
        Set(ByVal Value As Int32)

            If lReleaseFlag <> Value Then
                lReleaseFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads one row by key into this object. With no argument, or with any negative key, it reuses
    ''' the current MortgageID; a key that is still negative, such as -1 after ClearData, returns
    ''' False without touching strErrorMsg.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lMortgageID
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields directly and bypasses the setters, so the load
            ' itself never changes the status. A missing row jumps to L1.
            If Me.LoadDataFromDB(lKey) = False Then GoTo L1
            ' Keeps the ID equal to the requested key, although LoadDataFromDB already read it
            ' from the row.
            lMortgageID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The record is marked Unchanged only after every field is filled, so a following SaveToDB
        ' does nothing until a setter runs.
        Me.ObjStatus = sysConst.SysObjStatusConstants.sysObjStatusUnchanged

        Exit Function
' Any failure, including a run-time error from the recordset, resets the object to a blank New
' record with ID -1. The object therefore never keeps a mix of old fields and newly read ones.
L1:
        Me.ClearData(False)
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new one. After success the fields hold that row's
    ''' values, MortgageID is -1 and the status is New, so the next SaveToDB inserts a fresh row.
    ''' MortgageFlowNo is kept, and SaveToDB generates one only when it is empty.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lMortgageID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lMortgageID And lObjStatus = sysConst.SysObjStatusConstants.sysObjStatusUnchanged Then
            lMortgageID = -1
            lObjStatus = sysConst.SysObjStatusConstants.sysObjStatusNew
            Return True
        ElseIf Me.LoadFromDB(lKey) Then
            lMortgageID = -1
            lObjStatus = sysConst.SysObjStatusConstants.sysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Writes the object according to its status. New inserts, Changed updates by MortgageID, and
    ''' Unchanged returns True with no SQL; any other status, such as Deleted, fails with a message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case sysConst.SysObjStatusConstants.sysObjStatusNew
                    ' A new record gets a flow number from the service only when none was set; a
                    ' value copied by CopyFromDB is reused as it is.
                    If Me.strMortgageFlowNo.Length = 0 Then
                        Me.strMortgageFlowNo = G_objService.FL_GenerateFlowNo(1024, "")
                    End If

                    strSQL = Me.GetInsertSQL()
                    ' The INSERT omits MortgageID, so the key comes back from DB_GetInsertID. Any
                    ' value of 0 or below is treated as failure, and that value stays in
                    ' lMortgageID.
                    lMortgageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMortgageID > 0 Then
                        ' Marks the saved record Unchanged so that a repeated SaveToDB does not
                        ' insert it again.
                        ObjStatus = sysConst.SysObjStatusConstants.sysObjStatusUnchanged
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case sysConst.SysObjStatusConstants.sysObjStatusChanged
                    strSQL = Me.GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ObjStatus = sysConst.SysObjStatusConstants.sysObjStatusUnchanged
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case sysConst.SysObjStatusConstants.sysObjStatusUnchanged
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
' Every failure path appends ErrorToString() text after the specific message set before the jump.
L2:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes a row by key, defaulting to the current MortgageID. DataCheckDelete may first load
    ''' the target row into this object, so deleting another key replaces the current fields with
    ''' that row's values.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lMortgageID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' Returns False with the message DataCheckDelete set, without going through L1.
            If Not (Me.DataCheckDelete(lKey)) Then
                Return False
            End If

            ' The key is an Int32 converted to text, so only digits and a sign reach the SQL.
            Dim sqlText As String = "Delete From WMSOPMortgage Where MortgageID= " + CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(sqlText, False) Then
                ' The Deleted status lasts only briefly: ClearData below resets the status to New
                ' and the ID to -1 after a successful delete, which leaves a blank record ready
                ' for reuse.
                lObjStatus = sysConst.SysObjStatusConstants.sysObjStatusDeleted
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Me.ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Runs the guards Delete needs, in order. First the key must be positive. Then the row is
    ''' loaded into this object, reusing it when it is already current and Unchanged. Finally four
    ''' lookups each block the delete if any row matches: a confirmed mortgage (CloseFlag=1), pallet
    ''' detail rows pointing at it, release records, and custom log rows. Each lookup closes its
    ''' recordset before the next query or the return.
    ''' </summary>
    Private Function DataCheckDelete(ByVal lKey As Int32) As Boolean
        If lKey <= 0 Then
            strErrorMsg = "MortgageID错误!"
            Return False
        End If
        ' The Then branch is empty on purpose: when this object already holds the unedited row, no
        ' reload is needed. Otherwise the row is loaded, and a failed load has already cleared the
        ' object.
        If (Me.ObjStatus = sysConst.SysObjStatusConstants.sysObjStatusUnchanged And lKey = lMortgageID) Then
        Else
            If Me.LoadFromDB(lKey) = False Then
                strErrorMsg = "MortgageID装载数据错误!"
                Return False
            End If
        End If

        Dim objRecordset As ADODB.Recordset
        Dim vbsSql As String
        vbsSql = "select * from  WMSOPMortgage where CloseFlag=1 and  MortgageID=" + CStr(lKey)
        objRecordset = G_objService.DB_ExecSelectSQL(vbsSql, False)
        If Not objRecordset.EOF Then
            Me.strErrorMsg = "已经审核，不能删除!"
            objRecordset.Close()
            Return False
        End If
        objRecordset.Close()

        vbsSql = "select * from  WMSPalletDtl where  MortgageID=" + CStr(lKey)
        objRecordset = G_objService.DB_ExecSelectSQL(vbsSql, False)
        If Not objRecordset.EOF Then
            Me.strErrorMsg = "有质押货物，不能删除!"
            objRecordset.Close()
            Return False
        End If
        objRecordset.Close()


        vbsSql = "select * from  WMSOPMORTRELEASE where  MortgageID=" + CStr(lKey)
        objRecordset = G_objService.DB_ExecSelectSQL(vbsSql, False)
        If Not objRecordset.EOF Then
            Me.strErrorMsg = "有解压记录，不能删除!"
            objRecordset.Close()
            Return False
        End If
        objRecordset.Close()

        ' Apart from letter case, this table name matches WMSInItemCustom, which the pledge and
        ' release methods below write log rows into with this MortgageID.
        vbsSql = "select * from  WMSINITEMCUSTOM where  MortgageID=" + CStr(lKey)
        objRecordset = G_objService.DB_ExecSelectSQL(vbsSql, False)
        If Not objRecordset.EOF Then
            Me.strErrorMsg = "有历史记录，不能删除!"
            objRecordset.Close()
            Return False
        End If
        objRecordset.Close()
        Return True
    End Function

    ''' <summary>
    ''' Reads one row with SELECT * and copies each column into the matching field through the
    ''' service's SB_MyVal, SB_MyTrim and DB_MyDate helpers. When no row matches it returns False
    ''' with no message and leaves the fields untouched; LoadFromDB then clears them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim objRecordset As ADODB.Recordset

        objRecordset = G_objService.DB_ExecSelectSQL("Select * From WMSOPMortgage Where MortgageID = " + CStr(lKey), False)

        If objRecordset.EOF Then
            objRecordset.Close()
            Return False
        End If

        ' Fields are assigned directly rather than through the properties so the status stays as
        ' it was; LoadFromDB sets it afterwards. Numeric columns for both the Int32 and the Double
        ' fields go through the same SB_MyVal call.
        Me.lMortgageID = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageID").Value)
        Me.strMortgageFlowNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("MortgageFlowNo").Value)
        Me.lMortgageType = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageType").Value)
        Me.strCustomerNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("CustomerNo").Value)
        Me.strWareHouseNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("WareHouseNo").Value)
        Me.strBankNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("BankNo").Value)
        Me.strMortgageCode = G_objService.SB_MyTrim(objRecordset.Fields.Item("MortgageCode").Value)
        Me.lMortgageLevel = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageLevel").Value)
        Me.dtMortgageDate = G_objService.DB_MyDate(objRecordset.Fields.Item("MortgageDate").Value)
        Me.strMortgageNote = G_objService.SB_MyTrim(objRecordset.Fields.Item("MortgageNote").Value)
        Me.lMortgageStatus = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageStatus").Value)
        Me.strMortgageCargoNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("MortgageCargoNo").Value)
        Me.dMortgageQty = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageQty").Value)
        Me.dMortgageUnitPrice = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageUnitPrice").Value)
        Me.dMortgageAmount = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageAmount").Value)
        Me.dMortgageRate = G_objService.SB_MyVal(objRecordset.Fields.Item("MortgageRate").Value)
        Me.strMakingPersonNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("MakingPersonNo").Value)
        Me.dtMakingDate = G_objService.DB_MyDate(objRecordset.Fields.Item("MakingDate").Value)
        Me.dtCloseDate = G_objService.DB_MyDate(objRecordset.Fields.Item("CloseDate").Value)
        Me.strClosePersonNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("ClosePersonNo").Value)
        Me.lCloseFlag = G_objService.SB_MyVal(objRecordset.Fields.Item("CloseFlag").Value)
        Me.dtReleaseDate = G_objService.DB_MyDate(objRecordset.Fields.Item("ReleaseDate").Value)
        Me.strReleasePersonNo = G_objService.SB_MyTrim(objRecordset.Fields.Item("ReleasePersonNo").Value)
        Me.lReleaseFlag = G_objService.SB_MyVal(objRecordset.Fields.Item("ReleaseFlag").Value)

        objRecordset.Close()
        Return True

' Reached only through a run-time error, because Return True above keeps the success path out. The
' open-state check closes the recordset only if the query got far enough to open one.
L0:
        If Not objRecordset Is Nothing AndAlso objRecordset.State = ADODB.ObjectStateEnum.adStateOpen Then objRecordset.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column except MortgageID, so it overwrites the whole row
    ''' with this object's fields, not just the edited ones. Strings pass through SB_FormatSQLString
    ''' inside quotes, dates become yyyy-MM-dd HH:mm:ss text, and numbers use CStr without quotes.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSOPMortgage Set "
        strSQL = strSQL + "MortgageFlowNo='" + G_objService.SB_FormatSQLString(Me.strMortgageFlowNo) + "',"
        strSQL = strSQL + "MortgageType=" + CStr(Me.lMortgageType) + ","
        strSQL = strSQL + "CustomerNo='" + G_objService.SB_FormatSQLString(Me.strCustomerNo) + "',"
        strSQL = strSQL + "WareHouseNo='" + G_objService.SB_FormatSQLString(Me.strWareHouseNo) + "',"
        strSQL = strSQL + "BankNo='" + G_objService.SB_FormatSQLString(Me.strBankNo) + "',"
        strSQL = strSQL + "MortgageCode='" + G_objService.SB_FormatSQLString(Me.strMortgageCode) + "',"
        strSQL = strSQL + "MortgageLevel=" + CStr(Me.lMortgageLevel) + ","
        strSQL = strSQL + "MortgageDate='" + Format(Me.dtMortgageDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "MortgageNote='" + G_objService.SB_FormatSQLString(Me.strMortgageNote) + "',"
        strSQL = strSQL + "MortgageStatus=" + CStr(Me.lMortgageStatus) + ","
        strSQL = strSQL + "MortgageCargoNo='" + G_objService.SB_FormatSQLString(Me.strMortgageCargoNo) + "',"
        strSQL = strSQL + "MortgageQty=" + CStr(Me.dMortgageQty) + ","
        strSQL = strSQL + "MortgageUnitPrice=" + CStr(Me.dMortgageUnitPrice) + ","
        strSQL = strSQL + "MortgageAmount=" + CStr(Me.dMortgageAmount) + ","
        strSQL = strSQL + "MortgageRate=" + CStr(Me.dMortgageRate) + ","
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(Me.strMakingPersonNo) + "',"
        strSQL = strSQL + "MakingDate='" + Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "CloseDate='" + Format(Me.dtCloseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ClosePersonNo='" + G_objService.SB_FormatSQLString(Me.strClosePersonNo) + "',"
        strSQL = strSQL + "CloseFlag=" + CStr(Me.lCloseFlag) + ","
        strSQL = strSQL + "ReleaseDate='" + Format(Me.dtReleaseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ReleasePersonNo='" + G_objService.SB_FormatSQLString(Me.strReleasePersonNo) + "',"
        strSQL = strSQL + "ReleaseFlag=" + CStr(Me.lReleaseFlag) + ""

        ' If the ID was set through the MortgageID property, this is the row that gets
        ' overwritten.
        strSQL = strSQL + " Where MortgageID=" + CStr(Me.lMortgageID)

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT with 23 columns and a values list in the same order, so adding a column
    ''' means adding it to both lists at the same position. MortgageID is left out, and SaveToDB
    ''' reads the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSOPMortgage ("
        strSQL = strSQL + "MortgageFlowNo,"
        strSQL = strSQL + "MortgageType,"
        strSQL = strSQL + "CustomerNo,"
        strSQL = strSQL + "WareHouseNo,"
        strSQL = strSQL + "BankNo,"
        strSQL = strSQL + "MortgageCode,"
        strSQL = strSQL + "MortgageLevel,"
        strSQL = strSQL + "MortgageDate,"
        strSQL = strSQL + "MortgageNote,"
        strSQL = strSQL + "MortgageStatus,"
        strSQL = strSQL + "MortgageCargoNo,"
        strSQL = strSQL + "MortgageQty,"
        strSQL = strSQL + "MortgageUnitPrice,"
        strSQL = strSQL + "MortgageAmount,"
        strSQL = strSQL + "MortgageRate,"
        strSQL = strSQL + "MakingPersonNo,"
        strSQL = strSQL + "MakingDate,"
        strSQL = strSQL + "CloseDate,"
        strSQL = strSQL + "ClosePersonNo,"
        strSQL = strSQL + "CloseFlag,"
        strSQL = strSQL + "ReleaseDate,"
        strSQL = strSQL + "ReleasePersonNo,"
        strSQL = strSQL + "ReleaseFlag"
        strSQL = strSQL + ") Values("
        ' Uses the same quoting rules as GetUpdateSQL: quoted and escaped strings, quoted
        ' formatted dates, and bare numbers.
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strMortgageFlowNo) + "',"
        strSQL = strSQL + "" + CStr(Me.lMortgageType) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strCustomerNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strWareHouseNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strBankNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strMortgageCode) + "',"
        strSQL = strSQL + "" + CStr(Me.lMortgageLevel) + ","
        strSQL = strSQL + "'" + Format(Me.dtMortgageDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strMortgageNote) + "',"
        strSQL = strSQL + "" + CStr(Me.lMortgageStatus) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strMortgageCargoNo) + "',"
        strSQL = strSQL + "" + CStr(Me.dMortgageQty) + ","
        strSQL = strSQL + "" + CStr(Me.dMortgageUnitPrice) + ","
        strSQL = strSQL + "" + CStr(Me.dMortgageAmount) + ","
        strSQL = strSQL + "" + CStr(Me.dMortgageRate) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strMakingPersonNo) + "',"
        strSQL = strSQL + "'" + Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + Format(Me.dtCloseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strClosePersonNo) + "',"
        strSQL = strSQL + "" + CStr(Me.lCloseFlag) + ","
        strSQL = strSQL + "'" + Format(Me.dtReleaseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(Me.strReleasePersonNo) + "',"
        strSQL = strSQL + "" + CStr(Me.lReleaseFlag) + ""
        strSQL = strSQL + ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its blank value and the status to New with ID -1, so the next SaveToDB
    ''' inserts. LoadFromDB and Delete call it to drop stale data.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        Me.lObjStatus = sysConst.SysObjStatusConstants.sysObjStatusNew
        lMortgageID = -1
        strMortgageFlowNo = ""
        lMortgageType = 0
        strCustomerNo = ""
        strWareHouseNo = ""
        strBankNo = ""
        strMortgageCode = ""
        lMortgageLevel = 0
        ' The string literal converts implicitly to a Date; 1900-01-01 is the no-date value used
        ' throughout this class and in the SQL of MakeConfirmCancel.
        dtMortgageDate = ("1900-01-01")
        strMortgageNote = ""
        lMortgageStatus = 0
        strMortgageCargoNo = ""
        dMortgageQty = 0
        dMortgageUnitPrice = 0
        dMortgageAmount = 0
        dMortgageRate = 0
        strMakingPersonNo = ""
        dtMakingDate = ("1900-01-01")
        dtCloseDate = ("1900-01-01")
        strClosePersonNo = ""
        lCloseFlag = 0
        dtReleaseDate = ("1900-01-01")
        strReleasePersonNo = ""
        lReleaseFlag = 0

    End Sub

    ''' <summary>
    ''' Called only by the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Unchanged moves to Changed. A New record stays New so its pending INSERT includes the
    ''' edits, Changed stays Changed, and Deleted is left alone.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sysObjStatusNew
            Case SysConst.SysObjStatusConstants.sysObjStatusChanged
            Case SysConst.SysObjStatusConstants.sysObjStatusUnchanged
                lObjStatus = SysConst.SysObjStatusConstants.sysObjStatusChanged
            Case SysConst.SysObjStatusConstants.sysObjStatusDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Pledges stock from one pallet detail row to a mortgage. Available stock is PalletInCount
    ''' minus OutPcsQty, and a quantity of 0 means all of it. Pledging everything only stamps
    ''' MortgageID on the row. A smaller amount splits the row in two: the original keeps the rest,
    ''' and a new row holds the pledged part with PalletDtlFromID pointing back. Both paths write a
    ''' WMSInItemCustom log row with ClearanceType 10.
    ''' </summary>
    Public Function MakeAddPalletDtl(ByVal lMyMortgageID As Int32, ByVal lPalletDtlID As Int32, ByVal lQty As Decimal, ByVal lPkgQty As Decimal) As Boolean
        Dim myPalletDtl As New WMSPalletDtl()
        myPalletDtl.SetService(Me.G_objService)
        Dim myMortgage As New WMSOPMortgage()
        myMortgage.SetService(Me.G_objService)
        Dim myItemCustom As New WMSInItemCustom
        myItemCustom.SetService(Me.G_objService)

        ' CheckTotal is called on the detail row before it is loaded, so the counts checked below
        ' are read after it has run.
        myPalletDtl.CheckTotal(lPalletDtlID)

        ' Uses And rather than AndAlso, so both loads always run. The mortgage load serves as a
        ' check that the target mortgage row exists.
        If myPalletDtl.LoadFromDB(lPalletDtlID) And myMortgage.LoadFromDB(lMyMortgageID) Then
            ' Three refusals follow. They stop a row from being pledged twice, pledged while
            ' frozen, or pledged while allocated stock has not shipped yet (AllocateQty differs
            ' from OutPcsQty).
            If myPalletDtl.MortgageID > 0 Then
                strErrorMsg = "此货物已经抵押，不可操作"
                Return False
            End If
            If myPalletDtl.FreezeFlag > 0 Then
                strErrorMsg = "此货物已经冻结，不可操作"
                Return False
            End If
            If myPalletDtl.AllocateQty - myPalletDtl.OutPcsQty <> 0 Then
                strErrorMsg = "此货物有已配未出数量，不可操作"
                Return False
            End If

            ' Example: PalletInCount 100 and OutPcsQty 30 give 70 available. A request of 80 is
            ' refused here, 70 takes the whole-row branch below, and 20 takes the split branch.
            If lQty > myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty Then
                strErrorMsg = "拆分数量" & CStr(lQty) & "不能大于库存数量" & CStr(myPalletDtl.PalletInCount - myPalletDtl.AllocateQty)
                Return False
            End If

            ' A quantity of 0 requests everything left, and the package count is derived the same
            ' way from PackageQty minus OutPkgQty. A row with nothing left is refused.
            If lQty = 0 Then
                lQty = myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty
                lPkgQty = myPalletDtl.PackageQty - myPalletDtl.OutPkgQty
                If lQty <= 0 Then
                    strErrorMsg = "抵押数量不能为零!"
                    Return False
                End If

            End If


            ' Whole-row pledge: the row keeps its counts and only gains the MortgageID. The log
            ' row records lQty, and ClearanceNo holds the package quantity as text.
            If myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty = lQty Then
                '仅仅更改抵押ID，未分拆
                myItemCustom.PalletDtlID = lPalletDtlID
                myItemCustom.MortgageID = lMyMortgageID
                myItemCustom.CustomQty = lQty
                myItemCustom.ClearanceNo = CStr(lPkgQty)
                myItemCustom.ClearanceType = 10 '抵押
                myItemCustom.CustomFlag = 1 '已上账
                myItemCustom.CustomDate = Now()   '上账日期
                myItemCustom.CustomPsn = G_objService.LG_GetParaStr(101)   '上账操作人
                ' A failed log save stops the pledge; otherwise the result comes from the UPDATE below.
                If Not myItemCustom.SaveToDB() Then
                    strErrorMsg = "InItemCustom新增失败！"
                    Return False
                End If
                ' lMyMortgageID and lPalletDtlID are Int32, so the concatenated SQL holds only
                ' numbers.
                Dim sqlText As String = "Update WMSPalletDtl Set MortgageID=" + CStr(lMyMortgageID) + " Where PalletDtlID=" + CStr(lPalletDtlID)
                Return G_objService.DB_ExecUpdateSQL(sqlText, False)
            Else
                '数量变化，要分解为两个PalletDtl，库存的和质押的。
                myPalletDtl.PalletInCount = myPalletDtl.PalletInCount - lQty ' 库存数量减少
                ' Example with 100 in, 30 out and a pledge of 20 pieces: the original row drops to
                ' PalletInCount 80 and keeps OutPcsQty 30, which leaves 50 unpledged. The new row
                ' below gets 20, with no shipped quantity.
                myPalletDtl.PackageQty = myPalletDtl.PackageQty - lPkgQty

                ' The reduced original row is saved first. If the new pledged row then fails to
                ' save, the else branch adds lQty and lPkgQty back and saves again to restore the
                ' total count.
                If myPalletDtl.SaveToDB(-1) Then
                    '新增为抵押货物
                    Dim myPalletDtlNew As New WMSPalletDtl()
                    myPalletDtlNew.SetService(Me.G_objService)

                    ' The new row copies the pallet, inbound item, freeze and code fields from the
                    ' original and starts with no shipped quantity. Its PalletDtlFromID records
                    ' the original's ID, which MakeRemovePalletDtl uses to merge the stock back.
                    myPalletDtlNew.ClearData(False)
                    myPalletDtlNew.PalletID = myPalletDtl.PalletID
                    myPalletDtlNew.InItemID = myPalletDtl.InItemID

                    myPalletDtlNew.PalletInCount = lQty
                    myPalletDtlNew.FreezeFlag = myPalletDtl.FreezeFlag
                    myPalletDtlNew.FreezeDate = myPalletDtl.FreezeDate
                    myPalletDtlNew.FreezePersonNo = myPalletDtl.FreezePersonNo
                    myPalletDtlNew.OutPcsQty = 0
                    myPalletDtlNew.OutPkgQty = 0
                    myPalletDtlNew.PackageQty = lPkgQty
                    myPalletDtlNew.PalletDtlStatus = myPalletDtl.PalletDtlStatus

                    myPalletDtlNew.PalletDtlCode = myPalletDtl.PalletDtlCode
                    myPalletDtlNew.PalletDtlSubCode = myPalletDtl.PalletDtlSubCode


                    myPalletDtlNew.MortgageID = lMyMortgageID
                    '来源抵押
                    myPalletDtlNew.PalletDtlFromID = myPalletDtl.PalletDtlID

                    If myPalletDtlNew.SaveToDB(-1) Then
                        ' The log row points at the new pledged row rather than the original.
                        myItemCustom.PalletDtlID = myPalletDtlNew.PalletDtlID
                        myItemCustom.MortgageID = lMyMortgageID
                        myItemCustom.CustomQty = lQty
                        myItemCustom.ClearanceNo = CStr(lPkgQty)
                        myItemCustom.ClearanceType = 10 '抵押
                        myItemCustom.CustomFlag = 1 '已上账
                        myItemCustom.CustomDate = Now()   '上账日期
                        myItemCustom.CustomPsn = G_objService.LG_GetParaStr(101)   '上账操作人
                        myItemCustom.ClearanceNote = "货物拆分为2个PalletDtl!"
                        myItemCustom.SaveToDB()
                        Return True

                    Else
                        strErrorMsg = "PalletDtl新增保存错误！" + myPalletDtlNew.ErrorMessage
                        myPalletDtl.PalletInCount = myPalletDtl.PalletInCount + lQty
                        myPalletDtl.PackageQty = myPalletDtl.PackageQty + lPkgQty
                        myPalletDtl.SaveToDB(-1)
                        Return False
                    End If
                Else
                    'myPalletDtl.SaveToDB() 执行时出错
                    Return False
                End If
            End If
        Else
            ' Reached when either the pallet detail row or the mortgage fails to load.
            strErrorMsg = "PalletDtl或者Mortgage装载错误!"
            Return False
        End If


    End Function

    ''' <summary>
    ''' Releases pledged stock from a mortgage, the reverse of MakeAddPalletDtl. Each path writes a
    ''' WMSInItemCustom log row with ClearanceType 11 that carries lMyMortReleaseID. A row split off
    ''' from a source row on the same pallet, with nothing allocated, has its released quantity
    ''' merged back into that source. Otherwise a whole release clears MortgageID in place and a
    ''' partial release splits the row. If the pallet detail row does not load, the function ends
    ''' without setting its result and so returns False.
    ''' </summary>
    Public Function MakeRemovePalletDtl(ByVal lMyMortgageID As Int32, ByVal lMyMortReleaseID As Int32, ByVal lPalletDtlID As Int32, ByVal lQty As Decimal, ByVal lPkgQty As Decimal) As Boolean
        Dim myPalletDtl As New WMSPalletDtl()
        myPalletDtl.SetService(Me.G_objService)
        Dim myMortgage As New WMSOPMortgage()
        myMortgage.SetService(Me.G_objService)
        Dim myItemCustom As New WMSInItemCustom
        myItemCustom.SetService(Me.G_objService)
        Dim myPalletDtlFrom As New WMSPalletDtl()
        myPalletDtlFrom.SetService(Me.G_objService)

        myPalletDtl.CheckTotal(lPalletDtlID)

        If myPalletDtl.LoadFromDB(lPalletDtlID) Then
            ' The row must belong to the mortgage the caller names. The next check then catches a
            ' caller passing a key below 1, which would otherwise match an unpledged row whose
            ' MortgageID is -1.
            If myPalletDtl.MortgageID <> lMyMortgageID Then
                strErrorMsg = "MortgageID不一致!"
                Return False
            End If
            If myPalletDtl.MortgageID < 1 Then
                strErrorMsg = "未抵押，不可移除!"
                Return False
            End If
            ' As in MakeAddPalletDtl, 0 means release everything not yet shipped.
            If lQty = 0 Then
                lQty = myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty
                lPkgQty = myPalletDtl.PackageQty - myPalletDtl.OutPkgQty
                If lQty <= 0 Then
                    strErrorMsg = "取消抵押数量不能为零!"
                    Return False
                End If
            End If

            Dim sqlText As String
            ' And and AndAlso share the same precedence and group left to right, so the source row
            ' is always loaded here; only the pallet comparison is skipped when the first two
            ' conditions fail. A merge is chosen only when nothing is allocated, the source row
            ' loads, and both rows sit on the same pallet.
            If myPalletDtl.AllocateQty = 0 And myPalletDtlFrom.LoadFromDB(myPalletDtl.PalletDtlFromID) AndAlso myPalletDtl.PalletID = myPalletDtlFrom.PalletID Then
                '出库配货数0，拆分来源PalletDtlID存在，PalletID一样，
                If myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty = lQty Then
                    ' Before the split row is deleted, its existing log rows are repointed to the
                    ' source row so the history follows the stock. The release log row is then
                    ' written against the source as well.
                    If myPalletDtl.PalletDtlFromID > 0 Then
                        '已经拆分
                        sqlText = "Update WMSInItemCustom Set PalletDtlID=" + CStr(myPalletDtl.PalletDtlFromID) _
                                + " Where PalletDtlID=" + CStr(lPalletDtlID)
                        G_objService.DB_ExecUpdateSQL(sqlText, False)
                        myItemCustom.PalletDtlID = myPalletDtl.PalletDtlFromID
                        myItemCustom.MortgageID = lMyMortgageID
                        myItemCustom.CustomQty = lQty
                        myItemCustom.ClearanceNo = CStr(lPkgQty)
                        myItemCustom.ClearanceType = 11 '撤销抵押
                        myItemCustom.CustomFlag = 1 '已上账
                        myItemCustom.MortReleaseID = lMyMortReleaseID
                        myItemCustom.CustomDate = Now()   '上账日期
                        myItemCustom.CustomPsn = G_objService.LG_GetParaStr(101)   '上账操作人
                        myItemCustom.SaveToDB()
                    End If

                    '删除解押货物记录，恢复库存货物记录
                    If Not myPalletDtl.Delete(lPalletDtlID) Then
                        strErrorMsg = "PalletDtl删除错误！" + myPalletDtl.ErrorMessage
                        Return False
                    End If
                    ' Example: a source row at 80 and a fully released split row of 20 pieces. The
                    ' split row is deleted and the source goes back to 100.
                    myPalletDtlFrom.PalletInCount = myPalletDtlFrom.PalletInCount + lQty
                    myPalletDtlFrom.PackageQty = myPalletDtlFrom.PackageQty + lPkgQty
                    If Not myPalletDtlFrom.SaveToDB(-1) Then
                        strErrorMsg = "PalletDtl保存错误！" + myPalletDtlFrom.ErrorMessage
                        Return False
                    End If
                Else
                    ' Partial merge: the pledged row keeps the remainder and the source gains the
                    ' released part. Example: a pledged row of 20 with nothing shipped and a
                    ' release of 5 drops to 15, and the source rises by 5.
                    If lQty > myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty Then
                        strErrorMsg = "解除抵押数量" & CStr(lQty) & "不能大于库存数量" & CStr(myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty)
                        Return False
                    End If
                    myPalletDtl.PalletInCount = myPalletDtl.PalletInCount - lQty
                    myPalletDtl.PackageQty = myPalletDtl.PackageQty - lPkgQty
                    If Not myPalletDtl.SaveToDB(-1) Then
                        strErrorMsg = "PalletDtl保存错误！" + myPalletDtl.ErrorMessage
                        Return False
                    End If

                    myPalletDtlFrom.PalletInCount = myPalletDtlFrom.PalletInCount + lQty
                    myPalletDtlFrom.PackageQty = myPalletDtlFrom.PackageQty + lPkgQty
                    ' If the source save fails, the pledged row's decrease is undone and saved
                    ' again, so the pieces are not lost between the two rows.
                    If Not myPalletDtlFrom.SaveToDB(-1) Then
                        strErrorMsg = "PalletDtl保存错误！" + myPalletDtlFrom.ErrorMessage
                        myPalletDtl.PalletInCount = myPalletDtl.PalletInCount + lQty
                        myPalletDtl.PackageQty = myPalletDtl.PackageQty + lPkgQty
                        myPalletDtl.SaveToDB(-1)
                        Return False
                    End If

                    myItemCustom.PalletDtlID = myPalletDtl.PalletDtlFromID
                    myItemCustom.MortgageID = lMyMortgageID
                    myItemCustom.CustomQty = lQty
                    myItemCustom.ClearanceNo = CStr(lPkgQty)
                    myItemCustom.ClearanceType = 11 '撤销抵押
                    myItemCustom.CustomFlag = 1 '已上账
                    myItemCustom.MortReleaseID = lMyMortReleaseID
                    myItemCustom.CustomDate = Now()   '上账日期
                    myItemCustom.CustomPsn = G_objService.LG_GetParaStr(101)   '上账操作人
                    myItemCustom.SaveToDB()


                End If

                Return True
            Else
                ' Without a usable source row, a full release only sets MortgageID to -1, which
                ' the MortgageID > 0 test in MakeAddPalletDtl reads as unpledged.
                If myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty = lQty Then
                    sqlText = "Update WMSPalletDtl Set MortgageID=-1 Where PalletDtlID=" + CStr(lPalletDtlID)
                    If Not G_objService.DB_ExecUpdateSQL(sqlText, False) Then
                        strErrorMsg = G_objService.ErrorMessage
                        Return False
                    End If
                    myItemCustom.PalletDtlID = lPalletDtlID
                    myItemCustom.MortgageID = lMyMortgageID
                    myItemCustom.CustomQty = lQty
                    myItemCustom.ClearanceNo = CStr(lPkgQty)
                    myItemCustom.ClearanceType = 11 '撤销抵押
                    myItemCustom.CustomFlag = 1 '已上账
                    myItemCustom.MortReleaseID = lMyMortReleaseID
                    myItemCustom.CustomDate = Now()   '上账日期
                    myItemCustom.CustomPsn = G_objService.LG_GetParaStr(101)   '上账操作人

                    myItemCustom.SaveToDB()
                    Return True
                Else
                    '数量变化，要分解为两个PalletDtl，库存和抵押的，如何配货未出，拆分完还有已配未出，要报错
                    If myPalletDtl.AllocateQty - myPalletDtl.OutPcsQty <> 0 Then
                        strErrorMsg = "此货物有已配未出数量，不可操作"
                        Return False
                    End If
                    If lQty > myPalletDtl.PalletInCount - myPalletDtl.OutPcsQty Then
                        strErrorMsg = "解除抵押数量" & CStr(lQty) & "不能大于库存数量" & CStr(myPalletDtl.PalletInCount - myPalletDtl.AllocateQty)
                        Return False
                    End If

                    ' myPalletDtlFrom is cleared and reused as the new pledged row. Example:
                    ' PalletInCount 100, OutPcsQty 30, release 20. The new row gets 100 - 20 - 30
                    ' = 50 pledged pieces and keeps the mortgage rate and unit price. This row
                    ' becomes 20 + 30 = 50, keeps the shipped 30, gets MortgageID -1, and has its
                    ' price and rate zeroed, so the total stays at 100.
                    myPalletDtlFrom.ClearData(False)
                    myPalletDtlFrom.PalletInCount = (myPalletDtl.PalletInCount - lQty) - myPalletDtl.OutPcsQty
                    myPalletDtlFrom.PackageQty = (myPalletDtl.PackageQty - lPkgQty) - myPalletDtl.OutPkgQty
                    myPalletDtlFrom.MortRate = myPalletDtl.MortRate
                    myPalletDtlFrom.MortUnitPrice = myPalletDtl.MortUnitPrice

                    myPalletDtl.PalletInCount = lQty + myPalletDtl.OutPcsQty
                    myPalletDtl.PackageQty = lPkgQty + myPalletDtl.OutPkgQty
                    myPalletDtl.MortUnitPrice = 0
                    myPalletDtl.MortRate = 0
                    myPalletDtl.MortgageID = -1
                    If myPalletDtl.SaveToDB(-1) Then
                        ' The new pledged row copies the pallet, item, freeze and code fields and
                        ' stays on this mortgage. Its PalletDtlFromID points back at the released
                        ' row on the same pallet, so a later release of it can take the merge
                        ' branch above.
                        myPalletDtlFrom.PalletID = myPalletDtl.PalletID
                        myPalletDtlFrom.InItemID = myPalletDtl.InItemID

                        myPalletDtlFrom.FreezeFlag = myPalletDtl.FreezeFlag
                        myPalletDtlFrom.FreezeDate = myPalletDtl.FreezeDate
                        myPalletDtlFrom.FreezePersonNo = myPalletDtl.FreezePersonNo
                        myPalletDtlFrom.PalletDtlStatus = myPalletDtl.PalletDtlStatus
                        myPalletDtlFrom.PalletDtlCode = myPalletDtl.PalletDtlCode
                        myPalletDtlFrom.PalletDtlSubCode = myPalletDtl.PalletDtlSubCode
                        myPalletDtlFrom.MortgageID = lMyMortgageID
                        '来源PalletDtl
                        myPalletDtlFrom.PalletDtlFromID = myPalletDtl.PalletDtlID
                        If myPalletDtlFrom.SaveToDB(-1) Then
                            ' The log row points at the new pledged row.
                            myItemCustom.PalletDtlID = myPalletDtlFrom.PalletDtlID
                            myItemCustom.MortgageID = lMyMortgageID
                            myItemCustom.CustomQty = lQty
                            myItemCustom.ClearanceNo = CStr(lPkgQty)
                            myItemCustom.ClearanceType = 11 '撤销抵押
                            myItemCustom.CustomFlag = 1 '已上账
                            myItemCustom.MortReleaseID = lMyMortReleaseID
                            myItemCustom.CustomDate = Now()   '上账日期
                            myItemCustom.CustomPsn = G_objService.LG_GetParaStr(101)   '上账操作人
                            myItemCustom.ClearanceNote = "货物拆分为2个PalletDtl!"
                            myItemCustom.SaveToDB()
                            Return True
                        Else
                            strErrorMsg = "PalletDtl新增保存错误！" + myPalletDtlFrom.ErrorMessage
                            Return False
                        End If
                    End If


                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the InItemCustomID of a WMSInItemCustom row with ClearanceFlag 0 for the given
    ''' pallet detail, or -1 when there is none; with several matches, it uses the first row the
    ''' query returns.
    ''' </summary>
    Private Function SubMakeGetItemCustom(ByVal lPalletDtlID As Int32) As Int32
        Dim sqltext As String = "Select InItemCustomID from WMSInItemCustom Where ClearanceFlag=0 And PalletDtlID=" + CStr(lPalletDtlID)
        Dim mrs As ADODB.Recordset
        mrs = G_objService.DB_ExecSelectSQL(sqltext, False)
        If mrs.EOF = False Then
            Return mrs.Fields.Item("InItemCustomID").Value
        End If
        '没有此记录。
        Return -1
    End Function

    ''' <summary>
    ''' Confirms a mortgage by setting CloseFlag to 1 with the server time and the current operator,
    ''' then logs the change. The record is loaded into a separate instance, so this object's fields
    ''' are neither used nor refreshed, and any instance holding the same row keeps the old
    ''' CloseFlag until it reloads. Once the record is confirmed, DataCheckDelete blocks deletion
    ''' until MakeConfirmCancel runs.
    ''' </summary>
    Public Function MakeConfirm(ByVal lKeyID As Int32) As Boolean
        Dim myObject As WMSOPMortgage
        MakeConfirm = False
        myObject = New WMSOPMortgage()
        myObject.SetService(Me.G_objService)

        If Not myObject.LoadFromDB(lKeyID) Then
            Me.strErrorMsg = "ID装载数据错误!"
            MakeConfirm = False
        Else
            ' A record that is already confirmed is refused, so repeating the call does not
            ' overwrite the first CloseDate and ClosePersonNo.
            If myObject.CloseFlag > 0 Then
                Me.strErrorMsg = "已完成，不可重复操作！"
                Return False
            End If
            ' GetDate() is evaluated by the database, so CloseDate takes the server's clock rather
            ' than the client's.
            Dim sqlText As String = "Update WMSOPMortgage Set CloseFlag=1,CloseDate=GetDate(),ClosePersonNo='" + G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) + "' Where MortgageID=" + CStr(myObject.MortgageID)
            If G_objService.DB_ExecUpdateSQL(sqlText, False) Then
                ' The log write follows the flag update, and MakeConfirm's result depends on the
                ' update alone.
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:N->Y", "", "", "", "", 0D, 0, "", ""), False)
                MakeConfirm = True

            Else
                Me.strErrorMsg = G_objService.ErrorMessage

                MakeConfirm = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Reverses MakeConfirm on a confirmed record: CloseFlag goes back to 0, CloseDate to the
    ''' 1900-01-01 no-date value, and ClosePersonNo is emptied, followed by the same kind of log
    ''' entry. Like MakeConfirm, it works on a separate loaded instance and changes the row
    ''' directly.
    ''' </summary>
    Public Function MakeConfirmCancel(ByVal lKeyID As Int32) As Boolean
        Dim myObject As WMSOPMortgage
        MakeConfirmCancel = False
        myObject = New WMSOPMortgage()
        myObject.SetService(Me.G_objService)

        If Not myObject.LoadFromDB(lKeyID) Then
            Me.strErrorMsg = "ID装载数据错误!"
            MakeConfirmCancel = False
        Else
            ' Only a CloseFlag of 0 is refused, so any nonzero flag counts as confirmed, which
            ' matches the CloseFlag > 0 test in MakeConfirm.
            If myObject.CloseFlag = 0 Then
                Me.strErrorMsg = "未审核，不可操作！"
                Return False
            End If
            Dim sqlText As String = "Update WMSOPMortgage Set CloseFlag=0,CloseDate='1900-01-01',ClosePersonNo='' Where MortgageID=" + CStr(myObject.MortgageID)
            If G_objService.DB_ExecUpdateSQL(sqlText, False) Then
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:Y->N", "", "", "", "", 0D, 0, "", ""), False)
                MakeConfirmCancel = True

            Else
                Me.strErrorMsg = G_objService.ErrorMessage

                MakeConfirmCancel = False
            End If
        End If
    End Function


End Class
