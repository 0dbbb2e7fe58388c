' Keeps one air-freight order record in memory and moves it to and from the SvcOrderAir table
' through the G_objService connection. A caller first passes a connected service to SetService,
' then calls LoadFromDB, CopyFromDB, SaveToDB or Delete. lObjStatus records where the object
' stands. Property setters move it from loaded to changed, and SaveToDB uses it to choose between
' an INSERT, an UPDATE or no SQL at all. CaculateRateClass and CaculateOtherFee fill the rate
' class, unit price and other-fee note and total from database lookups, scaled by the weight
' count.
Imports ADODB
Imports CalvoBex.SysConst
Public Class SvcOrderAir
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state. New means the next SaveToDB inserts, Load means the fields match the stored
    ''' row, and Chg means the next save updates it. ClearData, the load, save and delete methods,
    ''' ChangeObjStatus and the ObjStatus setter are the only places that change it.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure messages are appended here and nothing in this class resets it, so text from earlier
    ''' failures stays in front of newer text.
    ''' </summary>
    Dim strErrorMsg As String
    '属性数据
    Dim lOrderAirID As Int32
    Dim lCurrencyType As Int32                 '币种类型
    Dim dMBLWeightCount As Double             '件数
    Dim cFeeUnitPrice As Decimal                '报价单价
    Dim strOtherFeeNote As String                '其他杂费注释
    Dim cOtherFeeTotal As Decimal                '其他杂费合计
    Dim lFreightPayType As Int32               '运费支付类型
    Dim lOtherPayType As Int32                 '其他费用支付类型
    Dim strIATACode As String                    '国际航协代码
    Dim strAirAccCode As String                  '航空帐号代码
    Dim strRateClass As String                  '航空计费等级
    Dim strPPWT As String                       '预付重量
    Dim strCCWT As String                       '到付重量
    Dim strPPValue As String                    '预付声明价值费
    Dim strCCValue As String                    '到付声明价值费
    Dim strPPTax As String                      '预付税费
    Dim strCCTax As String                      '到付税费
    Dim strPPAgent As String                    '预付杂费
    Dim strCCAgent As String                    '到付杂费
    Dim strPPCarrier As String                  '预付承运人费用
    Dim strCCCarrier As String                  '到付承运人费用
    Dim strPPTotal As String                    '预付合计
    Dim strCCTotal As String                    '到付合计
    Dim strValueCarr As String                  '运传送值
    Dim strValueCust As String                  '保险声明价值
    Dim strValueInsu As String                  '保险声明价值
    Dim strTo1 As String                        '第一站
    Dim strBy1 As String                        '提单承运人
    Dim strTo2 As String                        '第二站
    Dim strBy2 As String                        '第二承运人

    ''' <summary>
    ''' Goes through ClearData, so a fresh object already has status New, ID -1 and the printed
    ''' defaults such as "AS ARRANGE".
    ''' </summary>
    Sub New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Must succeed before any database method is used, because every one of them calls through
    ''' G_objService.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            ' The service is stored only when it reports a live connection. On False the
            ' previously stored service, if any, stays in place.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    ''' <summary>
    ''' The setter assigns directly and bypasses ChangeObjStatus, so a caller can force any state.
    ''' For example, setting SysStatusChg on a loaded object makes the next SaveToDB issue an
    ''' UPDATE.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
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
    ''' This setter does not mark the object changed. The value it sets becomes the default key for
    ''' LoadFromDB, CopyFromDB and Delete when they get no argument.
    ''' </summary>
    Public Property OrderAirID() As Int32
        Get
            Return lOrderAirID
        End Get
        Set(ByVal Value As Int32)
            lOrderAirID = Value
        End Set
    End Property

    Public Property CurrencyType() As Int32
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Int32)
            ' Every data setter follows this pattern: ChangeObjStatus runs only when the value
            ' really differs. Assigning 5 twice to a loaded object moves it to Chg once, and
            ' assigning the stored value again leaves it at Load.
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Serves as the multiplier in CaculateOtherFee and CvtNoteToItem. Changing it afterwards does
    ''' not recompute fees that were already worked out.
    ''' </summary>
    Public Property MBLWeightCount() As Double
        Get
            Return dMBLWeightCount
        End Get
        Set(ByVal Value As Double)
            If dMBLWeightCount <> Value Then
                dMBLWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CaculateRateClass also writes this value, but it writes the field directly, so that path
    ''' does not change the status.
    ''' </summary>
    Public Property FeeUnitPrice() As Decimal
        Get
            Return cFeeUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cFeeUnitPrice <> Value Then
                cFeeUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherFeeNote() As String
        Get
            Return strOtherFeeNote
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty note does not mark the object changed.
            If strOtherFeeNote <> Value Then
                strOtherFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Normally the sum of the amounts listed in OtherFeeNote, as rebuilt by CaculateOtherFee or
    ''' CvtNoteToItem. Setting it by hand does not update the note.
    ''' </summary>
    Public Property OtherFeeTotal() As Decimal
        Get
            Return cOtherFeeTotal
        End Get
        Set(ByVal Value As Decimal)
            If cOtherFeeTotal <> Value Then
                cOtherFeeTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FreightPayType() As Int32
        Get
            Return lFreightPayType
        End Get
        Set(ByVal Value As Int32)
            If lFreightPayType <> Value Then
                lFreightPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherPayType() As Int32
        Get
            Return lOtherPayType
        End Get
        Set(ByVal Value As Int32)
            If lOtherPayType <> Value Then
                lOtherPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IATACode() As String
        Get
            Return strIATACode
        End Get
        Set(ByVal Value As String)
            If strIATACode <> Value Then
                strIATACode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AirAccCode() As String
        Get
            Return strAirAccCode
        End Get
        Set(ByVal Value As String)
            If strAirAccCode <> Value Then
                strAirAccCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RateClass() As String
        Get
            Return strRateClass
        End Get
        Set(ByVal Value As String)
            If strRateClass <> Value Then
                strRateClass = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ClearData starts this field at "AS ARRANGE", as it does PPAgent and PPTotal.
    ''' </summary>
    Public Property PPWT() As String
        Get
            Return strPPWT
        End Get
        Set(ByVal Value As String)
            If strPPWT <> Value Then
                strPPWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCWT() As String
        Get
            Return strCCWT
        End Get
        Set(ByVal Value As String)
            If strCCWT <> Value Then
                strCCWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPValue() As String
        Get
            Return strPPValue
        End Get
        Set(ByVal Value As String)
            If strPPValue <> Value Then
                strPPValue = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCValue() As String
        Get
            Return strCCValue
        End Get
        Set(ByVal Value As String)
            If strCCValue <> Value Then
                strCCValue = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPTax() As String
        Get
            Return strPPTax
        End Get
        Set(ByVal Value As String)
            If strPPTax <> Value Then
                strPPTax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCTax() As String
        Get
            Return strCCTax
        End Get
        Set(ByVal Value As String)
            If strCCTax <> Value Then
                strCCTax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPAgent() As String
        Get
            Return strPPAgent
        End Get
        Set(ByVal Value As String)
            If strPPAgent <> Value Then
                strPPAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCAgent() As String
        Get
            Return strCCAgent
        End Get
        Set(ByVal Value As String)
            If strCCAgent <> Value Then
                strCCAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPCarrier() As String
        Get
            Return strPPCarrier
        End Get
        Set(ByVal Value As String)
            If strPPCarrier <> Value Then
                strPPCarrier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCCarrier() As String
        Get
            Return strCCCarrier
        End Get
        Set(ByVal Value As String)
            If strCCCarrier <> Value Then
                strCCCarrier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPTotal() As String
        Get
            Return strPPTotal
        End Get
        Set(ByVal Value As String)
            If strPPTotal <> Value Then
                strPPTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCTotal() As String
        Get
            Return strCCTotal
        End Get
        Set(ByVal Value As String)
            If strCCTotal <> Value Then
                strCCTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueCarr() As String
        Get
            Return strValueCarr
        End Get
        Set(ByVal Value As String)
            If strValueCarr <> Value Then
                strValueCarr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueCust() As String
        Get
            Return strValueCust
        End Get
        Set(ByVal Value As String)
            If strValueCust <> Value Then
                strValueCust = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueInsu() As String
        Get
            Return strValueInsu
        End Get
        Set(ByVal Value As String)
            If strValueInsu <> Value Then
                strValueInsu = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property To1() As String
        Get
            Return strTo1
        End Get
        Set(ByVal Value As String)
            If strTo1 <> Value Then
                strTo1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property By1() As String
        Get
            Return strBy1
        End Get
        Set(ByVal Value As String)
            If strBy1 <> Value Then
                strBy1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property To2() As String
        Get
            Return strTo2
        End Get
        Set(ByVal Value As String)
            If strTo2 <> Value Then
                strTo2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property By2() As String
        Get
            Return strBy2
        End Get
        Set(ByVal Value As String)
            If strBy2 <> Value Then
                strBy2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads one row into the fields and marks the object as loaded. On any failure it clears the
    ''' object back to a blank new record and returns False.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean         '读取数据
        On Error GoTo L1
        ' A missing or negative argument falls back to the current OrderAirID, so calling
        ' LoadFromDB() reloads the attached row.
        If lKey < 0 Then             '采用缺省主关健字查询
            lKey = lOrderAirID
        End If
        ' No key is available at all. The function returns False without setting a message or
        ' touching the fields.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        Else
            If G_objService.DB_IsConnect Then
                If LoadDataFromDB(lKey) Then
                    ' The ID is updated only after every column has been read, so a failed read
                    ' never leaves a new key on old data.
                    lOrderAirID = lKey
                    LoadFromDB = True
                Else
                    GoTo L1
                End If
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo L1
            End If
        End If
        ' The status is set last. LoadDataFromDB writes the fields directly and would otherwise
        ' leave whatever status came before.
        lObjStatus = SysObjStatusConstants.SysStatusLoad
        Exit Function
L1:
        ' A failed load also resets the ID to -1 and the status to New through ClearData, so the
        ' object no longer points at its earlier row.
        Call ClearData()
        ' A row that is simply not found sets no message of its own here; only whatever
        ' ErrorToString reports is added.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns this object into an unsaved copy so the next SaveToDB inserts a new row. When the same
    ''' key is already loaded and unchanged, nothing is read again; the ID becomes -1 on both paths.
    ''' A changed object with the same key is reloaded from the database, which drops the edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then             '采用缺省主关健字查询
            lKey = lOrderAirID
        End If
        If lKey < 0 Then
            ' As in LoadFromDB, a missing key returns False without adding an error message.
            CopyFromDB = False
        Else
            If lKey = lOrderAirID And lObjStatus = SysObjStatusConstants.SysStatusLoad Then
                lOrderAirID = -1
                lObjStatus = SysObjStatusConstants.SysStatusNew
                CopyFromDB = True
            ElseIf LoadFromDB(lKey) Then
                lOrderAirID = -1
                lObjStatus = SysObjStatusConstants.SysStatusNew
                CopyFromDB = True
            Else
                ' LoadFromDB has already run ClearData at this point, so a failed copy also leaves
                ' the object blank.
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' lFromType and lBillKey are used only after an insert, to link the new OrderAirID to its
    ''' parent bill. Updates and unchanged objects ignore them.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Int32, ByVal lBillKey As Int32) As Boolean
        On Error GoTo L1
        Dim strSQL As String    '定制SQL串
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysStatusNew
                    strSQL = GetInsertSQL()
                    ' The new key comes back from DB_GetInsertID. Any value of 0 or less is
                    ' treated as a failed insert.
                    lOrderAirID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderAirID > 0 Then
                        ' The status and return value are set before the link statement runs, so
                        ' they already describe the inserted row.
                        lObjStatus = SysObjStatusConstants.SysStatusLoad
                        SaveToDB = True
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.SvcIDOrderAirID, lBillKey, lOrderAirID), False) Then
                            ' When linking fails the function returns False, but the inserted row,
                            ' its ID and the Load status are kept. A second call then takes the
                            ' Load branch without inserting again.
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysStatusChg
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' The object has no unsaved edits, so success is reported without any SQL.
                Case SysObjStatusConstants.SysStatusLoad
                    SaveToDB = True
                ' This covers SysStatusDelete and any other value that the ObjStatus setter may
                ' have forced.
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

    ''' <summary>
    ''' Deletes the row for the given key, or for the current ID when no key is given. On success
    ''' the object is reset to a blank new record.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean    '删除数据
        On Error GoTo L1
        Dim strSQL As String    '定制SQL串
        If lKey < 0 Then             '采用缺省主关健字查询
            lKey = lOrderAirID
        End If
        ' A missing key sets a prompt message and returns before any database work, without
        ' appending ErrorToString.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is a CStr of an Int32, so only digits and an optional sign can enter the
            ' statement.
            strSQL = "Delete SvcOrderAir Where OrderAirID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysStatusNew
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
        ' ClearData runs even when lKey named a row other than the attached one, so the object is
        ' emptied in that case too.
        Call ClearData()
        Exit Function
' On failure the fields and status are left as they were, so the object can still be saved or
' retried.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Copies one row's columns straight into the fields. It is called only by LoadFromDB, which
    ''' sets the ID and status afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim strSQL As String    '定制SQL串
        Dim rsTemp As Recordset
        strSQL = "Select * From SvcOrderAir Where OrderAirID = " & CStr(lKey)
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No row has that key. The function returns False without a message and closes the
        ' recordset before leaving.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
            ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim. All values
            ' are written to the fields directly, so ChangeObjStatus never runs during a load.
            lCurrencyType = G_objService.SB_MyVal(rsTemp.Fields("CurrencyType").Value)                 '币种类型
            dMBLWeightCount = G_objService.SB_MyVal(rsTemp.Fields("MBLWeightCount").Value)             '件数
            cFeeUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("FeeUnitPrice").Value)              '报价单价
            strOtherFeeNote = G_objService.SB_MyTrim(rsTemp.Fields("OtherFeeNote").Value)                '其他杂费注释
            cOtherFeeTotal = G_objService.SB_MyVal(rsTemp.Fields("OtherFeeTotal").Value)                '其他杂费合计
            lFreightPayType = G_objService.SB_MyVal(rsTemp.Fields("FreightPayType").Value)              '运费支付类型
            lOtherPayType = G_objService.SB_MyVal(rsTemp.Fields("OtherPayType").Value)                 '其他费用支付类型
            strIATACode = G_objService.SB_MyTrim(rsTemp.Fields("IATACode").Value)                        '国际航协代码
            strAirAccCode = G_objService.SB_MyTrim(rsTemp.Fields("AirAccCode").Value)                    '航空帐号代码
            strRateClass = G_objService.SB_MyTrim(rsTemp.Fields("RateClass").Value)                      '航空计费等级
            strPPWT = G_objService.SB_MyTrim(rsTemp.Fields("PPWT").Value)                              '预付重量
            strCCWT = G_objService.SB_MyTrim(rsTemp.Fields("CCWT").Value)                              '到付重量
            strPPValue = G_objService.SB_MyTrim(rsTemp.Fields("PPValue").Value)                           '预付声明价值费
            strCCValue = G_objService.SB_MyTrim(rsTemp.Fields("CCValue").Value)                           '到付声明价值费
            strPPTax = G_objService.SB_MyTrim(rsTemp.Fields("PPTax").Value)                             '预付税费
            strCCTax = G_objService.SB_MyTrim(rsTemp.Fields("CCTax").Value)                             '到付税费
            strPPAgent = G_objService.SB_MyTrim(rsTemp.Fields("PPAgent").Value)                           '预付杂费
            strCCAgent = G_objService.SB_MyTrim(rsTemp.Fields("CCAgent").Value)                           '到付杂费
            strPPCarrier = G_objService.SB_MyTrim(rsTemp.Fields("PPCarrier").Value)                       '预付承运人费用
            strCCCarrier = G_objService.SB_MyTrim(rsTemp.Fields("CCCarrier").Value)                       '到付承运人费用
            strPPTotal = G_objService.SB_MyTrim(rsTemp.Fields("PPTotal").Value)                           '预付合计
            strCCTotal = G_objService.SB_MyTrim(rsTemp.Fields("CCTotal").Value)                           '到付合计
            strValueCarr = G_objService.SB_MyTrim(rsTemp.Fields("ValueCarr").Value)                       '运传送值
            strValueCust = G_objService.SB_MyTrim(rsTemp.Fields("ValueCust").Value)                       '保险声明价值
            strValueInsu = G_objService.SB_MyTrim(rsTemp.Fields("ValueInsu").Value)                       '保险声明价值
            strTo1 = G_objService.SB_MyTrim(rsTemp.Fields("To1").Value)                                  '第一站
            strBy1 = G_objService.SB_MyTrim(rsTemp.Fields("By1").Value)                                  '提单承运人
            strTo2 = G_objService.SB_MyTrim(rsTemp.Fields("To2").Value)                                  '第二站
            strBy2 = G_objService.SB_MyTrim(rsTemp.Fields("By2").Value)                                  '第二承运人
            rsTemp.Close()
            Exit Function
        End If
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' This handler may be reached before the recordset exists or after it has closed, so it
        ' closes the recordset only when it is open.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ObjectStateEnum.adStateOpen Then rsTemp.Close()
    End Function
    ''' <summary>
    ''' Builds an UPDATE that writes every column back, keyed by the current OrderAirID. It is
    ''' meaningful only after a load or insert has set a real ID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strUpdate As String
        strUpdate = "Update SvcOrderAir Set "                                 '使用默认当前数据库
        ' Numbers are written with CStr, which follows the current culture, so the statement
        ' relies on a period as the decimal separator; for example 12.5 is written as 12.5.
        strUpdate = strUpdate & "CurrencyType=" & CStr(lCurrencyType) & ","                          '币种类型
        strUpdate = strUpdate & "MBLWeightCount=" & CStr(dMBLWeightCount) & ","                      '件数
        strUpdate = strUpdate & "FeeUnitPrice=" & CStr(cFeeUnitPrice) & ","                      '报价单价
        ' Text values are wrapped in single quotes after passing through SB_FormatSQLString, in
        ' the same way for every string column.
        strUpdate = strUpdate & "OtherFeeNote='" & G_objService.SB_FormatSQLString(strOtherFeeNote) & "',"                        '其他杂费注释
        strUpdate = strUpdate & "OtherFeeTotal=" & CStr(cOtherFeeTotal) & ","                        '其他杂费合计
        strUpdate = strUpdate & "FreightPayType=" & CStr(lFreightPayType) & ","                      '运费支付类型
        strUpdate = strUpdate & "OtherPayType=" & CStr(lOtherPayType) & ","                         '其他费用支付类型
        strUpdate = strUpdate & "IATACode='" & G_objService.SB_FormatSQLString(strIATACode) & "',"                                    '国际航协代码
        strUpdate = strUpdate & "AirAccCode='" & G_objService.SB_FormatSQLString(strAirAccCode) & "',"                              '航空帐号代码
        strUpdate = strUpdate & "RateClass='" & G_objService.SB_FormatSQLString(strRateClass) & "',"                          '航空计费等级
        strUpdate = strUpdate & "PPWT='" & G_objService.SB_FormatSQLString(strPPWT) & "',"                              '预付重量
        strUpdate = strUpdate & "CCWT='" & G_objService.SB_FormatSQLString(strCCWT) & "',"                              '到付重量
        strUpdate = strUpdate & "PPValue='" & G_objService.SB_FormatSQLString(strPPValue) & "',"                           '预付声明价值费
        strUpdate = strUpdate & "CCValue='" & G_objService.SB_FormatSQLString(strCCValue) & "',"                           '到付声明价值费
        strUpdate = strUpdate & "PPTax='" & G_objService.SB_FormatSQLString(strPPTax) & "',"                             '预付税费
        strUpdate = strUpdate & "CCTax='" & G_objService.SB_FormatSQLString(strCCTax) & "',"                             '到付税费
        strUpdate = strUpdate & "PPAgent='" & G_objService.SB_FormatSQLString(strPPAgent) & "',"                           '预付杂费
        strUpdate = strUpdate & "CCAgent='" & G_objService.SB_FormatSQLString(strCCAgent) & "',"                           '到付杂费
        strUpdate = strUpdate & "PPCarrier='" & G_objService.SB_FormatSQLString(strPPCarrier) & "',"                       '预付承运人费用
        strUpdate = strUpdate & "CCCarrier='" & G_objService.SB_FormatSQLString(strCCCarrier) & "',"                       '到付承运人费用
        strUpdate = strUpdate & "PPTotal='" & G_objService.SB_FormatSQLString(strPPTotal) & "',"                           '预付合计
        strUpdate = strUpdate & "CCTotal='" & G_objService.SB_FormatSQLString(strCCTotal) & "',"                           '到付合计
        strUpdate = strUpdate & "ValueCarr='" & G_objService.SB_FormatSQLString(strValueCarr) & "',"                       '运传送值
        strUpdate = strUpdate & "ValueCust='" & G_objService.SB_FormatSQLString(strValueCust) & "',"                       '保险声明价值
        strUpdate = strUpdate & "ValueInsu='" & G_objService.SB_FormatSQLString(strValueInsu) & "',"                       '保险声明价值
        strUpdate = strUpdate & "To1='" & G_objService.SB_FormatSQLString(strTo1) & "',"                                  '第一站
        strUpdate = strUpdate & "By1='" & G_objService.SB_FormatSQLString(strBy1) & "',"                                  '提单承运人
        strUpdate = strUpdate & "To2='" & G_objService.SB_FormatSQLString(strTo2) & "',"                                  '第二站
        strUpdate = strUpdate & "By2='" & G_objService.SB_FormatSQLString(strBy2) & "'"                                  '第二承运人
        ' The WHERE clause uses the field and not a parameter. If OrderAirID were changed through
        ' its property, the update would target the other row.
        strUpdate = strUpdate & " Where OrderAirID=" & CStr(lOrderAirID)
        GetUpdateSQL = strUpdate
    End Function
    ''' <summary>
    ''' The column list and the value list each hold 29 entries in the same order, so adding a
    ''' column means adding it at the same position in both. OrderAirID is not listed because the
    ''' new key comes back through DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTemp As String

        strTemp = "Insert Into SvcOrderAir ("
        strTemp = strTemp & "CurrencyType,"          '币种类型
        strTemp = strTemp & "MBLWeightCount,"        '件数
        strTemp = strTemp & "FeeUnitPrice,"          '报价单价
        strTemp = strTemp & "OtherFeeNote,"          '其他杂费注释
        strTemp = strTemp & "OtherFeeTotal,"         '其他杂费合计
        strTemp = strTemp & "FreightPayType,"        '运费支付类型
        strTemp = strTemp & "OtherPayType,"          '其他费用支付类型
        strTemp = strTemp & "IATACode,"              '国际航协代码
        strTemp = strTemp & "AirAccCode,"            '航空帐号代码
        strTemp = strTemp & "RateClass,"             '航空计费等级
        strTemp = strTemp & "PPWT,"                  '预付重量
        strTemp = strTemp & "CCWT,"                  '到付重量
        strTemp = strTemp & "PPValue,"               '预付声明价值费
        strTemp = strTemp & "CCValue,"               '到付声明价值费
        strTemp = strTemp & "PPTax,"                 '预付税费
        strTemp = strTemp & "CCTax,"                 '到付税费
        strTemp = strTemp & "PPAgent,"               '预付杂费
        strTemp = strTemp & "CCAgent,"               '到付杂费
        strTemp = strTemp & "PPCarrier,"             '预付承运人费用
        strTemp = strTemp & "CCCarrier,"             '到付承运人费用
        strTemp = strTemp & "PPTotal,"               '预付合计
        strTemp = strTemp & "CCTotal,"               '到付合计
        strTemp = strTemp & "ValueCarr,"             '运传送值
        strTemp = strTemp & "ValueCust,"             '保险声明价值
        strTemp = strTemp & "ValueInsu,"             '保险声明价值
        strTemp = strTemp & "To1,"                   '第一站
        strTemp = strTemp & "By1,"                   '提单承运人
        strTemp = strTemp & "To2,"                   '第二站
        strTemp = strTemp & "By2"                    '第二承运人
        strTemp = strTemp & ") Values("
        ' Numeric values are written unquoted through CStr, with the same culture reliance as the
        ' UPDATE.
        strTemp = strTemp & CStr(lCurrencyType) & ","                         '币种类型
        strTemp = strTemp & CStr(dMBLWeightCount) & ","                       '件数
        strTemp = strTemp & CStr(cFeeUnitPrice) & ","                         '报价单价
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOtherFeeNote) & "',"                               '其他杂费注释
        strTemp = strTemp & CStr(cOtherFeeTotal) & ","                       '其他杂费合计
        strTemp = strTemp & CStr(lFreightPayType) & ","                       '运费支付类型
        strTemp = strTemp & CStr(lOtherPayType) & ","                       '其他费用支付类型
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strIATACode) & "',"                              '国际航协代码
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strAirAccCode) & "',"                                  '航空帐号代码
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strRateClass) & "',"                                  '航空计费等级
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPPWT) & "',"                                    '预付重量
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCCWT) & "',"                                    '到付重量
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPPValue) & "',"                                 '预付声明价值费
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCCValue) & "',"                                 '到付声明价值费
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPPTax) & "',"                                   '预付税费
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCCTax) & "',"                                   '到付税费
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPPAgent) & "',"                                 '预付杂费
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCCAgent) & "',"                                 '到付杂费
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPPCarrier) & "',"                                '预付承运人费用
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCCCarrier) & "',"                              '到付承运人费用
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPPTotal) & "',"                                 '预付合计
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCCTotal) & "',"                                 '到付合计
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strValueCarr) & "',"                              '运传送值
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strValueCust) & "',"                              '保险声明价值-客户
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strValueInsu) & "',"                              '保险声明价值-保险
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strTo1) & "',"                                    '第一站
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strBy1) & "',"                                    '提单承运人
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strTo2) & "',"                                    '第二站
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strBy2) & "'"                                    '第二承运人
        strTemp = strTemp & ")"

        GetInsertSQL = strTemp
    End Function
    ''' <summary>
    ''' Resets the record to defaults, sets the status to New and the ID to -1. With bCopy True the
    ''' currency, both pay types, the IATA code, the air account code and the rate class are kept.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)                    '缺省数据初始化
        ' bCopy is ByRef but is only read here, so the caller's variable is never changed.
        If bCopy = False Then
            '备忘:数据定义在装载数据的地方3-1
            lCurrencyType = 0                 '币种类型

            lFreightPayType = 0               '运费支付类型
            lOtherPayType = 0                 '其他费用支付类型
            strIATACode = ""                    '国际航协代码
            strAirAccCode = ""                  '航空帐号代码
            strRateClass = ""                  '航空计费等级
        End If
        ' Every path through this sub leaves a detached new record, which is why LoadFromDB and
        ' Delete can use it to reset the object.
        lObjStatus = SysObjStatusConstants.SysStatusNew
        lOrderAirID = -1
        strOtherFeeNote = ""                '其他杂费注释
        cOtherFeeTotal = 0                '其他杂费合计
        dMBLWeightCount = 0.00             '件数
        cFeeUnitPrice = 0.00                '报价单价
        ' These printed defaults, "AS ARRANGE", "N.V.D" and "N.C.V", are what a blank record saves
        ' unless they are overwritten.
        strPPWT = "AS ARRANGE"                       '预付重量
        strCCWT = ""                       '到付重量
        strPPValue = ""                    '预付声明价值费
        strCCValue = ""                    '到付声明价值费
        strPPTax = ""                      '预付税费
        strCCTax = ""                      '到付税费
        strPPAgent = "AS ARRANGE"                    '预付杂费
        strCCAgent = ""                    '到付杂费
        strPPCarrier = ""                  '预付承运人费用
        strCCCarrier = ""                  '到付承运人费用
        strPPTotal = "AS ARRANGE"                    '预付合计
        strCCTotal = ""                    '到付合计
        strValueCarr = "N.V.D"                  '运传送值
        strValueCust = "N.C.V"                  '保险声明价值
        strValueInsu = ""                  '保险声明价值
        strTo1 = ""                        '第一站
        strBy1 = ""                        '提单承运人
        strTo2 = ""                        '第二站
        strBy2 = ""                        '第二承运人
    End Sub
    ''' <summary>
    ''' This is the constructor's single initialisation step, kept apart from the public ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only a loaded object moves to Chg. A New object stays New, so it is still inserted, and the
    ''' Chg and Delete states are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysStatusNew

            Case SysObjStatusConstants.SysStatusChg

            Case SysObjStatusConstants.SysStatusLoad
                lObjStatus = SysObjStatusConstants.SysStatusChg
            Case SysObjStatusConstants.SysStatusDelete

        End Select
    End Sub
    ''' <summary>
    ''' Fills the rate class and fee unit price for a bill from the current weight count, then
    ''' rebuilds the other fees for the same bill. Fields are written directly, so the status is not
    ''' moved to changed by this call.
    ''' </summary>
    Public Sub CaculateRateClass(ByVal lOrderBillID As Int32)
        Dim cUnitPrice As Double
        ' cUnitPrice starts at 0 and is copied into the fee unit price afterwards, so it stays 0
        ' unless SV_GetAirRateClass sets it through the argument.
        strRateClass = G_objService.SV_GetAirRateClass(lOrderBillID, dMBLWeightCount, cUnitPrice)
        Me.cFeeUnitPrice = cUnitPrice
        ' This call runs after the rate lookup and uses the same bill ID and weight count.
        CaculateOtherFee(lOrderBillID)
    End Sub

    ''' <summary>
    ''' Reparses a fee note that has one fee per line and recomputes OtherFeeTotal. A line whose
    ''' amount ends in "*" holds a per-unit price, which is replaced by that price times the weight
    ''' count.
    ''' </summary>
    Private Sub CvtNoteToItem(ByVal strOtherFee As String)
        Dim lTemp As Int32
        Dim dUnitPrice As Double
        Dim strNewNote As String = ""
        Dim strLine, strTmp, strItem As String, dSumFee As Double
        strTmp = strOtherFee
        ' Only lines ending in CRLF are processed, so a final line with no CRLF is dropped from
        ' both the new note and the total.
        Do While InStr(strTmp, vbCrLf) >= 1
            lTemp = InStr(strTmp, vbCrLf)
            strLine = Left(strTmp, lTemp - 1)
            ' The consumed line and its two-character CRLF are removed from the rest of the text.
            strTmp = Right(strTmp, Len(strTmp) - lTemp - 1)
            ' The amount is everything after the first space. If a line has no space, InStr
            ' returns 0 and the whole line is used as the amount.
            strItem = Right(strLine, Len(strLine) - InStr(strLine, " "))
            If InStr(1, strItem, "*") > 0 Then  '如果带"*"将合计再花成单价与单位运算后再算合计值
                ' Only the last character is removed, so the "*" is expected at the end. For "AWB
                ' 12.5*" with a weight count of 3 the amount is 12.5 × 3 = 37.5, the line becomes
                ' "AWB 37.5", and 37.5 is added to the total.
                dUnitPrice = CDbl(Format(Val(Left(strItem, Len(strItem) - 1)) * Me.dMBLWeightCount, "0.00"))
                strNewNote = strNewNote & Replace(strLine, strItem, CStr(dUnitPrice), , , vbBinaryCompare) & vbCrLf
            Else
                ' Val reads only the leading numeric part and stops at the first character that
                ' cannot belong to a number, so "1,234.00" gives 1 and text with no number gives
                ' 0.
                dUnitPrice = Val(strItem)
                strNewNote = strNewNote & strLine & vbCrLf
            End If
            dSumFee = dSumFee + dUnitPrice
        Loop
        ' The note and total are overwritten directly, so the status does not change.
        strOtherFeeNote = strNewNote
        cOtherFeeTotal = dSumFee
    End Sub

    ''' <summary>
    ''' Rebuilds the other-fee note and total for a bill from the fee table, taking each fee either
    ''' as a flat amount or as a price scaled by the weight count.
    ''' </summary>
    Private Sub CaculateOtherFee(ByVal lOBLID As Int32)
        Dim strSQL As String
        Dim rsRes As Recordset
        Dim cUnitPrice As Decimal     '这个单价已经乘过件数了
        ' A bill ID of zero or below exits before any query, so the current note and total stay as
        ' they are.
        If lOBLID <= 0 Then Exit Sub
        strSQL = "Select TsInputFee.Note,TsInputFee.UnitPrice,TsInputFee.UnitType,TsInputFee.CurrencyType"
        strSQL = strSQL & " From TsInputFee,SvcOrderBill,SvcOrderPort,TsMBLAirFee,MTPort,MTCountry,MTFeeType"
        strSQL = strSQL & " Where SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        strSQL = strSQL & " And SvcOrderPort.DeliveryPortNo=MTPort.PortNo"
        strSQL = strSQL & " And MTPort.CountryNo = MTCountry.CountryNo"
        strSQL = strSQL & " And MTCountry.AreaTypeIdx = TsMBLAirFee.AreaTypeIdx"
        strSQL = strSQL & " And TsMBLAirFee.IATAFeeGrpNo = TsInputFee.FeeGroupNo"
        ' "*=" is the old Transact-SQL outer-join operator. It keeps TsInputFee rows that have no
        ' matching MTFeeType.
        strSQL = strSQL & " And TsInputFee.FeeTypeNo*=MTFeeType.FeeTypeNo"
        strSQL = strSQL & " And TsMBLAirFee.CarrierNo=SvcOrderBill.CarrierNo"
        strSQL = strSQL & " And (SvcOrderBill.OrderBillID=" & CStr(lOBLID) & ")"
        rsRes = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When no fees match, the existing note and total are kept rather than cleared.
        If rsRes.EOF Then
            rsRes.Close()
            Exit Sub
        End If
        ' The note and total are reset only once at least one fee row exists, and then rebuilt
        ' from those rows.
        strOtherFeeNote = ""
        cOtherFeeTotal = 0

        Do While Not rsRes.EOF
            ' A unit type of 3 takes the price as the whole amount. Every other unit type
            ' multiplies it by the weight count, so a price of 2.5 at 4 units gives 10.
            If G_objService.SB_MyVal(rsRes.Fields("UnitType").Value) = 3 Then
                cUnitPrice = G_objService.SB_MyVal(rsRes.Fields("UnitPrice").Value)
            Else
                cUnitPrice = G_objService.SB_MyVal(rsRes.Fields("UnitPrice").Value) * dMBLWeightCount
            End If

            ' Int rounds down to whole cents. For example, 8.3325 becomes Int(833.25) / 100 =
            ' 8.33.
            cUnitPrice = Int(cUnitPrice * 100) / 100
            cOtherFeeTotal = cOtherFeeTotal + cUnitPrice
            ' Each line is the note text passed through SB_GetStringFixLength with 5 and True,
            ' followed by the amount formatted as "###,###,###.00", so 1234.5 prints as "1,234.50"
            ' and 0.5 as ".50". The line ends with CRLF, which is the form CvtNoteToItem splits
            ' on.
            strOtherFeeNote = strOtherFeeNote & G_objService.SB_GetStringFixLength(G_objService.SB_MyTrim(rsRes.Fields("Note").Value), 5, True) & Format(cUnitPrice, "###,###,###.00") & vbCrLf
            rsRes.MoveNext
        Loop
        rsRes.Close()
    End Sub
End Class
