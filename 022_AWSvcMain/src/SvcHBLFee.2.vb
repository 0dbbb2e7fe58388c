' Maps one row of the SvcHBLFee table onto an object holding fee fields, and tracks whether the
' object is New, Modify or Saved. SaveToDB uses that status to choose between an insert, an
' update, or no work. SetService must first hand in a connected SysServer, because every query
' goes through G_objService. Property setters move a Saved object to Modify. LoadFromDB fills the
' fields and marks them Saved, CopyFromDB turns a loaded row into an unsaved copy, and Delete
' removes a row and resets the object. Failures return False and leave their text in ErrorMessage
' instead of raising.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst


Public Class SvcHBLFee
Inherits SysBaseCargo

#Region "Define Variable"

    ''' <summary>
    ''' Lifecycle state: New after construction, ClearData or Delete; Saved after a load or save;
    ''' Modify once a setter changes a field while Saved.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Set by the branch that fails, then extended with runtime error text at the error labels;
    ''' callers read it through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, with -1 meaning no row. After an insert it takes the value returned by
    ''' DB_GetInsertID, and updates use it in their WHERE clause.
    ''' </summary>
    Private lHBLFeeID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strFeeTypeNo As String
    Private strFeeTypeName As String
    Private cFeeAmount As Decimal
    Private lCurrencyType As Integer
    Private lUnitType As Integer
    Private lPerType As Integer
    Private cUnitPrice As Decimal
    Private cUnit As Decimal
    Private lFeePayType As Integer

#End Region

    ''' <summary>
    ''' Keeps objSvc only when it reports a live connection; otherwise returns False and leaves the
    ''' previous G_objService in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#Region "Property"

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Lets a caller force a state, for example Status_Modify to force an update. A status outside
    ''' New, Modify and Saved makes SaveToDB fail through its Case Else.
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
    ''' Unlike the data setters, this one skips ChangeObjStatus, so changing only the ID does not
    ''' mark a Saved object as modified.
    ''' </summary>
    Public Property HBLFeeID() As Integer
        Get
            Return lHBLFeeID
        End Get
        Set(ByVal Value As Integer)
            lHBLFeeID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value leaves the status alone. A real change on a Saved object
            ' turns it into Modify, and the other data setters below follow the same pattern.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeName() As String
        Get
            Return strFeeTypeName
        End Get
        Set(ByVal Value As String)
            If strFeeTypeName <> Value Then
                strFeeTypeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount <> Value Then
                cFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PerType() As Integer
        Get
            Return lPerType
        End Get
        Set(ByVal Value As Integer)
            If lPerType <> Value Then
                lPerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Unit() As Decimal
        Get
            Return cUnit
        End Get
        Set(ByVal Value As Decimal)
            If cUnit <> Value Then
                cUnit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeePayType() As Integer
        Get
            Return lFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lFeePayType <> Value Then
                lFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "Public Method"

    ''' <summary>
    ''' With the default -1, lKey falls back to the current HBLFeeID. For a fresh object both are
    ''' -1, so it returns False at once and touches neither the fields nor ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bolReturn As Boolean

        If lKey < 0 Then
            lKey = lHBLFeeID
        End If

        If lKey < 0 Then
            Return False
        End If

        bolReturn = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The ID is taken only after the row was found and read, so a failed load cannot
                ' leave the new key paired with old fields.
                lHBLFeeID = lKey
                bolReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marking the object Saved here is what lets a later setter call flip it to Modify and
        ' send SaveToDB down the update path.
        lObjStatus = SysObjStatusConstants.Status_Saved
        Return bolReturn

' Reached by GoTo or by any runtime error. ClearData wipes the partly filled fields and resets the
' ID to -1 and the status to New.
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lHBLFeeID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' Fast path with no reload. The ID is dropped as below; the insert sets the new one.
        If lKey = lHBLFeeID And lObjStatus = SysObjStatusConstants.Status_Saved Then
            lHBLFeeID = -1
            lObjStatus = SysObjStatusConstants.Status_New
            Return True
        End If

        ' When the load fails, LoadFromDB has already cleared the fields and written ErrorMessage,
        ' so only the False is passed on.
        If LoadFromDB(lKey) = False Then
            Return False
        Else
            ' With ID -1 and status New, the next SaveToDB inserts these values as a new row and
            ' leaves the source row untouched.
            lHBLFeeID = -1
            lObjStatus = SysObjStatusConstants.Status_New
            Return True
        End If
    End Function

    ''' <summary>
    ''' Example: load row 5 (Saved), then set FeeAmount from 80 to 100 (Modify). SaveToDB then runs
    ''' an UPDATE with WHERE HBLFeeID=5 and returns the object to Saved; a second call just returns
    ''' True.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bolReturn As Boolean

        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Status_New
                    strSQL = GetInsertSQL()

                    ' The returned key overwrites lHBLFeeID even when it is 0 or negative, and any
                    ' such value is treated as a failed insert.
                    lHBLFeeID = G_objService.DB_GetInsertID(strSQL, False)

                    If lHBLFeeID > 0 Then
                        lObjStatus = SysObjStatusConstants.Status_Saved
                        bolReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                ' The update targets lHBLFeeID, so the ID must still match the row that was loaded
                ' or inserted.
                Case SysObjStatusConstants.Status_Modify
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.Status_Saved
                        bolReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so it succeeds without a
                ' database call.
                Case SysObjStatusConstants.Status_Saved
                    bolReturn = True

                ' Any other status, such as Status_Remove, is refused with an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bolReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Falls back to the current ID when no key is given. A successful delete clears this object
    ''' even when lKey named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bolReturn As Boolean

        If lKey < 0 Then
            lKey = lHBLFeeID
        End If

        If lKey < 0 Then
            ' Sets the function's return value before Exit Function; no database call is made.
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bolReturn = False

        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From SvcHBLFee Where HBLFeeID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.Status_New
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

        ' After a delete the object is reset to New with ID -1, so a later SaveToDB would insert
        ' its default values.
        ClearData(False)
        Return bolReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Writes the private fields directly instead of using the setters, so loading does not change
    ''' the status. A missing row returns False without an error message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsData As Recordset
        Dim bolReturn As Boolean
        Dim strSQL As String

        strSQL = "Select * From SvcHBLFee Where HBLFeeID = " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' An empty result set is at EOF at once, which means no row has that key.
        If rsData.EOF = True Then
            bolReturn = False
            rsData.Close()
            Return bolReturn
        Else
            bolReturn = True
        End If

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim, and VB converts
        ' each result implicitly to the field's Integer or Decimal type.
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rsData.Fields("FeeTypeNo").Value)
        strFeeTypeName = G_objService.SB_MyTrim(rsData.Fields("FeeTypeName").Value)
        cFeeAmount = G_objService.SB_MyVal(rsData.Fields("FeeAmount").Value)
        lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
        lPerType = G_objService.SB_MyVal(rsData.Fields("PerType").Value)
        cUnitPrice = G_objService.SB_MyVal(rsData.Fields("UnitPrice").Value)
        cUnit = G_objService.SB_MyVal(rsData.Fields("Unit").Value)
        lFeePayType = G_objService.SB_MyVal(rsData.Fields("FeePayType").Value)

        rsData.Close()
        Return bolReturn

L0:
        ' Closes the recordset only if it was created and is still open, since the error may come
        ' before or after the query.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Every data column is written, not just the changed ones. Text goes through
    ''' SB_FormatSQLString before it is quoted, while numbers are concatenated as they are.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcHBLFee Set "

        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "FeeTypeName='" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSQL = strSQL & "FeeAmount=" & cFeeAmount & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "PerType=" & lPerType & ","
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "Unit=" & cUnit & ","
        strSQL = strSQL & "FeePayType=" & lFeePayType & ""

        strSQL = strSQL & " Where HBLFeeID=" & lHBLFeeID

        Return strSQL
    End Function

    ''' <summary>
    ''' HBLFeeID is left out, and the new key comes back from DB_GetInsertID. The value list must
    ''' stay in the same order as the column list.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcHBLFee ("

        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "FeeTypeName,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "PerType,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "FeePayType"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & lPerType & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & lFeePayType & ""

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Integer IDs reset to -1, the other numbers to 0 and the strings to empty, and the status
    ''' returns to New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.Status_New

        lHBLFeeID = -1
        lOrderBillID = -1
        lHBillID = -1
        strFeeTypeNo = ""
        strFeeTypeName = ""
        cFeeAmount = 0
        lCurrencyType = 0
        lUnitType = 0
        lPerType = 0
        cUnitPrice = 0
        cUnit = 0
        lFeePayType = 0
    End Sub

    ''' <summary>
    ''' Called by the constructor so that a new object starts with ID -1 and status New.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Saved moves to Modify. A New object stays New so it is still inserted, and Modify or
    ''' Remove stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Status_New
                'Do nothing
            Case SysObjStatusConstants.Status_Modify
                'Do nothing
            Case SysObjStatusConstants.Status_Saved
                lObjStatus = SysObjStatusConstants.Status_Modify
            Case SysObjStatusConstants.Status_Remove
                'Do nothing
        End Select
    End Sub
End Class
