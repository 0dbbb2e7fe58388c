' Keeps one fee-making header, a row of WMSOPStkFeeMake, in fields and moves it between the
' database and the object according to a status. ClearData makes a blank Valid object, LoadFromDB
' marks it Loaded, property setters turn Loaded into Changed, and SaveToDB inserts, updates or
' skips depending on that status. All database work goes through G_objService, which SetService
' replaces only with a connected service. MakeAllCustomer saves one new header per customer found
' in an analysis of daily in, out and stock quantities. MakeInItem rebuilds a header's
' WMSOPStkFeeMakeItem rows, filling daily quantities, tiered unit prices, fees and costs from fee
' rules. MakeToOrderFee checks a header's items before passing them on, and the formula routines
' split runs of equal daily prices into separate fee records.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OleDb
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports RenveTor

Partial Public Class WMSOPStkFeeMake
    Inherits SysBaseCargo
    ' 对象属性
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.Obj_Valid   'Value Loaded New Changed

    '  对象内容

    Public Sub New()
        ' Every new instance starts as a blank record in the Valid status, so its first SaveToDB
        ' inserts rather than updates.
        SetDefaultNew()
    End Sub

    ' 设置数据库联结
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' 有联结，设置对象的G_objService，并返回成功
        If objSvc.DB_IsConnect Then
            ' The new service is taken only when it reports a live connection. Otherwise the
            ' earlier G_objService stays in place and every later database call keeps using it.
            G_objService = objSvc
            SetService = True
        Else
            '      没有联结，保留前一个联结，并返回不成功
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The status drives SaveToDB: Valid inserts, Changed updates, Loaded does nothing and any
    ''' other status fails. The setter writes the status directly without touching the data, so a
    ''' caller can force the insert or the update path.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the text of the last failure. The error handlers append the current runtime error text
    ''' to whatever message was already set.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The setter does not call ChangeObjStatus, so changing only the ID on a loaded object leaves
    ''' it Loaded and SaveToDB writes nothing. An update always targets whatever ID is held here.
    ''' </summary>
    Public Property StkFeeMakeID() As Integer
        Get
            StkFeeMakeID = lStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            lStkFeeMakeID = Value
        End Set
    End Property

    ''' <summary>
    ''' This and every following setter share one pattern: the field is written and ChangeObjStatus
    ''' is called only when the new value differs, so assigning an equal value keeps a Loaded object
    ''' Loaded.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritten by a generated flow number whenever SaveToDB inserts, so a code set on a new
    ''' object is not kept.
    ''' </summary>
    Public Property StkFeeCode() As String
        Get
            StkFeeCode = strStkFeeCode
        End Get
        Set(ByVal Value As String)
            If strStkFeeCode <> Value Then
                strStkFeeCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    Public Property WarehouseNo() As String
        Get
            WarehouseNo = strWarehouseNo
        End Get
        Set(ByVal Value As String)
            If strWarehouseNo <> Value Then
                strWarehouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeCustomerNo() As String
        Get
            FeeCustomerNo = strFeeCustomerNo
        End Get
        Set(ByVal Value As String)
            If strFeeCustomerNo <> Value Then
                strFeeCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkFeeGrpNo() As String
        Get
            StkFeeGrpNo = strStkFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strStkFeeGrpNo <> Value Then
                strStkFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeFromDate() As Date
        Get
            FeeFromDate = dtFeeFromDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeFromDate <> Value Then
                dtFeeFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeToDate() As Date
        Get
            FeeToDate = dtFeeToDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeToDate <> Value Then
                dtFeeToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeMakeNote() As String
        Get
            FeeMakeNote = strFeeMakeNote
        End Get
        Set(ByVal Value As String)
            If strFeeMakeNote <> Value Then
                strFeeMakeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A nonzero value stops MakeInItem and Delete, and a value above zero stops MakeToOrderFee.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeMakeType() As Integer
        Get
            FeeMakeType = lFeeMakeType
        End Get
        Set(ByVal Value As Integer)
            If lFeeMakeType <> Value Then
                lFeeMakeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeMakeSubType() As Integer
        Get
            FeeMakeSubType = lFeeMakeSubType
        End Get
        Set(ByVal Value As Integer)
            If lFeeMakeSubType <> Value Then
                lFeeMakeSubType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Multiplier applied to every daily in, out and stock quantity in SubSetFeeMakeItemDataDebit.
    ''' On insert it is replaced by a system setting's numeric value when that setting is not empty.
    ''' </summary>
    Public Property MultiCount() As Decimal
        Get
            MultiCount = cMultiCount
        End Get
        Set(ByVal Value As Decimal)
            If cMultiCount <> Value Then
                cMultiCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeObjectType() As Integer
        Get
            FeeObjectType = lFeeObjectType
        End Get
        Set(ByVal Value As Integer)
            If lFeeObjectType <> Value Then
                lFeeObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeRule1Type() As Integer
        Get
            FeeRule1Type = lFeeRule1Type
        End Get
        Set(ByVal Value As Integer)
            If lFeeRule1Type <> Value Then
                lFeeRule1Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeRule2Type() As Integer
        Get
            FeeRule2Type = lFeeRule2Type
        End Get
        Set(ByVal Value As Integer)
            If lFeeRule2Type <> Value Then
                lFeeRule2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeRule3Type() As Integer
        Get
            FeeRule3Type = lFeeRule3Type
        End Get
        Set(ByVal Value As Integer)
            If lFeeRule3Type <> Value Then
                lFeeRule3Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 从编号中装载信息
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A key below zero falls back to the current ID; if that is also negative, the function
        ' exits returning False without clearing anything. Any later failure, including a missing
        ' row, goes to L1. There ClearData resets the ID to -1 and the status to Valid, so a
        ' failed load leaves a blank new object.
        On Error GoTo L1

        If lKey < 0 Then lKey = lStkFeeMakeID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lKey) = False Then GoTo L1
            ' LoadDataFromDB fills only the data fields. The ID and the Loaded status are set
            ' here, after the row has been found.
            lStkFeeMakeID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.Obj_Loaded
        Return LoadFromDB

L1:
        '   Clear Data
        Call ClearData()
        ' The current runtime error text, if any, is appended to the message set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored record into an unsaved copy: the data is kept, but the ID becomes -1 and the
    ''' status Valid, so the next SaveToDB inserts a new row with a fresh code. If the object
    ''' already holds that key in the Loaded status, nothing is re-read. For example, an object
    ''' loaded with ID 7 skips the query on CopyFromDB(7), while CopyFromDB(9) loads 9 first. A
    ''' Changed object with the same key is reloaded, so its unsaved edits are lost.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lStkFeeMakeID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lStkFeeMakeID And lObjStatus = SysObjStatusConstants.Obj_Loaded Then
            lStkFeeMakeID = -1
            lObjStatus = SysObjStatusConstants.Obj_Valid
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lStkFeeMakeID = -1
            lObjStatus = SysObjStatusConstants.Obj_Valid
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus. On success the status becomes Loaded; on failure
    ''' it stays as it was, and the message plus any runtime error text is left in ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '  Declare variables
        Dim strSQL As String ' SQL语句

        On Error GoTo L2

        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Select Case lObjStatus
            Case SysObjStatusConstants.Obj_Valid
                ' Only on insert does a non-empty system setting replace MultiCount before the row
                ' is written. Updates keep the current value.
                If G_objService.DB_GetSystemValue(21051).Length > 0 Then
                    cMultiCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21051))
                End If
                Call GetDefFeeGrpNo()
                ' A new code is generated on every insert, replacing any value already in
                ' strStkFeeCode.
                strStkFeeCode = G_objService.FL_GenerateFlowNo(1008, "")

                strSQL = GetInsertSQL()

                ' DB_GetInsertID runs the insert and returns the new key. Only a key above zero
                ' counts as success and moves the object to Loaded.
                lStkFeeMakeID = G_objService.DB_GetInsertID(strSQL, False)
                If lStkFeeMakeID > 0 Then
                    lObjStatus = SysObjStatusConstants.Obj_Loaded
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L2
                End If
            Case SysObjStatusConstants.Obj_Changed
                Call GetDefFeeGrpNo()
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.Obj_Loaded
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L2
                End If
            ' An unchanged loaded object counts as saved without any database work.
            Case SysObjStatusConstants.Obj_Loaded
                SaveToDB = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L2
        End Select
        Exit Function

L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Removes a header together with its SvcOrderFee rows linked through Out5ID and its
    ''' WMSOPStkFeeMakeItem rows. It first loads the record into this object to check OverFlag, so
    ''' on any refusal the object holds the record for lKey. If that load fails, the OverFlag check
    ''' is skipped and the deletion continues.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '  Declare variables
        Dim strSQL As String

        On Error GoTo L1

        If lKey < 0 Then lKey = lStkFeeMakeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            '客户已经进行最后的合同确定
            If LoadFromDB(lKey) Then
                ' A header whose fee making is marked done is refused before any fee rows are
                ' examined.
                If OverFlag <> 0 Then
                    strErrorMsg = "当前状态为已计费完成，不可删除!"
                    Delete = False
                    Exit Function
                End If
            End If

            '不能删除已经生成费用账单的
            Dim oRs As ADODB.Recordset
            ' Refuses the delete when any fee row for this header has AccountID above 1 or
            ' FeeChkFlag above 0. The function then returns False with the message set.
            oRs = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where (SvcOrderFee.AccountID>1 Or SvcOrderFee.FeeChkFlag>0) And (SvcOrderFee.Out5ID=" & lKey & ")", False)
            If Not oRs.EOF Then
                strErrorMsg = "已有费用生成账单或费用已审核，不可删除!"
                Exit Function
            End If

            ' The three deletes go to DB_ExecUpdateSQL as one command text separated by line
            ' breaks: the header first, then the fee rows, then the items.
            strSQL = "Delete From WMSOPStkFeeMake Where StkFeeMakeID=" & lKey & vbCrLf
            strSQL = strSQL & "Delete SvcOrderFee Where Out5ID=" & lKey & vbCrLf
            strSQL = strSQL & "Delete WMSOPStkFeeMakeItem Where StkFeeMakeID=" & lKey & vbCrLf

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.Obj_Valid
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

        ' ClearData also resets OverFlag and OverPersonNo.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Reads the row by StkFeeMakeID and copies every column into the fields through the service's
    ''' conversion helpers. It sets neither the ID nor the status; LoadFromDB does that. It returns
    ''' False when there is no row or on any error, closing the recordset if it is still open.
    ''' Fields copied before an error keep their new values.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '  Declare variables
        Dim strSQL As String  ' SQL语句
        Dim oRs As Recordset

        On Error GoTo L0

        strSQL = "Select * From WMSOPStkFeeMake Where StkFeeMakeID = " & lKey
        oRs = G_objService.DB_ExecSelectSQL(strSQL, False)

        With oRs
            If .EOF Then
                LoadDataFromDB = False
                oRs.Close()
                Exit Function
            End If

            LoadDataFromDB = True

            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strStkFeeCode = G_objService.SB_MyTrim(.Fields("StkFeeCode").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            strWarehouseNo = G_objService.SB_MyTrim(.Fields("WarehouseNo").Value)
            strFeeCustomerNo = G_objService.SB_MyTrim(.Fields("FeeCustomerNo").Value)
            strStkFeeGrpNo = G_objService.SB_MyTrim(.Fields("StkFeeGrpNo").Value)
            dtFeeFromDate = G_objService.DB_MyDate(.Fields("FeeFromDate").Value)
            dtFeeToDate = G_objService.DB_MyDate(.Fields("FeeToDate").Value)
            strFeeMakeNote = G_objService.SB_MyTrim(.Fields("FeeMakeNote").Value)
            lOverFlag = G_objService.SB_MyVal(.Fields("OverFlag").Value)
            dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)
            strOverPersonNo = G_objService.SB_MyTrim(.Fields("OverPersonNo").Value)
            lFeeMakeType = G_objService.SB_MyVal(.Fields("FeeMakeType").Value)
            lFeeMakeSubType = G_objService.SB_MyVal(.Fields("FeeMakeSubType").Value)
            cMultiCount = G_objService.SB_MyVal(.Fields("MultiCount").Value)
            lFeeObjectType = G_objService.SB_MyVal(.Fields("FeeObjectType").Value)
            lFeeRule1Type = G_objService.SB_MyVal(.Fields("FeeRule1Type").Value)
            lFeeRule2Type = G_objService.SB_MyVal(.Fields("FeeRule2Type").Value)
            lFeeRule3Type = G_objService.SB_MyVal(.Fields("FeeRule3Type").Value)
        End With
        oRs.Close()

        Exit Function

L0:
        If Not oRs Is Nothing AndAlso oRs.State = ADODB.ObjectStateEnum.adStateOpen Then oRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE for all nineteen data columns, keyed by the held ID. Dates are written as
    ''' quoted text in yyyy-MM-dd HH:mm:ss, strings are passed through SB_FormatSQLString and
    ''' quoted, and numbers are concatenated as they are.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '  Declare variables
        Dim strSQL As String ' SQL语句

        strSQL = "Update WMSOPStkFeeMake Set "
        '  Update Mode
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StkFeeCode='" & G_objService.SB_FormatSQLString(strStkFeeCode) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "WarehouseNo='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        strSQL = strSQL & "FeeCustomerNo='" & G_objService.SB_FormatSQLString(strFeeCustomerNo) & "',"
        strSQL = strSQL & "StkFeeGrpNo='" & G_objService.SB_FormatSQLString(strStkFeeGrpNo) & "',"
        strSQL = strSQL & "FeeFromDate='" & Format(dtFeeFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeToDate='" & Format(dtFeeToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeMakeNote='" & G_objService.SB_FormatSQLString(strFeeMakeNote) & "',"
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "FeeMakeType=" & lFeeMakeType & ","
        strSQL = strSQL & "FeeMakeSubType=" & lFeeMakeSubType & ","
        strSQL = strSQL & "MultiCount=" & cMultiCount & ","
        strSQL = strSQL & "FeeObjectType=" & lFeeObjectType & ","
        strSQL = strSQL & "FeeRule1Type=" & lFeeRule1Type & ","
        strSQL = strSQL & "FeeRule2Type=" & lFeeRule2Type & ","
        strSQL = strSQL & "FeeRule3Type=" & lFeeRule3Type & ""
        strSQL = strSQL & " Where StkFeeMakeID=" & lStkFeeMakeID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the values list must stay in the same order; both hold the same nineteen
    ''' columns. StkFeeMakeID is left out, so the key comes from the database through
    ''' DB_GetInsertID. Values are formatted as in GetUpdateSQL.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '  Declare variables
        Dim strSQL As String ' SQL语句

        strSQL = "Insert Into WMSOPStkFeeMake ("
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "StkFeeCode,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "WarehouseNo,"
        strSQL = strSQL & "FeeCustomerNo,"
        strSQL = strSQL & "StkFeeGrpNo,"
        strSQL = strSQL & "FeeFromDate,"
        strSQL = strSQL & "FeeToDate,"
        strSQL = strSQL & "FeeMakeNote,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "FeeMakeType,"
        strSQL = strSQL & "FeeMakeSubType,"
        strSQL = strSQL & "MultiCount,"
        strSQL = strSQL & "FeeObjectType,"
        strSQL = strSQL & "FeeRule1Type,"
        strSQL = strSQL & "FeeRule2Type,"
        strSQL = strSQL & "FeeRule3Type"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkFeeCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkFeeGrpNo) & "',"
        strSQL = strSQL & "'" & Format(dtFeeFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtFeeToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeMakeNote) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & lFeeMakeType & ","
        strSQL = strSQL & lFeeMakeSubType & ","
        strSQL = strSQL & cMultiCount & ","
        strSQL = strSQL & lFeeObjectType & ","
        strSQL = strSQL & lFeeRule1Type & ","
        strSQL = strSQL & lFeeRule2Type & ","
        strSQL = strSQL & lFeeRule3Type & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field: the ID to -1, the status to Valid, strings to empty, numbers to zero and
    ''' dates to a fixed early date. That date lies before the cutoff used by MakeInItem's date
    ''' checks, so an unset fee range fails those checks. Also serves as the reset after a failed
    ''' load and after a delete.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Clear object variables

        lObjStatus = SysObjStatusConstants.Obj_Valid
        lStkFeeMakeID = -1
        strStkFeeCode = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strWarehouseNo = ""
        strFeeCustomerNo = ""
        strStkFeeGrpNo = ""
        dtFeeFromDate = "1900-01-01"
        dtFeeToDate = "1900-01-01"
        strFeeMakeNote = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        lFeeMakeType = 0
        lFeeMakeSubType = 0
        cMultiCount = 0
        lFeeObjectType = 0
        lFeeRule1Type = 0
        lFeeRule2Type = 0
        lFeeRule3Type = 0

    End Sub

    ''' <summary>
    ''' A new object is just a cleared one, so construction and ClearData leave identical state.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' 设置对象为新增状态

        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded turns into Changed. A Valid object stays Valid, so edits made before the first
    ''' save still lead to an insert; Changed and Invalid are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' 根据编辑情况设置对象状态

        Select Case lObjStatus
            Case SysObjStatusConstants.Obj_Valid
                ' Do nothing
            Case SysObjStatusConstants.Obj_Changed
                ' Do nothing
            Case SysObjStatusConstants.Obj_Loaded
                lObjStatus = SysObjStatusConstants.Obj_Changed
            Case SysObjStatusConstants.Obj_Invalid
                ' Do nothing
        End Select
    End Sub

    ''' <summary>
    ''' Creates one fee header per distinct customer found in the analysis for the date range, each
    ''' with an empty warehouse, and returns how many headers were saved. No items are generated
    ''' here. A header is made only when the customer number changes from the previous row; for
    ''' example, rows for A, A, B give two headers. An exception stops the loop and is written to
    ''' the debug log with the customer being handled; the count reached so far is returned.
    ''' </summary>
    Public Function MakeAllCustomer(ByVal lMakeType As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strAttSQLIn As String, ByVal strAttSQLOut As String) As Integer
        Dim lTotalCount As Integer
        Dim lIdx As Integer
        Dim strCheckCustomer As String
        Dim strSelect As String
        Dim oWmsOPStkFeeMakeItem As WMSOPStkFeeMakeItem
        Dim oData As DataTable
        Dim iStartIdx As Integer
        Dim oFinance As New RenveTor.Finance
        oFinance.SetService(G_objService)
        oData = oFinance.GetWMSAnalysis(15010, True, dtFromDate, dtToDate, strAttSQLIn, strAttSQLOut, False)

        lTotalCount = 0
        lIdx = 0
        ' Starting value compared against the first row's customer number. Whenever a row's number
        ' differs from it, that number becomes the current customer.
        strCheckCustomer = "google8888"
        iStartIdx = -1
        strSelect = ""

        oWmsOPStkFeeMakeItem = New WMSOPStkFeeMakeItem
        oWmsOPStkFeeMakeItem.SetService(G_objService)
        Dim oDrArray() As DataRow

        Try
            If Not oData Is Nothing Then
                ' The filter drops rows with an empty CustomerNo, and the sort keeps each
                ' customer's rows together so one header per customer results.
                oDrArray = oData.Select("LEN(CustomerNo)>0", "CustomerNo")
                For lIdx = 0 To oDrArray.Length - 1
                    If strCheckCustomer <> oDrArray(lIdx)("CustomerNo") Then
                        '  计算何时有新客户
                        strCheckCustomer = oDrArray(lIdx)("CustomerNo")
                        If strCheckCustomer.Length > 0 Then
                            iStartIdx = SubMakeOneFeeCustomer(strCheckCustomer, "", dtFromDate, dtToDate)
                            ' Only returned IDs greater than 0 are counted. A failed save returns
                            ' -1.
                            If iStartIdx > 0 Then
                                lTotalCount = lTotalCount + 1
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            Call G_objService.Sys_WriteDebug("MakeAllCustomer", "CustomerNo=" & strCheckCustomer & "--" & ex.Message)
        End Try
        Return lTotalCount
    End Function

    '生成入库的费用明细
    Public Function MakeInItem(ByVal lFeeMakeID As Integer) As Boolean
        ' Rebuilds all fee items for one header. It loads the header, checks it, deletes the
        ' existing items, fetches the analysis for the header's customer and warehouse, fills one
        ' item per analysis row and inserts all items in one batch. Any check failure returns
        ' False with ErrorMessage set. Because the old items are deleted before the analysis is
        ' fetched, a failure after that point leaves the header without items.
        Dim lIdx As Integer
        Dim lTotalDay As Integer
        Dim strSQL As String
        Dim oFinance As RenveTor.Finance
        Dim lTmpValue As Integer
        Dim strAttSQLIn As String
        Dim strAttSQLOut As String
        Dim oData As DataTable
        Dim oWMSOPStkFeeMakeItem As WMSOPStkFeeMakeItem

        If LoadFromDB(lFeeMakeID) = False Then
            MakeInItem = False
            Exit Function
        End If
        If lOverFlag <> 0 Then
            strErrorMsg = "此客户已经结算，不能重复结算!"
            MakeInItem = False
            Exit Function
        End If
        If strFeeCustomerNo.Length = 0 Then
            strErrorMsg = "委托客户不能为空!"
            MakeInItem = False
            Exit Function
        End If

        '检查日期的正确性
        If DateDiff(DateInterval.Day, CDate("1910-01-01"), dtFeeFromDate) < 0 Or DateDiff(DateInterval.Day, CDate("1910-01-01"), dtFeeToDate) < 0 Or DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) < 0 Then
            strErrorMsg = "请检查开始计费日期和结束计费日期不能为空并且输入正确!"
            MakeInItem = False
            Exit Function
        End If
        lTotalDay = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        If lTotalDay > 31 Then
            strErrorMsg = "计费周期不能超过一个月!"
            MakeInItem = False
            Exit Function
        End If

        If lOverFlag = 1 Then
            strErrorMsg = "已经导出费用，不可重复生成!"
            MakeInItem = False
            Exit Function
        End If

        strSQL = "Delete From WMSOPStkFeeMakeItem Where StkFeeMakeID=" & lFeeMakeID
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        ' Only the customer and warehouse filters are used. The remaining arguments are empty, so
        ' their clauses are left out.
        strAttSQLIn = SubGetQrySQLWMSIn(strFeeCustomerNo, strWarehouseNo, "", "", "", "", "") '提前到储位和仓库编号
        strAttSQLOut = SubGetQrySQLWMSOut(strFeeCustomerNo, strWarehouseNo, "", "", "", "", "")
        oFinance = New RenveTor.Finance
        oFinance.SetService(G_objService)
        lTmpValue = 15010
        oData = oFinance.GetWMSAnalysis(lTmpValue, True, dtFeeFromDate, dtFeeToDate, strAttSQLIn, strAttSQLOut, False)
        '在此过虑掉库存为零的货物信息
        If oData.Rows.Count < 1 Then
            strErrorMsg = "未找到匹配条件的入库货物信息!"
            MakeInItem = False
            Exit Function
        End If

        strSQL = ""
        oWMSOPStkFeeMakeItem = New WMSOPStkFeeMakeItem
        oWMSOPStkFeeMakeItem.SetService(G_objService)

        If Not oData Is Nothing Then
            For lIdx = 0 To oData.Rows.Count - 1
                ' One item object is reused for every row. ClearData resets it before each row's
                ' INSERT text is built, so every statement reflects that row only.
                oWMSOPStkFeeMakeItem.ClearData()
                oWMSOPStkFeeMakeItem.StkFeeMakeID = lStkFeeMakeID
                oWMSOPStkFeeMakeItem.InItemID = oData.Rows(lIdx)("InItemID")

                oWMSOPStkFeeMakeItem.WareHouseNo = oData.Rows(lIdx)("WareHouseNo")

                ' The debit pass must run before the credit pass, because the credit pass reads
                ' back the OutWT and StkWT values the debit pass wrote into the item.
                Call SubSetFeeMakeItemDataDebit(oWMSOPStkFeeMakeItem, oData, lIdx, dtFeeFromDate, dtFeeToDate)
                Call SubSetFeeMakeItemDataCredit(oWMSOPStkFeeMakeItem, oData, lIdx, dtFeeFromDate, dtFeeToDate)

                ' Statements are collected and run as one command, so nothing is inserted until
                ' the loop ends.
                strSQL = strSQL & oWMSOPStkFeeMakeItem.GetInsertSQL() & vbCrLf
            Next
            If strSQL.Length > 0 Then
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                    strErrorMsg = "保存费用明细错误!"
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saves a separate new header object rather than this one, so this object's fields and status
    ''' are untouched. The new object is still Valid after the setters, so SaveToDB inserts it and
    ''' fills in its code. Returns the new ID, or -1 when the save fails.
    ''' </summary>
    Private Function SubMakeOneFeeCustomer(ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal dtFromDate As Date, ByVal dtToDate As Date) As Integer
        '目前只要产生一个单就可以了
        Dim oFeeMake As WMSOPStkFeeMake
        oFeeMake = New WMSOPStkFeeMake
        oFeeMake.SetService(G_objService)
        oFeeMake.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oFeeMake.MakingDate = Now()
        oFeeMake.WarehouseNo = strWareHouseNo
        oFeeMake.FeeCustomerNo = strCustomerNo
        oFeeMake.StkFeeGrpNo = ""
        oFeeMake.FeeFromDate = dtFromDate
        oFeeMake.FeeToDate = dtToDate
        oFeeMake.FeeMakeNote = ""
        If oFeeMake.SaveToDB() Then
            Return oFeeMake.StkFeeMakeID
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Checks that a header can be turned into order fees and then passes its items to
    ''' SubMakeFeeNormal. It calls LoadDataFromDB directly, so this object's data fields are
    ''' replaced but its ID and status stay as they were. It fails when OverFlag is above zero, when
    ''' no item joins to an inbound item and inbound main record, or when any item has a TotalFee of
    ''' zero or less.
    ''' </summary>
    Public Function MakeToOrderFee(ByVal lFeeMakeID As Integer) As Boolean
        Dim oRs As ADODB.Recordset
        Dim strSQL As String

        If LoadDataFromDB(lFeeMakeID) = False Then
            strErrorMsg = "装载WMSOPStkFeeMake错误!"
            Return False
        End If

        If lOverFlag > 0 Then
            strErrorMsg = "已经导出费用，不可重复导出!"
            Return False
        End If

        strSQL = "Select WMSOPStkFeeMakeItem.*,WMSInMain.OrderBillID,WMSInMain.InMainID,WMSInMain.CustomerCode From WMSOPStkFeeMakeItem,WMSInItem,WMSInMain Where WMSOPStkFeeMakeItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And (WMSOPStkFeeMakeItem.StkFeeMakeID=" & lFeeMakeID & ")"
        oRs = New Recordset
        ' A static cursor is requested. The validation loop leaves the recordset at its end before
        ' it is passed on, and the formula routines in this class call MoveFirst before reading
        ' again.
        G_objService.DB_GetRecordSet(oRs, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockUnspecified, -1)
        If oRs.EOF Then
            strErrorMsg = "此仓储计费单没有对应的货物库存信息，不可计费!!"
            MakeToOrderFee = False
            Exit Function
        End If
        ' Every item is checked before anything is produced, so one zero fee stops the whole
        ' header.
        Do While Not oRs.EOF
            If G_objService.SB_MyVal(oRs.Fields("TotalFee").Value) <= 0 Then
                strErrorMsg = "其中有一笔费用为零，计费不成功，请检查!"
                MakeToOrderFee = False
                Exit Function
            End If
            oRs.MoveNext()
        Loop

        Call SubMakeFeeNormal(lFeeMakeID, oRs)   '目前只处理一般费用的情况

        Return True
    End Function

    ' 公式计费查找
    Private Sub SubMakeFeeFM(ByVal lFeeMakeID As Integer, ByVal rs As Recordset)
        ' For each item row, finds the first day whose UnitPri is above zero, then writes fee
        ' records. One record covers the stock left on the last day of the range, and one more is
        ' written for each outbound line dated on a day with outbound weight. Day indexes run from
        ' 1 to the day of month of FeeToDate and are read as days within FeeFromDate's month.
        ' Items with no priced day produce nothing.
        Dim lIdx As Integer
        Dim lStartDay As Integer
        Dim strSQL As String
        Dim oRsOut As Recordset
        rs.MoveFirst()
        Do While Not rs.EOF
            '找到第一笔费用单价
            lStartDay = -1
            For lIdx = 1 To dtFeeToDate.Day
                If lStartDay < 0 AndAlso G_objService.SB_MyVal(rs.Fields("UnitPri" & lIdx).Value) > 0 Then
                    lStartDay = lIdx
                    Exit For
                End If
            Next
            If lStartDay > 0 Then
                '先把入库记录写出来
                If G_objService.SB_MyVal(rs.Fields("StkWT" & dtFeeToDate.Day).Value) > 0 Then
                    ' The stock record uses type 1 and outbound ID -1, and charges the last day's
                    ' stock weight from the first priced day through the last day.
                    Call SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), -1, rs, lStartDay, 1, dtFeeToDate.Day, G_objService.SB_MyVal(rs.Fields("StkWT" & dtFeeToDate.Day).Value), G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value))
                End If

                For lIdx = lStartDay To dtFeeToDate.Day
                    If G_objService.SB_MyVal(rs.Fields("OutWT" & lIdx).Value) > 0 Then
                        ' Outbound lines are looked up for the whole calendar day: FeeFromDate's
                        ' year and month plus the two-digit day index, from midnight to 23:59:59.
                        strSQL = "Select WMSOutItem.OutItemQty,WMSOutMain.CustomerCode,WMSOutMain.OutMainID From WMSOutItem,WMSOutMain,WMSInItem Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & G_objService.SB_MyTrim(rs.Fields("InItemID").Value) & " And WMSOutMain.OutMainDate>='" & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx, "00") & "' And WMSOutMain.OutMainDate<='" & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx, "00") & " 23:59:59'"
                        oRsOut = G_objService.DB_ExecSelectSQL(strSQL, False)
                        Do While Not oRsOut.EOF
                            ' Each outbound line is charged from the first priced day up to its
                            ' outbound day, with type 0 and its own quantity and customer code.
                            Call SubMakeFeeInItemDayFM(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), G_objService.SB_MyVal(oRsOut.Fields("OutMainID").Value), rs, lStartDay, 0, lIdx, G_objService.SB_MyVal(oRsOut.Fields("OutItemQty").Value), G_objService.SB_MyTrim(oRsOut.Fields("CustomerCode").Value))
                            oRsOut.MoveNext()
                        Loop
                    End If
                Next
                '最后一笔
            End If
            rs.MoveNext()
        Loop
    End Sub

    ' 公式计费查找
    Private Sub SubMakeFeeFMCredit(ByVal lFeeMakeID As Integer, ByVal rs As Recordset)
        ' Same walk as SubMakeFeeFM but driven by UnitPriCost, with each record written through
        ' SubMakeFeeInItemDayFMCredit.
        Dim lIdx As Integer
        Dim lStartDay As Integer
        Dim strSQL As String
        Dim oRsOut As Recordset
        rs.MoveFirst()
        Do While Not rs.EOF
            '找到第一笔费用单价
            lStartDay = -1
            For lIdx = 1 To dtFeeToDate.Day
                If lStartDay < 0 AndAlso G_objService.SB_MyVal(rs.Fields("UnitPriCost" & lIdx).Value) > 0 Then  'UnitPriCost
                    lStartDay = lIdx
                    Exit For
                End If
            Next
            If lStartDay > 0 Then
                '先把入库记录写出来
                If G_objService.SB_MyVal(rs.Fields("StkWT" & dtFeeToDate.Day).Value) > 0 Then
                    Call SubMakeFeeInItemDayFMCredit(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), -1, rs, lStartDay, 1, dtFeeToDate.Day, G_objService.SB_MyVal(rs.Fields("StkWT" & dtFeeToDate.Day).Value), G_objService.SB_MyTrim(rs.Fields("CustomerCode").Value))
                End If

                For lIdx = lStartDay To dtFeeToDate.Day
                    If G_objService.SB_MyVal(rs.Fields("OutWT" & lIdx).Value) > 0 Then
                        strSQL = "Select WMSOutItem.OutItemQty,WMSOutMain.CustomerCode,WMSOutMain.OutMainID From WMSOutItem,WMSOutMain,WMSInItem Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InItemID=" & G_objService.SB_MyTrim(rs.Fields("InItemID").Value) & " And WMSOutMain.OutMainDate>='" & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx, "00") & "' And WMSOutMain.OutMainDate<='" & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx, "00") & " 23:59:59'"
                        oRsOut = G_objService.DB_ExecSelectSQL(strSQL, False)
                        Do While Not oRsOut.EOF
                            Call SubMakeFeeInItemDayFMCredit(lFeeMakeID, G_objService.SB_MyVal(rs.Fields("StkFeeMakeItemID").Value), G_objService.SB_MyVal(oRsOut.Fields("OutMainID").Value), rs, lStartDay, 0, lIdx, G_objService.SB_MyVal(oRsOut.Fields("OutItemQty").Value), G_objService.SB_MyTrim(oRsOut.Fields("CustomerCode").Value))
                            oRsOut.MoveNext()
                        Loop
                    End If
                Next
                '最后一笔
            End If
            rs.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Splits the days from lStartDay to lOutDay into runs of equal UnitPri. It writes one fee per
    ''' run with a positive price, rounded to two places as price × quantity × days. Example: price
    ''' 2 on days 3–5 and 3 on days 6–10, start 3, out day 10, quantity 4. The change on day 6
    ''' writes 3 days at 2 (24.00); after the loop, with lIdx ending at 11, the last run writes 5
    ''' days at 3 (60.00).
    ''' </summary>
    Private Sub SubMakeFeeInItemDayFM(ByVal lFeeMakeID As Integer, ByVal lFeeMakeItemID As Integer, ByVal lOutMainID As Integer, ByVal rs As Recordset, ByVal lStartDay As Integer, ByVal lOutType As Integer, ByVal lOutDay As Integer, ByVal lOutQty As Decimal, ByVal strCustomerCode As String)
        Dim lIdx As Integer
        Dim lDayStart As Integer
        Dim cPreUnitPri As Decimal
        Dim strDetail As String
        Dim strRemark As String

        cPreUnitPri = -1
        lDayStart = lStartDay
        '读取入库量
        For lIdx = lStartDay To lOutDay
            ' The -1 start value makes the first day always count as a change. A run at price zero
            ' is skipped, because only a positive previous price is written.
            If G_objService.SB_MyVal(rs.Fields("UnitPri" & lIdx).Value) <> cPreUnitPri Then
                If cPreUnitPri > 0 Then
                    '写操作记录
                    If lOutType = 0 Then
                        strRemark = strCustomerCode & "出库"
                        ' The end day in the range text is the day before the change and is
                        ' written without zero padding, while the start day is padded to two
                        ' digits.
                        strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
                    Else
                        strRemark = strCustomerCode & "库存"
                        strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
                    End If
                    ' Passes the header's fee customer and 1 as fixed arguments; the credit
                    ' variant passes the numeric value of the row's WareHouseNo and 0 instead.
                    Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutMainID, strFeeCustomerNo, 1, cPreUnitPri, lOutQty, System.Math.Round(cPreUnitPri * lOutQty * (lIdx - lDayStart), 2), strDetail, strRemark)
                End If
                cPreUnitPri = G_objService.SB_MyVal(rs.Fields("UnitPri" & lIdx).Value)
                lDayStart = lIdx
            End If
        Next
        ' After the loop, lIdx is one past lOutDay, so lIdx - 1 closes the final run on lOutDay
        ' itself.
        If cPreUnitPri > 0 Then
            '写操作记录
            If lOutType = 0 Then
                strRemark = strCustomerCode & "出库"
                strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
            Else
                strRemark = strCustomerCode & "库存"
                strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
            End If
            Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutMainID, strFeeCustomerNo, 1, cPreUnitPri, lOutQty, System.Math.Round(cPreUnitPri * lOutQty * (lIdx - lDayStart), 2), strDetail, strRemark)
        End If
    End Sub

    ' 公式计费查找
    Private Sub SubMakeFeeInItemDayFMCredit(ByVal lFeeMakeID As Integer, ByVal lFeeMakeItemID As Integer, ByVal lOutMainID As Integer, ByVal rs As Recordset, ByVal lStartDay As Integer, ByVal lOutType As Integer, ByVal lOutDay As Integer, ByVal lOutQty As Decimal, ByVal strCustomerCode As String)
        ' Same run splitting and day arithmetic as SubMakeFeeInItemDayFM, but the price runs come
        ' from UnitPriCost.
        Dim lIdx As Integer
        Dim lDayStart As Integer
        Dim cPreUnitPri As Decimal
        Dim strDetail As String
        Dim strRemark As String

        cPreUnitPri = -1
        lDayStart = lStartDay
        '读取入库量
        For lIdx = lStartDay To lOutDay
            If G_objService.SB_MyVal(rs.Fields("UnitPriCost" & lIdx).Value) <> cPreUnitPri Then
                If cPreUnitPri > 0 Then
                    '写操作记录
                    If lOutType = 0 Then
                        strRemark = strCustomerCode & "出库"
                        strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
                    Else
                        strRemark = strCustomerCode & "库存"
                        strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
                    End If
                    Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutMainID, G_objService.SB_MyVal(rs.Fields("WareHouseNo").Value), 0, cPreUnitPri, lOutQty, System.Math.Round(cPreUnitPri * lOutQty * (lIdx - lDayStart), 2), strDetail, strRemark)
                End If
                cPreUnitPri = G_objService.SB_MyVal(rs.Fields("UnitPriCost" & lIdx).Value)
                lDayStart = lIdx
            End If
        Next
        If cPreUnitPri > 0 Then
            '写操作记录
            If lOutType = 0 Then
                strRemark = strCustomerCode & "出库"
                strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
            Else
                strRemark = strCustomerCode & "库存"
                strDetail = Format(dtFeeFromDate, "yyyy-MM-") & Format(lDayStart, "00") & " - " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "") & " 共" & lIdx - lDayStart & "天"
            End If
            Call SubMakeFeeSaveOneFee(lFeeMakeID, lFeeMakeItemID, G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), G_objService.SB_MyVal(rs.Fields("InMainID").Value), G_objService.SB_MyVal(rs.Fields("InItemID").Value), lOutMainID, G_objService.SB_MyVal(rs.Fields("WareHouseNo").Value), 0, cPreUnitPri, lOutQty, System.Math.Round(cPreUnitPri * lOutQty * (lIdx - lDayStart), 2), strDetail, strRemark)
        End If
    End Sub

    ''' <summary>
    ''' Builds one text line per run of days that have a Feetotal above zero and share both UnitPri
    ''' and the sum of OutWT and StkWT. Days with no fee are skipped and do not end a run. cFeeTotal
    ''' counts the days, and a line is closed when the price or the weight changes. Example: days
    ''' 1–4 at price 0.5 with weight 10, then day 5 at price 0.8. Reaching day 5 writes the 4-day
    ''' line, and the last run is written after the loop.
    ''' </summary>
    Private Function SubMakeFeeNote(ByVal rs As Recordset) As String
        Dim cFeeTotal As Decimal
        Dim lIdx As Integer
        Dim ccStkWT As Decimal
        Dim cPrePri As Decimal
        Dim cPreStkVol As Decimal
        Dim strPreDateBeg As String
        Dim strRet As String

        strRet = ""
        cPrePri = -1
        cPreStkVol = -1
        strPreDateBeg = ""
        cFeeTotal = 0
        For lIdx = 1 To 31
            If G_objService.SB_MyVal(rs.Fields("Feetotal" & lIdx).Value) > 0 Then
                ccStkWT = G_objService.SB_MyVal(rs.Fields("OutWT" & lIdx).Value) + G_objService.SB_MyVal(rs.Fields("StkWT" & lIdx).Value)
                If G_objService.SB_MyVal(rs.Fields("UnitPri" & lIdx).Value) <> cPrePri Or cPreStkVol <> ccStkWT Then
                    If cPrePri > 0 Then
                        strRet = strRet & strPreDateBeg & " 到 " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "00") & "  " & cPrePri & "/吨*天 X " & cPreStkVol * cMultiCount & "吨 X " & cFeeTotal & "天 = " & cPrePri * cPreStkVol * cMultiCount * cFeeTotal & vbCrLf
                    End If
                    strPreDateBeg = Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx, "00")

                    cPrePri = G_objService.SB_MyVal(rs.Fields("UnitPri" & lIdx).Value)
                    cPreStkVol = ccStkWT
                    cFeeTotal = 0
                End If
                cFeeTotal = cFeeTotal + 1
            End If
        Next
        If cFeeTotal > 0 Then
            strRet = strRet & strPreDateBeg & " 到 " & Format(dtFeeFromDate, "yyyy-MM-") & Format(lIdx - 1, "00") & "  " & cPrePri & "/天 X " & cPreStkVol & " X " & cFeeTotal & "天 = " & cPrePri * cPreStkVol * cFeeTotal & vbCrLf
        End If
        Return strRet
    End Function

    '装载费用规则
    Private Sub SubLoadFeeRule(ByVal strFeeGrpNo As String, ByVal oFeeRule As DataTable)
        ' Refills the given table with the tiered rules of one fee group, ordered by
        ' StkFromDayCount. That order decides which rule SubCvtStkDayToUnitPrice picks when ranges
        ' overlap, and the first row supplies the unit type used by SubCvtUnitType.
        Dim oRow As DataRow
        Dim oRs As Recordset
        oFeeRule.Rows.Clear()
        oRs = G_objService.DB_ExecSelectSQL("Select InputFeeType,FeeTypeNo,UnitPrice,StkFromDayCount,StkToDayCount,UnitType From TsInputFee Where InputFeeType=202 And FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGrpNo) & "' Order By StkFromDayCount", False)
        Do While Not oRs.EOF
            oRow = oFeeRule.NewRow()
            oRow("FeeTypeNo") = G_objService.SB_MyTrim(oRs.Fields("FeeTypeNo").Value)
            oRow("StkFromDayCount") = G_objService.SB_MyVal(oRs.Fields("StkFromDayCount").Value)
            oRow("StkToDayCount") = G_objService.SB_MyVal(oRs.Fields("StkToDayCount").Value)
            oRow("UnitPrice") = G_objService.SB_MyVal(oRs.Fields("UnitPrice").Value)
            oRow("UnitType") = G_objService.SB_MyVal(oRs.Fields("UnitType").Value)
            oFeeRule.Rows.Add(oRow)
            oRs.MoveNext()
        Loop
    End Sub
    '得到WMSIn的查询条件
    Private Function SubGetQrySQLWMSIn(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String, ByVal strCargoCodeNo As String, ByVal strCargoStyleNo As String, ByVal strCargoName As String, ByVal strItemCodeNo As String) As String
        ' Returns extra conditions, each starting with " and", to append to the analysis query. An
        ' empty argument adds no clause, and all-empty arguments return an empty string. Example:
        ' customer C1 with an empty warehouse gives " and WMSInMain.InCustomerNo='C1'". Values
        ' pass through SB_FormatSQLString before quoting.
        Dim strAttSQLIn As String  '分析的sql语句
        strAttSQLIn = ""
        '设置客户，
        If strCustomerNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInMain.InCustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'"
        End If
        '设置仓库标志
        If strWarehouseNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInMain.WareHouseNo='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "'"
        End If

        If strMaterialNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInItem.InItemCargoNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "'"
        End If
        If strCargoName.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSItCNo.MaterialNameC like '%" & G_objService.SB_FormatSQLString(strCargoName) & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInItem.InItemCargoNo='" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInItem.InItemStyleNo='" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "'"
        End If
        'strItemCodeNo
        If strItemCodeNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInItem.InItemCodeNo='" & G_objService.SB_FormatSQLString(strItemCodeNo) & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strAttSQLIn = strAttSQLIn & " and WMSInItem.InItemCargoNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "'"
        End If
        Return strAttSQLIn
    End Function
    '得到WMSOut的查询条件
    Private Function SubGetQrySQLWMSOut(ByVal strCustomerNo As String, ByVal strWarehouseNo As String, ByVal strMaterialNo As String, ByVal strCargoCodeNo As String, ByVal strCargoStyleNo As String, ByVal strCargoName As String, ByVal strItemCodeNo As String) As String
        ' Outbound counterpart of SubGetQrySQLWMSIn, filtering on WMSOutMain and WMSOutItem
        ' columns with the same rules.
        Dim strAttSQLOut As String

        strAttSQLOut = ""
        '设置客户，
        If strCustomerNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutMain.OutCustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'"
        End If
        '设置仓库标志
        If strWarehouseNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutMain.WareHouseNo='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutItem.OutItemCargoNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "'"
        End If
        If strCargoName.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSItCNo.MaterialNameC like '%" & G_objService.SB_FormatSQLString(strCargoName) & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutItem.OutItemCargoNo='" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutItem.OutItemStyleNo='" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "'"
        End If
        'strItemCodeNo
        If strItemCodeNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutItem.OutItemCodeNo='" & G_objService.SB_FormatSQLString(strItemCodeNo) & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strAttSQLOut = strAttSQLOut & " and WMSOutItem.OutItemCargoNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "'"
        End If
        Return strAttSQLOut
    End Function

    '获取费用规则, 得到缺省的费用组设置
    Private Sub GetDefFeeGrpNo()
    End Sub

    ''设置费用服务的项
    Private Sub SubSetFeeMakeItemDataDebit(ByVal oMakeItem As WMSOPStkFeeMakeItem, ByVal oData As DataTable, ByVal lRowIdx As Integer, ByVal dtFeeFromDate As Date, ByVal dtFeeToDate As Date)
        ' Fills the item's per-day quantities and charges for each day of the fee range, where
        ' index 1 is FeeFromDate, and sets TotalFee. Rules come from the row's InFeeGrpNo. Without
        ' a group the rule table stays empty, so the weight base is 1 and every unit price is 0.
        Dim dtInDate As Date
        Dim iDateIdx As Integer
        Dim lDaysCount As Integer
        Dim cWeightBase As Decimal
        Dim cTotalFee As Decimal
        Dim dtChkDate As Date
        Dim lStkDay As Integer
        Dim cStkDayUnitPrice As Decimal
        Dim oFeeRule As DataTable

        oFeeRule = New DataTable
        oFeeRule.Columns.Add("FeeTypeNo", GetType(System.String))
        oFeeRule.Columns.Add("StkFromDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("StkToDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("UnitPrice", GetType(System.Double))
        oFeeRule.Columns.Add("UnitType", GetType(System.Int32))
        If CStr(oData.Rows(lRowIdx)("InFeeGrpNo")).Length > 0 Then
            Call SubLoadFeeRule(oData.Rows(lRowIdx)("InFeeGrpNo"), oFeeRule)
        End If

        dtInDate = G_objService.DB_MyDate(oData.Rows(lRowIdx)("InMainDate"))

        cTotalFee = 0
        lDaysCount = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1
        For iDateIdx = 1 To lDaysCount
            '读库存值()
            Dim dtTmp As Date = DateAdd(DateInterval.Day, iDateIdx - 1, dtFeeFromDate)

            ' Column names use the unpadded month and day followed by 进, 出 or 存, for example
            ' Y-5-3进 for the third of May. Every quantity is multiplied by MultiCount.
            Dim cWeightIn As Decimal = G_objService.SB_MyVal(oData.Rows(lRowIdx)(Year(dtTmp) & "-" & Month(dtTmp) & "-" & Day(dtTmp) & "进")) * cMultiCount

            Dim cWeightOut As Decimal = G_objService.SB_MyVal(oData.Rows(lRowIdx)(Year(dtTmp) & "-" & Month(dtTmp) & "-" & Day(dtTmp) & "出")) * cMultiCount

            Dim cWeightStk As Decimal = G_objService.SB_MyVal(oData.Rows(lRowIdx)(Year(dtTmp) & "-" & Month(dtTmp) & "-" & Day(dtTmp) & "存")) * cMultiCount
            ' The weight base depends only on the row and the first rule, so every day gets the
            ' same value.
            cWeightBase = SubCvtUnitType(lRowIdx, oData, oFeeRule)
            Call CallByName(oMakeItem, "InWT" & iDateIdx, CallType.Set, cWeightIn * cWeightBase)
            Call CallByName(oMakeItem, "OutWT" & iDateIdx, CallType.Set, cWeightOut * cWeightBase)
            Call CallByName(oMakeItem, "StkWT" & iDateIdx, CallType.Set, cWeightStk * cWeightBase)
            '计算费用
            '1:第一天为入库的第二天
            '3:日费用 （不考虑单位）

            If DateDiff(DateInterval.Day, dtInDate, dtTmp) >= 0 Then
                dtChkDate = dtInDate
                ' FeeBeginDate, when present and not before the cutoff, replaces the inbound date
                ' as storage day 1.
                If G_objService.SB_MyTrim(oData.Rows(lRowIdx)("FeeBeginDate")).Length > 0 Then
                    dtChkDate = G_objService.DB_MyDate(oData.Rows(lRowIdx)("FeeBeginDate"))
                    If dtChkDate < CDate("1910-01-01") Then
                        dtChkDate = dtInDate
                    End If
                End If
                ' The start date itself is storage day 1: inbound on day 3 of the range gives day
                ' 1 on day 3 and day 8 on day 10. A later FeeBeginDate makes earlier days zero or
                ' negative, and those days are skipped.
                lStkDay = DateDiff(DateInterval.Day, dtChkDate, dtTmp) + 1
                If lStkDay > 0 Then
                    Call CallByName(oMakeItem, "StkDay" & iDateIdx, CallType.Set, lStkDay)
                    cStkDayUnitPrice = SubCvtStkDayToUnitPrice(lStkDay, oFeeRule)
                    Call CallByName(oMakeItem, "UnitPri" & iDateIdx, CallType.Set, cStkDayUnitPrice)
                    ' The daily fee charges stock plus outbound weight. For example, price 0.8,
                    ' stock 10, out 2, MultiCount 1 and base 1 give 0.8 × 12 = 9.6.
                    Call CallByName(oMakeItem, "FeeTotal" & iDateIdx, CallType.Set, cStkDayUnitPrice * (cWeightStk + cWeightOut) * cWeightBase)
                    '计算费用（只考虑单价的递增）
                    cTotalFee = cTotalFee + cStkDayUnitPrice * (cWeightStk + cWeightOut) * cWeightBase
                End If
            End If
        Next
        oMakeItem.TotalFee = cTotalFee
    End Sub

    'set Credit
    Private Sub SubSetFeeMakeItemDataCredit(ByVal oMakeItem As WMSOPStkFeeMakeItem, ByVal oData As DataTable, ByVal lRowIdx As Integer, ByVal dtFeeFromDate As Date, ByVal dtFeeToDate As Date)
        ' Fills the item's daily cost price and cost, and TotalFeeCost. Without a group in
        ' InCostGrpNo it returns at once and leaves the cost fields untouched. The weight charged
        ' is the item's OutWT plus StkWT from the debit pass. Those values already include
        ' MultiCount and the weight base, so no further scaling is applied here.
        Dim dtInDate As Date
        Dim iDateIdx As Integer
        Dim lDaysCount As Integer
        Dim cWeightBase As Double
        Dim cTotalFee As Decimal
        Dim dtChkDate As Date
        Dim lStkDay As Integer
        Dim cStkDayUnitPrice As Decimal
        Dim oFeeRule As DataTable
        Dim dtCvtDate As Date


        oFeeRule = New DataTable
        oFeeRule.Columns.Add("FeeTypeNo", GetType(System.String))
        oFeeRule.Columns.Add("StkFromDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("StkToDayCount", GetType(System.Int32))
        oFeeRule.Columns.Add("UnitPrice", GetType(System.Double))
        oFeeRule.Columns.Add("UnitType", GetType(System.Int32))
        If CStr(oData.Rows(lRowIdx)("InCostGrpNo")).Length > 0 Then
            Call SubLoadFeeRule(oData.Rows(lRowIdx)("InCostGrpNo"), oFeeRule)
        Else
            '没有进出库费用规则不进行费用的成本计算
            Exit Sub
        End If

        dtInDate = G_objService.DB_MyDate(oData.Rows(lRowIdx)("InMainDate"))

        cTotalFee = 0
        lDaysCount = DateDiff(DateInterval.Day, dtFeeFromDate, dtFeeToDate) + 1

        'Credit stock
        For iDateIdx = 1 To lDaysCount
            dtCvtDate = DateAdd(DateInterval.Day, iDateIdx - 1, dtFeeFromDate)
            ' CallByName reads the debit pass's values by property name, so the day index here
            ' must match the names written there.
            cWeightBase = CallByName(oMakeItem, "OutWT" & iDateIdx, CallType.Get) + CallByName(oMakeItem, "StkWT" & iDateIdx, CallType.Get)

            '计算费用
            '1:第一天为入库的第二天
            '3:日费用 （不考虑单位）

            If DateDiff(DateInterval.Day, dtInDate, dtCvtDate) >= 0 Then
                ' Unlike the debit pass, FeeBeginDate is converted without an emptiness check. A
                ' result before the cutoff falls back to the inbound date.
                dtChkDate = G_objService.DB_MyDate(oData.Rows(lRowIdx)("FeeBeginDate"))
                If dtChkDate < CDate("1910-01-01") Then
                    dtChkDate = dtInDate
                End If
                lStkDay = DateDiff(DateInterval.Day, dtChkDate, dtCvtDate) + 1
                If lStkDay > 0 Then
                    cStkDayUnitPrice = SubCvtStkDayToUnitPrice(lStkDay, oFeeRule)
                    Call CallByName(oMakeItem, "UnitPriCost" & iDateIdx, CallType.Set, cStkDayUnitPrice)
                    Call CallByName(oMakeItem, "FeeTotalCost" & iDateIdx, CallType.Set, cStkDayUnitPrice * cWeightBase)
                    '计算费用（只考虑单价的递增）
                    cTotalFee = cTotalFee + cStkDayUnitPrice * cWeightBase
                End If
            End If
        Next
        oMakeItem.TotalFeeCost = cTotalFee
    End Sub

    '将库存天数换算成费用单价
    Private Function SubCvtStkDayToUnitPrice(ByVal lStkDayCount As Integer, ByVal oFeeRule As DataTable) As Decimal
        ' Returns the price of the first rule whose inclusive day range holds the storage day, or
        ' 0 when none does. Example: rules 1–5 at 0.5 and 6–30 at 0.8 give 0.5 for day 5, 0.8 for
        ' day 6 and 0 for day 31.
        Dim lRow As Integer
        For lRow = 0 To oFeeRule.Rows.Count - 1
            If lStkDayCount >= oFeeRule.Rows(lRow)("StkFromDayCount") And lStkDayCount <= oFeeRule.Rows(lRow)("StkToDayCount") Then
                Return oFeeRule.Rows(lRow)("UnitPrice")
            End If
        Next
        '没有找到则返回零
        Return 0.0
    End Function

    '根据单位类型和重量、体积，返回使用的单位
    Private Function SubCvtUnitType(ByVal lRowIdx As Integer, ByVal oData As DataTable, ByVal oFeeRule As DataTable) As Decimal
        ' Picks the factor that turns quantities into the rule's charging unit, using only the
        ' first rule row's UnitType. An empty rule table gives 1.
        Dim iUnitType As Integer

        If oFeeRule.Rows.Count = 0 Then
            Return 1
        End If
        iUnitType = G_objService.SB_MyVal(oFeeRule.Rows(0).Item("UnitType"))

        ' Types 0 and 4 use the row's InItemWeight and type 1 its InItemVolumn. The count-like
        ' types 3, 6 and 9 to 12, and any unlisted type, give 1.
        Select Case iUnitType
            Case 0
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx)("InItemWeight"))
            Case 1
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx)("InItemVolumn"))
            Case 2  '重量和体积的最大者

            Case 3
                Return 1
            Case 4
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx)("InItemWeight"))
            Case 6
                Return 1
            Case 9 '个
                Return 1
            Case 10 '箱
                Return 1
            Case 11 '筐
                Return 1
            Case 12 '桶
                Return 1
            Case 13 '公斤
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx)("InItemWeight")) / 1000
            Case 14 '吨
                Return G_objService.SB_MyVal(oData.Rows(lRowIdx)("InItemWeight")) / 1000
            Case 15 '克
                Return 0.001D
            Case 16 '体积小于一立方的按一立方

            Case Else
                Return 1
        End Select
        Return 0.0
    End Function


End Class
