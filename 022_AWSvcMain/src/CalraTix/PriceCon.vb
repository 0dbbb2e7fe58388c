' Maps one PriceCon row, holding a container type, fee text fields and USD, RMB and HKD totals,
' and links it to TsInputFee rows through TsFeeGroupCode. Status works as in PriceAirVoy:
' LoadFromDB sets SELECT, changed setters move SELECT to EDIT, and SaveToDB inserts for NEW and
' updates for EDIT. After an insert, MakingTsFeeGroupCode gives the row a group code built from
' its new key and stamps that code on the linked fee row. SetSubFeeTotal sums the group's fees by
' currency into the totals and saves them. Delete removes the row, and its group's fees when it
' has a code, in one batch.
Option Strict Off
Option Explicit On
Imports AWSvcMain
Imports ADODB
Imports CalvoBex.SysConst

Namespace Global.CalraTix
Public Class PriceCon
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' NEW inserts, EDIT updates and SELECT skips the write. Any other value makes SaveToDB fail
    ''' with a status error.
    ''' </summary>
    Private lObjStatus                  As SysObjStatusConstants
    Private strErrorMsg                 As String

    ''' <summary>
    ''' Own key, -1 while unsaved. It is read-only from outside and is set only by LoadFromDB,
    ''' SaveToDB and ClearData.
    ''' </summary>
    Private lPriConID                  As Integer 'PriceConID
    Private lPriceID                  As Integer 'PriceMainID
    ''' <summary>
    ''' Id of the TsInputFee row whose FeeGroupNo MakingTsFeeGroupCode sets. -1 means no linked fee
    ''' row.
    ''' </summary>
    Private lFrtFeeID                  As Integer
    Private strContainerTypeNo          As String 'ContainerTypeNo
    ''' <summary>
    ''' Links this row to TsInputFee rows through their FeeGroupNo. Empty means no group yet, and
    ''' MakingTsFeeGroupCode fills it after an insert.
    ''' </summary>
    Private strTsFeeGroupCode           As String 'TsFeeGroupCode
    Private strPriConNote               As String 'PriConNote
    ''' <summary>
    ''' Filled by SetSubFeeTotal as the sum of UnitPrice over the group's fees of one currency type.
    ''' </summary>
    Private cTotalUSD                   As Decimal 'TotalUSD
    Private cTotalRMB                   As Decimal 'TotalRMB
    Private cTotalHKD                   As Decimal 'TotalHKD
    Private strPriFeeTypeNo             As String
    Private strPriFeeName               As String
    Private strPriFeeNote               As String
    ''' <summary>
    ''' Held and stored as text, not a number, so it is written inside quotes like the other text
    ''' columns.
    ''' </summary>
    Private strPriFeeRate               As String

    ''' <summary>
    ''' Leaves each new instance blank and NEW through SetDefaultNew.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Call SetDefaultNew()
    End Sub
    Public Sub New()
        Call Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Declared ByRef, but the reference is only read. G_objService is replaced only when the
    ''' service reports a connection.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' ChangeObjStatus runs first, but the assignment then overrides it, so the status
            ' always ends as Value. Setting NEW also blanks every field through SetDefaultNew, so
            ' it cannot turn loaded data into an insert; CopyFromDB does that.
            If lObjStatus <> Value Then
                Call ChangeObjStatus()
                lObjStatus = Value
                If lObjStatus = SYS_CASE_STATUS_NEW Then
                    Call SetDefaultNew()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Has no setter, so the key changes only through loading, saving or clearing.
    ''' </summary>
    Public ReadOnly Property PriConID() As Integer
        Get
            PriConID = lPriConID
        End Get
    End Property

    Public Property PriceID() As Integer
        Get
            PriceID = lPriceID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter acts only on a real change and then calls ChangeObjStatus, so a
            ' loaded object becomes EDIT. Assigning the same value keeps it SELECT.
            If lPriceID <> Value Then
                lPriceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A FrtFeeID set before an insert is stored with the row. MakingTsFeeGroupCode then stamps the
    ''' group code onto that fee row.
    ''' </summary>
    Public Property FrtFeeID() As Integer
        Get
            FrtFeeID = lFrtFeeID
        End Get
        Set(ByVal Value As Integer)
            If lFrtFeeID <> Value Then
                lFrtFeeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and an empty string as equal, so switching between them
            ' is not a change.
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TsFeeGroupCode() As String
        Get
            TsFeeGroupCode = strTsFeeGroupCode
        End Get
        Set(ByVal Value As String)
            If strTsFeeGroupCode <> Value Then
                strTsFeeGroupCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PriConNote() As String
        Get
            PriConNote = strPriConNote
        End Get
        Set(ByVal Value As String)
            If strPriConNote <> Value Then
                strPriConNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalUSD() As Decimal
        Get
            TotalUSD = cTotalUSD
        End Get
        Set(ByVal Value As Decimal)
            ' The next SetSubFeeTotal overwrites whatever value is assigned here with sums taken
            ' from the fee group.
            If cTotalUSD <> Value Then
                cTotalUSD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalRMB() As Decimal
        Get
            TotalRMB = cTotalRMB
        End Get
        Set(ByVal Value As Decimal)
            If cTotalRMB <> Value Then
                cTotalRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalHKD() As Decimal
        Get
            TotalHKD = cTotalHKD
        End Get
        Set(ByVal Value As Decimal)
            If cTotalHKD <> Value Then
                cTotalHKD = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriFeeTypeNo() As String
        Get
            PriFeeTypeNo = strPriFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strPriFeeTypeNo <> Value Then
                strPriFeeTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriFeeName() As String
        Get
            PriFeeName = strPriFeeName
        End Get
        Set(ByVal Value As String)
            If strPriFeeName <> Value Then
                strPriFeeName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriFeeNote() As String
        Get
            PriFeeNote = strPriFeeNote
        End Get
        Set(ByVal Value As String)
            If strPriFeeNote <> Value Then
                strPriFeeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriFeeRate() As String
        Get
            PriFeeRate = strPriFeeRate
        End Get
        Set(ByVal Value As String)
            If strPriFeeRate <> Value Then
                strPriFeeRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' lKey defaults to the current key, and if both are -1 it returns False untouched. Success
    ''' sets the key and SELECT. Every failure path clears the whole object through ClearData, so
    ''' earlier data is lost.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lPriConID
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lPriConID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SYS_CASE_STATUS_SELECT
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Unlike PriceAirVoy, the copy keeps lPriConID. The next SaveToDB is an insert and replaces it
    ''' with the new key. TsFeeGroupCode and FrtFeeID are cleared, so the insert generates a new
    ''' group code instead of sharing the source's.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriConID
        End If
        If lKey < 0 Then Exit Function

        '1.放入另外一个已经Load数据的自己
        '2.发现Load的参数就是自己的主键值,而且对象中已经加载了数据,那么就无需再进行Load了
        If lKey = lPriConID And lObjStatus = SYS_CASE_STATUS_SELECT Then
            ' Only the status changes. The loaded fields, including the old key, stay in place for
            ' the insert.
            lObjStatus = SYS_CASE_STATUS_NEW
            CopyFromDB = True
        Else
            '非同一数据,必须进行数据装载
            If LoadFromDB(lKey) Then
                lObjStatus = SYS_CASE_STATUS_NEW
                CopyFromDB = True
            Else
                Exit Function
            End If
        End If
        strTsFeeGroupCode = ""
        lFrtFeeID = -1
        Exit Function


    End Function

    ''' <summary>
    ''' Writes the row according to status. It returns True on success, or when SELECT means nothing
    ''' needs writing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSql                          As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SYS_CASE_STATUS_NEW
                    strSql = GetInsertSQL()
                    ' The generated key must be known before MakingTsFeeGroupCode, which builds
                    ' the group code from it and updates the new row by it.
                    lPriConID = G_objService.DB_GetInsertID(strSql, False)
                    If lPriConID > 0 Then
                        lObjStatus = SYS_CASE_STATUS_SELECT
                        SaveToDB = True
                        ' The result is already True here. An error raised inside
                        ' MakingTsFeeGroupCode still reaches L1, so SaveToDB returns True with the
                        ' error text appended to ErrorMessage.
                        Call MakingTsFeeGroupCode()
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SYS_CASE_STATUS_EDIT
                    ' Writes every column from the current fields, including FrtFeeID and
                    ' TsFeeGroupCode.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SYS_CASE_STATUS_SELECT
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SYS_CASE_STATUS_SELECT
                    SaveToDB = True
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
        Exit Function
    End Function

    ''' <summary>
    ''' Loads the row first to learn its TsFeeGroupCode. If that load fails it returns False with
    ''' its own load-error message, which replaces the text LoadFromDB appended, and the object is
    ''' left cleared.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSql                          As String

        If lKey < 0 Then
            lKey = lPriConID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            '发现键值
            If LoadFromDB(lKey) Then
                ' Both statements are joined with vbCrLf and sent as one batch in a single
                ' DB_ExecUpdateSQL call.
                strSql = "Delete PriceCon Where PriConID= " & CStr(lKey) & vbCrLf
                ' Added only when there is a group code. Otherwise the statement would delete
                ' every TsInputFee row whose FeeGroupNo is empty.
                If Me.strTsFeeGroupCode <> "" Then strSql = strSql & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(Me.strTsFeeGroupCode) & "'" & vbCrLf
            Else
                Delete = False
                strErrorMsg = "装载数据错误!"
                Exit Function
            End If

            ' On success the status becomes NEW, and ClearData below blanks the remaining fields
            ' and sets the key to -1.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SYS_CASE_STATUS_NEW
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
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Copies all twelve data columns into the fields and leaves key and status to LoadFromDB. No
    ''' matching row returns False. An error after the row is found reaches L0 with the result
    ''' already True, so LoadFromDB treats the object as loaded.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTmp                           As Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From PriceCon" _
                                              & " Where PriConID = " & CStr(lKey), False)
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lPriceID = G_objService.SB_MyVal(rsTmp.Fields("PriceID").Value)
        lFrtFeeID = G_objService.SB_MyVal(rsTmp.Fields("FrtFeeID").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("ContainerTypeNo").Value)
        strTsFeeGroupCode = G_objService.SB_MyTrim(rsTmp.Fields("TsFeeGroupCode").Value)
        strPriConNote = G_objService.SB_MyTrim(rsTmp.Fields("PriConNote").Value)
        cTotalUSD = G_objService.SB_MyVal(rsTmp.Fields("TotalUSD").Value)
        cTotalRMB = G_objService.SB_MyVal(rsTmp.Fields("TotalRMB").Value)
        cTotalHKD = G_objService.SB_MyVal(rsTmp.Fields("TotalHKD").Value)
        strPriFeeTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("PriFeeTypeNo").Value)
        strPriFeeName = G_objService.SB_MyTrim(rsTmp.Fields("PriFeeName").Value)
        strPriFeeNote = G_objService.SB_MyTrim(rsTmp.Fields("PriFeeNote").Value)
        strPriFeeRate = G_objService.SB_MyTrim(rsTmp.Fields("PriFeeRate").Value)
        rsTmp.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Rewrites all twelve data columns, keyed by lPriConID. Text goes through SB_FormatSQLString
    ''' in single quotes and numbers through CStr, so a FrtFeeID of -1 is written as -1.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql                          As String

        strSql = "Update PriceCon Set "
        strSql = strSql & "PriceID=" & CStr(lPriceID) & ","
        strSql = strSql & "FrtFeeID=" & CStr(lFrtFeeID) & ","
        strSql = strSql & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(Me.strContainerTypeNo) & "',"
        strSql = strSql & "TsFeeGroupCode='" & G_objService.SB_FormatSQLString(Me.strTsFeeGroupCode) & "',"
        strSql = strSql & "PriConNote='" & G_objService.SB_FormatSQLString(strPriConNote) & "',"
        strSql = strSql & "TotalUSD=" & CStr(cTotalUSD) & ","
        strSql = strSql & "TotalRMB=" & CStr(cTotalRMB) & ","
        strSql = strSql & "TotalHKD=" & CStr(cTotalHKD) & ","
        strSql = strSql & "PriFeeTypeNo='" & G_objService.SB_FormatSQLString(strPriFeeTypeNo) & "',"
        strSql = strSql & "PriFeeName='" & G_objService.SB_FormatSQLString(strPriFeeName) & "',"
        strSql = strSql & "PriFeeNote='" & G_objService.SB_FormatSQLString(strPriFeeNote) & "',"
        strSql = strSql & "PriFeeRate='" & G_objService.SB_FormatSQLString(strPriFeeRate) & "'"

        strSql = strSql & " Where PriConID=" & CStr(lPriConID)
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds the column list and value list side by side in the same order, leaving out PriConID.
    ''' On a fresh object TsFeeGroupCode goes in empty and FrtFeeID as -1, until
    ''' MakingTsFeeGroupCode updates the row.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql1                         As String
        Dim strSql2                         As String

        strSql1 = "Insert Into PriceCon ("
        strSql2 = ") Values("

        strSql1 = strSql1 & "PriceID,"
        strSql2 = strSql2 & CStr(lPriceID) & ","

        strSql1 = strSql1 & "FrtFeeID,"
        strSql2 = strSql2 & CStr(lFrtFeeID) & ","

        strSql1 = strSql1 & "ContainerTypeNo,"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"

        strSql1 = strSql1 & "TsFeeGroupCode,"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "',"

        strSql1 = strSql1 & "PriConNote,"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strPriConNote) & "',"

        strSql1 = strSql1 & "TotalUSD,"
        strSql2 = strSql2 & CStr(cTotalUSD) & ","

        strSql1 = strSql1 & "TotalRMB,"
        strSql2 = strSql2 & CStr(cTotalRMB) & ","

        strSql1 = strSql1 & "TotalHKD,"
        strSql2 = strSql2 & CStr(cTotalHKD) & ","

        strSql1 = strSql1 & "PriFeeTypeNo,"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strPriFeeTypeNo) & "',"

        strSql1 = strSql1 & "PriFeeName,"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strPriFeeName) & "',"

        strSql1 = strSql1 & "PriFeeNote,"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strPriFeeNote) & "',"

        strSql1 = strSql1 & "PriFeeRate"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strPriFeeRate) & "'"

        GetInsertSQL = strSql1 & strSql2 & ")"
        Exit Function
    End Function

    ''' <summary>
    ''' Blanks every field, sets NEW and puts the ids at -1. It runs after a failed load, after a
    ''' delete, and whenever the status is set to NEW.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SYS_CASE_STATUS_NEW

        lPriConID = -1
        lPriceID = -1
        lFrtFeeID = -1
        strContainerTypeNo = ""
        strTsFeeGroupCode = ""
        strPriConNote = ""
        cTotalUSD = 0
        cTotalRMB = 0
        cTotalHKD = 0
        strPriFeeTypeNo = ""
        strPriFeeName = ""
        strPriFeeNote = ""
        strPriFeeRate = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only SELECT moves, to EDIT, so that SaveToDB writes an UPDATE. NEW still inserts, and QUERY
    ''' is left alone, which SaveToDB then rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SYS_CASE_STATUS_NEW
                '新的数据对象,不做任何处理

            Case SYS_CASE_STATUS_EDIT
                '数据对象主体,不做任何处理

            Case SYS_CASE_STATUS_SELECT
                '数据对象只读,需要改变对象状态到Edit
                lObjStatus = SYS_CASE_STATUS_EDIT

            Case SYS_CASE_STATUS_QUERY
                '数据对象为查询时,不做任何改变
                '这种设计是考虑到部分对象可能需要进行设置查询现实,而放在这个位置是方便于查询对象的处理。
        End Select

    End Sub
    Private Sub AfterInsert()
        Dim objFrtFee As New TsInputFee
        objFrtFee.SetService(G_objService)
        objFrtFee.CurrencyType = 1
        objFrtFee.CreditDebitType = 0
        objFrtFee.AccountType = 2
        objFrtFee.FeeObjectType = 2
        objFrtFee.FeeTypeNo = G_objService.DB_GetSystemValue(6005)
        If objFrtFee.SaveToDB Then
            lFrtFeeID = objFrtFee.InputFeeID
        End If

    End Sub

    ''' <summary>
    ''' Called after an insert. It keeps an existing group code and otherwise asks GetFeeGroupNo(1,
    ''' lPriConID) for one, so a copy, whose code CopyFromDB cleared, gets a fresh code tied to its
    ''' own key. It has no error handler, so errors surface in SaveToDB's handler.
    ''' </summary>
    Private Sub MakingTsFeeGroupCode()
        If Me.strTsFeeGroupCode = "" Then
            strTsFeeGroupCode = GetFeeGroupNo(1, lPriConID)
        End If
        Dim strSql As String

        ' One batch writes FrtFeeID and the code onto this PriceCon row, then the same code onto
        ' the TsInputFee row with InputFeeID equal to lFrtFeeID.
        strSql = "Update PriceCon Set FrtFeeID=" & CStr(lFrtFeeID) & ",TsFeeGroupCode='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "' Where PriConID = " & CStr(lPriConID) & vbCrLf
        ' When lFrtFeeID is -1, as on any object prepared by ClearData or CopyFromDB, this
        ' statement targets InputFeeID=-1.
        strSql = strSql & "Update TsInputFee Set FeeGroupNo='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "' Where InputFeeID=" & CStr(lFrtFeeID)
        G_objService.DB_ExecUpdateSQL(strSql, False)
    End Sub

    ''' <summary>
    ''' Recomputes the three totals of row lPriceConID from its fee group and saves them. The row is
    ''' reloaded unless this object already holds that key with a status other than NEW, in which
    ''' case pending edits on the row are kept and saved with the totals. A failed load returns
    ''' False, and with no On Error a database error while summing propagates to the caller.
    ''' </summary>
    Public Function SetSubFeeTotal(ByVal lPriceConID As Integer) As Boolean
        Dim rsTemp As New Recordset
        Dim strSql As String
        Dim iCurType As Double

        If Not (lPriceConID = lPriConID And lObjStatus <> SysConst.SYS_CASE_STATUS_NEW) Then
            If Not Me.LoadFromDB(lPriceConID) Then
                SetSubFeeTotal = False
                Exit Function
            End If
        End If
        '在此处循环统计所有费用项目
        cTotalUSD = 0
        ' Totals start from zero, so a row with no group code, or a group with no fees, is saved
        ' with all three at 0.
        cTotalRMB = 0
        cTotalHKD = 0
        '自己的费用被称为子项目费用。
        If Me.strTsFeeGroupCode <> "" Then
            strSql = "Select * from TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(Me.strTsFeeGroupCode) & "'"
            G_objService.DB_GetRecordSet(rsTemp, strSql, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            While Not rsTemp.EOF
                ' CurrencyType picks the total: 1 adds to USD, 0 to RMB, 2 to HKD, and any other
                ' type is ignored. For example, fees (1, 100), (1, 50), (0, 300) and (3, 20) give
                ' USD 150, RMB 300 and HKD 0, dropping the 20.
                iCurType = G_objService.SB_MyVal(rsTemp.Fields("CurrencyType").Value)
                If iCurType = 1 Then
                    cTotalUSD = cTotalUSD + rsTemp.Fields("UnitPrice").Value
                ElseIf iCurType = 0 Then
                    cTotalRMB = cTotalRMB + rsTemp.Fields("UnitPrice").Value
                ElseIf iCurType = 2 Then
                    cTotalHKD = cTotalHKD + rsTemp.Fields("UnitPrice").Value
                End If
                rsTemp.MoveNext()
            End While
            rsTemp.Close()
        End If

        ' Forced to EDIT so SaveToDB always issues an UPDATE, even when the totals are unchanged
        ' and the object was SELECT, which would otherwise skip the write.
        lObjStatus = SysConst.SYS_CASE_STATUS_EDIT
        ' Returns SaveToDB's result. On failure the new totals stay in the fields and the status
        ' stays EDIT.
        SetSubFeeTotal = SaveToDB()
    End Function

End Class
End Namespace
