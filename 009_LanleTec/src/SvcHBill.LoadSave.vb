' Loads, copies, saves and deletes one SvcHBill row, keyed by lHBillID, and exposes its columns as
' change-tracked properties. lObjStatus drives persistence: SaveToDB inserts when it is ObjReady,
' updates when it is ObjChanged and does nothing when it is ObjLoaded. LoadFromDB and Delete read
' the row through LoadDataFromDB, and CopyFromDB reuses a load but then detaches the key so the
' next save inserts a new row. Every property setter calls ChangeObjStatus only when the new value
' differs from the stored one. Failures return False and append to strErrorMsg, which none of
' these methods resets.
Imports ADODB

Partial Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Fills this object from the row whose HBillID is lKey and marks it ObjLoaded. Passing nothing
    ''' or a negative key reloads the current lHBillID. On any failure the fields are wiped through
    ''' ClearData(False) before returning False.
    ''' </summary>
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean

        ' Any runtime error raised from here on, including one inside LoadDataFromDB or the
        ' connection check, jumps to L1, so a failed load always ends with cleared data.
        On Error GoTo L1

        ' The key resolves in two steps: an explicit non-negative key wins, otherwise the current
        ' id is used. For example, LoadFromDB() with lHBillID = 42 reloads 42. On a new object
        ' where both are negative, it returns False here without touching the data or strErrorMsg.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then Return False

        Dim bolRet As Boolean = False
        ' The connection is checked before any read, so an offline call ends at L1 with the
        ' no-connection message instead of reaching LoadDataFromDB.
        If G_objService.DB_IsConnect() Then
            ' lHBillID is assigned only after LoadDataFromDB succeeds, so a failed load never
            ' leaves the object claiming a key whose data it does not hold.
            If LoadDataFromDB(lKey) Then
                lHBillID = lKey
                bolRet = True
            Else
                ' A false return from LoadDataFromDB adds no message of its own here, so the text
                ' that reaches the caller is whatever strErrorMsg already held plus any current
                ' runtime error text.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only the success path reaches this line, because every failure branch jumps over it to
        ' L1. ObjLoaded is what lets SaveToDB skip the write and CopyFromDB skip the reload.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
        Return bolRet

' The shared failure exit wipes the fields, then appends the current runtime error description, if
' any, to strErrorMsg. Because the message is appended rather than assigned, text from earlier
' failures stays in front unless the caller clears it.
L1:
        Me.ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Makes this object a fresh, unsaved copy of row lKey: it loads the row if needed, then drops
    ''' the key and sets ObjReady so the next SaveToDB inserts a new row. This method has no error
    ''' trap of its own and relies on LoadFromDB's. Example: with row 42 loaded, CopyFromDB() gives
    ''' lHBillID = -1 and ObjReady, and a following SaveToDB stores a new row whose id comes from
    ''' DB_GetInsertID.
    ''' </summary>
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean

        ' The key is resolved the same way as in LoadFromDB, so a negative key on an object with
        ' no id returns False with no message.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lHBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded Then
            ' -1 is the same "no key" value that the key checks in this file treat as absent, so
            ' later calls without an explicit key will not act on the source row.
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjReady
            Return True
        ElseIf LoadFromDB(lKey) Then
            lHBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjReady
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes pending state to the database based on lObjStatus and returns True when the row is
    ''' stored or nothing needed storing. Unlike LoadFromDB, a failure here does not clear the
    ''' fields, so the user's edits survive for a retry.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        ' Runtime errors during SQL building or execution land in L1, which appends the error text
        ' and returns False without changing lObjStatus.
        On Error GoTo L1

        Dim bolRet As Boolean
        Dim strSQL As String
        ' The connection is required even for the ObjLoaded case, so a saved, unchanged object
        ' still returns False when offline.
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjReady
                    ' A new object is inserted. DB_GetInsertID runs the INSERT built from the
                    ' current fields and returns the new key.
                    strSQL = GetInsertSQL()
                    ' lHBillID is assigned before it is checked. After a failed insert it
                    ' therefore holds the returned value, zero or less, and the status stays
                    ' ObjReady, so a retry takes this branch again and attempts a fresh insert.
                    lHBillID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive id counts as success, so a returned 0 is treated the same as
                    ' an error.
                    If lHBillID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                        bolRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
                    ' An edited object is updated through GetUpdateSQL. After success it returns
                    ' to ObjLoaded, so repeated saves without further edits do no further writes.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                        bolRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                    ' Nothing has changed since the last load or save, so the call succeeds
                    ' without touching the database.
                    bolRet = True
                ' Any other status value is rejected with a state error, so an object must be
                ' ObjReady, ObjChanged or ObjLoaded before it can be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bolRet

' Like the other handlers, this appends rather than assigns, so the fixed message set just before
' the jump comes first, followed by any runtime error text.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Deletes the row with key lKey, defaulting to the current lHBillID, and on success leaves the
    ''' object cleared and ObjReady. The row is read first, so a key with no loadable row fails
    ''' before any DELETE is sent.
    ''' </summary>
    Public Function Delete(Optional lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim strSQL As String
        Dim bolReturn As Boolean
        ' Key resolution matches LoadFromDB, but here a missing key sets a prompt message. That
        ' message is assigned rather than appended, so earlier text is replaced.
        If lKey < 0 Then lKey = lHBillID
        If lKey < 0 Then
            bolReturn = False
            strErrorMsg = "请输入编号!"
            Return bolReturn
        End If
        ' LoadDataFromDB is called directly, not LoadFromDB, so a failed read does not run
        ' ClearData. The fixed message is assigned and replaces any earlier strErrorMsg text.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' From here on the object carries the key being deleted. If the DELETE later fails,
        ' lHBillID stays at lKey and the freshly loaded fields remain in place.
        lHBillID = lKey
        ' The connection check comes after the read, so an earlier read failure is reported with
        ' the load message rather than the connection message.
        If G_objService.DB_IsConnect() Then

            ' lKey is an Integer, so the concatenated text is always a plain number. For example,
            ' key 42 gives "Delete From SvcHBill Where HBillID= 42".
            strSQL = "Delete From SvcHBill Where HBillID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ObjReady after a successful delete means a following SaveToDB would take the
                ' insert branch rather than update a row that no longer exists.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjReady
                bolReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bolReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' ClearData is reached only after a successful delete. Failure paths jump to L1, which,
        ' unlike LoadFromDB's handler, keeps the loaded fields.
        ClearData(False)
        Return bolReturn

' This handler keeps the loaded data and the assigned lHBillID. It only appends the runtime error
' text, if any, and returns False.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

#Region "Property"

    ''' <summary>
    ''' Every property in this region follows one pattern: the getter returns the backing field, and
    ''' the setter stores the value and calls ChangeObjStatus only when it differs. Assigning the
    ''' current value again therefore never reaches ChangeObjStatus. For String properties, VB's
    ''' &lt;&gt; treats Nothing and "" as equal, so setting "" on a field holding Nothing counts as
    ''' no change.
    ''' </summary>
    Public Property ShipperNo() As String
        Get
            Return strShipperNo
        End Get
        Set(ByVal value As String)
            ' The comparison uses VB string rules, so any difference, including case or trailing
            ' spaces under binary comparison, counts as a change and reaches ChangeObjStatus.
            If strShipperNo <> value Then
                strShipperNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal value As String)
            If strCustomerName <> value Then
                strCustomerName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal value As String)
            If strCustomerNo <> value Then
                strCustomerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DSVPIC() As String
        Get
            Return strDSVPIC
        End Get
        Set(ByVal value As String)
            If strDSVPIC <> value Then
                strDSVPIC = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentName() As String
        Get
            Return strAgentName
        End Get
        Set(ByVal value As String)
            If strAgentName <> value Then
                strAgentName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal value As String)
            If strAgentNo <> value Then
                strAgentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReservationPersonName() As String
        Get
            Return strReservationPersonName
        End Get
        Set(ByVal value As String)
            If strReservationPersonName <> value Then
                strReservationPersonName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail() As String
        Get
            Return strEMail
        End Get
        Set(ByVal value As String)
            If strEMail <> value Then
                strEMail = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer flag properties compare by value, so writing the same flag number twice, for example
    ''' 1 then 1, triggers ChangeObjStatus only once.
    ''' </summary>
    Public Property ReservationFlag() As Integer
        Get
            Return lReservationFlag
        End Get
        Set(ByVal value As Integer)
            If lReservationFlag <> value Then
                lReservationFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChangeDocFlag() As Integer
        Get
            Return lChangeDocFlag
        End Get
        Set(ByVal value As Integer)
            If lChangeDocFlag <> value Then
                lChangeDocFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChangeDocPersonNo() As String
        Get
            Return strChangeDocPersonNo
        End Get
        Set(ByVal value As String)
            If strChangeDocPersonNo <> value Then
                strChangeDocPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AppKPFlag() As Integer
        Get
            Return lAppKPFlag
        End Get
        Set(ByVal value As Integer)
            If lAppKPFlag <> value Then
                lAppKPFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date properties compare the full date and time, so a value that differs only in its time of
    ''' day still counts as a change and reaches ChangeObjStatus.
    ''' </summary>
    Public Property AppKPDate() As Date
        Get
            Return dtAppKPDate
        End Get
        Set(ByVal value As Date)
            If dtAppKPDate <> value Then
                dtAppKPDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AppKPName() As String
        Get
            Return strAppKPName
        End Get
        Set(ByVal value As String)
            If strAppKPName <> value Then
                strAppKPName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property KPFlag() As Integer
        Get
            Return lKPFlag
        End Get
        Set(ByVal value As Integer)
            If lKPFlag <> value Then
                lKPFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property KPDate() As Date
        Get
            Return dtKPDate
        End Get
        Set(ByVal value As Date)
            If dtKPDate <> value Then
                dtKPDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property KPPersonNo() As String
        Get
            Return strKPPersonNo
        End Get
        Set(ByVal value As String)
            If strKPPersonNo <> value Then
                strKPPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChkAccFlag() As Integer
        Get
            Return lChkAccFlag
        End Get
        Set(ByVal value As Integer)
            If lChkAccFlag <> value Then
                lChkAccFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChkAccDate() As Date
        Get
            Return dtChkAccDate
        End Get
        Set(ByVal value As Date)
            If dtChkAccDate <> value Then
                dtChkAccDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChkAccPersonNo() As String
        Get
            Return strChkAccPersonNo
        End Get
        Set(ByVal value As String)
            If strChkAccPersonNo <> value Then
                strChkAccPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OPFeeFlag() As Integer
        Get
            Return lOPFeeFlag
        End Get
        Set(ByVal value As Integer)
            If lOPFeeFlag <> value Then
                lOPFeeFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison is by numeric value, so setting 10.00 when 10.0 is stored is not a change
    ''' and does not call ChangeObjStatus, even though the scale differs.
    ''' </summary>
    Public Property ChgFeeAmount() As Decimal
        Get
            Return cChgFeeAmount
        End Get
        Set(ByVal value As Decimal)
            If cChgFeeAmount <> value Then
                cChgFeeAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllowInvoFlag() As Integer
        Get
            Return lAllowInvoFlag
        End Get
        Set(ByVal value As Integer)
            If lAllowInvoFlag <> value Then
                lAllowInvoFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllowInvoDate() As Date
        Get
            Return dtAllowInvoDate
        End Get
        Set(ByVal value As Date)
            If dtAllowInvoDate <> value Then
                dtAllowInvoDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllowInvoPersonNo() As String
        Get
            Return strAllowInvoPersonNo
        End Get
        Set(ByVal value As String)
            If strAllowInvoPersonNo <> value Then
                strAllowInvoPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusBLCode() As String
        Get
            Return strCusBLCode
        End Get
        Set(ByVal value As String)
            If strCusBLCode <> value Then
                strCusBLCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllowOrderFlag() As Integer
        Get
            Return lAllowOrderFlag
        End Get
        Set(ByVal value As Integer)
            If lAllowOrderFlag <> value Then
                lAllowOrderFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllowOrderDate() As Date
        Get
            Return dtAllowOrderDate
        End Get
        Set(ByVal value As Date)
            If dtAllowOrderDate <> value Then
                dtAllowOrderDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllowOrderPersonNo() As String
        Get
            Return strAllowOrderPersonNo
        End Get
        Set(ByVal value As String)
            If strAllowOrderPersonNo <> value Then
                strAllowOrderPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIngFlag() As Integer
        Get
            Return lOrderIngFlag
        End Get
        Set(ByVal value As Integer)
            If lOrderIngFlag <> value Then
                lOrderIngFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIngDate() As Date
        Get
            Return dtOrderIngDate
        End Get
        Set(ByVal value As Date)
            If dtOrderIngDate <> value Then
                dtOrderIngDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIngPersonNo() As String
        Get
            Return strOrderIngPersonNo
        End Get
        Set(ByVal value As String)
            If strOrderIngPersonNo <> value Then
                strOrderIngPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoIngFlag() As Integer
        Get
            Return lInvoIngFlag
        End Get
        Set(ByVal value As Integer)
            If lInvoIngFlag <> value Then
                lInvoIngFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoIngDate() As Date
        Get
            Return dtInvoIngDate
        End Get
        Set(ByVal value As Date)
            If dtInvoIngDate <> value Then
                dtInvoIngDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoIngPersonNo() As String
        Get
            Return strInvoIngPersonNo
        End Get
        Set(ByVal value As String)
            If strInvoIngPersonNo <> value Then
                strInvoIngPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JobOperator() As String
        Get
            Return strJobOperator
        End Get
        Set(ByVal value As String)
            If strJobOperator <> value Then
                strJobOperator = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property is typed Integer, unlike CNRemarks2, which is a String. Callers must pass a
    ''' number, and the change check compares numerically.
    ''' </summary>
    Public Property CNRemarks1() As Integer
        Get
            Return lCNRemarks1
        End Get
        Set(ByVal value As Integer)
            If lCNRemarks1 <> value Then
                lCNRemarks1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Channel() As Integer
        Get
            Return lChannel
        End Get
        Set(ByVal value As Integer)
            If lChannel <> value Then
                lChannel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsolID() As String
        Get
            Return strConsolID
        End Get
        Set(ByVal value As String)
            If strConsolID <> value Then
                strConsolID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is a plain change-tracked string, set independently of ShipperNo and FullNameShipperNo.
    ''' No setter in this region keeps related fields in step with each other.
    ''' </summary>
    Public Property FullNameShipperName() As String
        Get
            Return strFullNameShipperName
        End Get
        Set(ByVal value As String)
            If strFullNameShipperName <> value Then
                strFullNameShipperName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FullNameShipperNo() As String
        Get
            Return strFullNameShipperNo
        End Get
        Set(ByVal value As String)
            If strFullNameShipperNo <> value Then
                strFullNameShipperNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CNRemarks2() As String
        Get
            Return strCNRemarks2
        End Get
        Set(ByVal value As String)
            If strCNRemarks2 <> value Then
                strCNRemarks2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnFlag() As Integer
        Get
            Return lReturnFlag
        End Get
        Set(ByVal value As Integer)
            If lReturnFlag <> value Then
                lReturnFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnDate() As Date
        Get
            Return dtReturnDate
        End Get
        Set(ByVal value As Date)
            If dtReturnDate <> value Then
                dtReturnDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReturnPersonNo() As String
        Get
            Return strReturnPersonNo
        End Get
        Set(ByVal value As String)
            If strReturnPersonNo <> value Then
                strReturnPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReservationPersonNo() As String
        Get
            Return strReservationPersonNo
        End Get
        Set(ByVal value As String)
            If strReservationPersonNo <> value Then
                strReservationPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrivalNoticePersonNo() As String
        Get
            Return strArrivalNoticePersonNo
        End Get
        Set(ByVal value As String)
            If strArrivalNoticePersonNo <> value Then
                strArrivalNoticePersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MailCount is stored exactly as given. The setter applies no range check, so zero or negative
    ''' counts are accepted and tracked like any other change.
    ''' </summary>
    Public Property MailCount() As Integer
        Get
            Return lMailCount
        End Get
        Set(ByVal value As Integer)
            If lMailCount <> value Then
                lMailCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MatchFlag() As Integer
        Get
            Return lMatchFlag
        End Get
        Set(ByVal value As Integer)
            If lMatchFlag <> value Then
                lMatchFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MatchDate() As Date
        Get
            Return dtMatchDate
        End Get
        Set(ByVal value As Date)
            If dtMatchDate <> value Then
                dtMatchDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MatchPersonNo() As String
        Get
            Return strMatchPersonNo
        End Get
        Set(ByVal value As String)
            If strMatchPersonNo <> value Then
                strMatchPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JOBOperDate() As Date
        Get
            Return dtJOBOperDate
        End Get
        Set(ByVal value As Date)
            If dtJOBOperDate <> value Then
                dtJOBOperDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusMLCode() As String
        Get
            Return strCusMLCode
        End Get
        Set(ByVal value As String)
            If strCusMLCode <> value Then
                strCusMLCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipCompanyNo() As String
        Get
            Return strShipCompanyNo
        End Get
        Set(ByVal value As String)
            If strShipCompanyNo <> value Then
                strShipCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HPayWayNo() As Integer
        Get
            Return lHPayWayNo
        End Get
        Set(ByVal value As Integer)
            If lHPayWayNo <> value Then
                lHPayWayNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' HbillPort is an Integer column, so the change check compares port numbers, not text.
    ''' </summary>
    Public Property HbillPort() As Integer
        Get
            Return lHbillPort
        End Get
        Set(ByVal value As Integer)
            If lHbillPort <> value Then
                lHbillPort = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContractNo() As String
        Get
            Return strContractNo
        End Get
        Set(ByVal value As String)
            If strContractNo <> value Then
                strContractNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HTradeCorpNo() As String
        Get
            Return strHTradeCorpNo
        End Get
        Set(ByVal value As String)
            If strHTradeCorpNo <> value Then
                strHTradeCorpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOwnCorpNo() As String
        Get
            Return strHOwnCorpNo
        End Get
        Set(ByVal value As String)
            If strHOwnCorpNo <> value Then
                strHOwnCorpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HAgentNo() As String
        Get
            Return strHAgentNo
        End Get
        Set(ByVal value As String)
            If strHAgentNo <> value Then
                strHAgentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCorpNo() As String
        Get
            Return strDestCorpNo
        End Get
        Set(ByVal value As String)
            If strDestCorpNo <> value Then
                strDestCorpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HTransTeam() As String
        Get
            Return strHTransTeam
        End Get
        Set(ByVal value As String)
            If strHTransTeam <> value Then
                strHTransTeam = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HPreferential() As Integer
        Get
            Return lHPreferential
        End Get
        Set(ByVal value As Integer)
            If lHPreferential <> value Then
                lHPreferential = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HTradeModeNo() As String
        Get
            Return strHTradeModeNo
        End Get
        Set(ByVal value As String)
            If strHTradeModeNo <> value Then
                strHTradeModeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HCutModeNo() As String
        Get
            Return strHCutModeNo
        End Get
        Set(ByVal value As String)
            If strHCutModeNo <> value Then
                strHCutModeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HOriginCode() As String
        Get
            Return strHOriginCode
        End Get
        Set(ByVal value As String)
            If strHOriginCode <> value Then
                strHOriginCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HTxtBLDate() As Date
        Get
            Return dtHTxtBLDate
        End Get
        Set(ByVal value As Date)
            If dtHTxtBLDate <> value Then
                dtHTxtBLDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' JoabBox holds an Integer while JoabBoxCheck holds a String. The two are tracked separately,
    ''' and setting one never changes the other.
    ''' </summary>
    Public Property JoabBox() As Integer
        Get
            Return lJoabBox
        End Get
        Set(ByVal value As Integer)
            If lJoabBox <> value Then
                lJoabBox = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JoabBoxCheck() As String
        Get
            Return strJoabBoxCheck
        End Get
        Set(ByVal value As String)
            If strJoabBoxCheck <> value Then
                strJoabBoxCheck = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CosetAddress() As String
        Get
            Return strCosetAddress
        End Get
        Set(ByVal value As String)
            If strCosetAddress <> value Then
                strCosetAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CosetDate() As Date
        Get
            Return dtCosetDate
        End Get
        Set(ByVal value As Date)
            If dtCosetDate <> value Then
                dtCosetDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Date property is never empty; it always holds some date, which is stored and compared
    ''' exactly like the other Date properties.
    ''' </summary>
    Public Property CancelDate() As Date
        Get
            Return dtCancelDate
        End Get
        Set(ByVal value As Date)
            If dtCancelDate <> value Then
                dtCancelDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AvoidBoxDate() As Date
        Get
            Return dtAvoidBoxDate
        End Get
        Set(ByVal value As Date)
            If dtAvoidBoxDate <> value Then
                dtAvoidBoxDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeAreadNo() As String
        Get
            Return strTradeAreadNo
        End Get
        Set(ByVal value As String)
            If strTradeAreadNo <> value Then
                strTradeAreadNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeCountryNo() As String
        Get
            Return strTradeCountryNo
        End Get
        Set(ByVal value As String)
            If strTradeCountryNo <> value Then
                strTradeCountryNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SigningDate() As Date
        Get
            Return dtSigningDate
        End Get
        Set(ByVal value As Date)
            If dtSigningDate <> value Then
                dtSigningDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal value As String)
            If strPackageNo <> value Then
                strPackageNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FreeDateType() As Integer
        Get
            Return lFreeDateType
        End Get
        Set(ByVal value As Integer)
            If lFreeDateType <> value Then
                lFreeDateType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HbBusinessType() As Integer
        Get
            Return lHbBusinessType
        End Get
        Set(ByVal value As Integer)
            If lHbBusinessType <> value Then
                lHbBusinessType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderSDFlag() As Integer
        Get
            Return lOrderSDFlag
        End Get
        Set(ByVal value As Integer)
            If lOrderSDFlag <> value Then
                lOrderSDFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSDFlag() As Integer
        Get
            Return lMTSDFlag
        End Get
        Set(ByVal value As Integer)
            If lMTSDFlag <> value Then
                lMTSDFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The last tracked flag ends the region. Any column added to this class needs the same
    ''' compare-then-ChangeObjStatus setter, or edits to it will not move the object off ObjLoaded
    ''' and SaveToDB will skip them.
    ''' </summary>
    Public Property TrkConSDFlag() As Integer
        Get
            Return lTrkConSDFlag
        End Get
        Set(ByVal value As Integer)
            If lTrkConSDFlag <> value Then
                lTrkConSDFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property


#End Region

End Class
