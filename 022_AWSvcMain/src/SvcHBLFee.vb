' Holds one row of the SvcHBLFee table in memory and moves it to and from the database through the
' shared G_objService connection. Property setters mark a loaded record as changed, and lObjStatus
' then decides what SaveToDB sends: an insert for a new record, an update for a changed one,
' nothing for an unchanged one. LoadFromDB reads a row by HBLFeeID, CopyFromDB turns a read row
' into a new record to be inserted, and Delete removes a row and resets the object. SetService
' must supply a connected service before any database call; failures return False and leave text
' in ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst


Public Class SvcHBLFee : Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Changed updates, Full sends nothing, and any other value is an
    ''' error. The constructor starts it as New.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Set to a fixed message on some failures and appended with ErrorToString() text on the
    ''' error-label paths; nothing in this class clears it, so earlier text can remain across calls.
    ''' </summary>
    Private strErrorMsg As String
    '数据表中的字段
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

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a connection; on False the previous G_objService is
    ''' kept, and every database method below calls through it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Assigns directly with no transition rules, so a caller can force a state; for example,
    ''' setting Changed makes the next SaveToDB run an update.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then
            Else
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
    ''' Unlike the other setters this one does not call ChangeObjStatus, so changing only the key
    ''' leaves a Full record Full and SaveToDB writes nothing.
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
            ' Equal values exit early, so assigning the same value again does not mark a loaded
            ' record as Changed; the setters below follow the same pattern.
            If lOrderBillID = Value Then Exit Property
            lOrderBillID = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID = Value Then Exit Property
            lHBillID = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo = Value Then Exit Property
            strFeeTypeNo = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property FeeTypeName() As String
        Get
            Return strFeeTypeName
        End Get
        Set(ByVal Value As String)
            If strFeeTypeName = Value Then Exit Property
            strFeeTypeName = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount = Value Then Exit Property
            cFeeAmount = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType = Value Then Exit Property
            lCurrencyType = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType = Value Then Exit Property
            lUnitType = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property PerType() As Integer
        Get
            Return lPerType
        End Get
        Set(ByVal Value As Integer)
            If lPerType = Value Then Exit Property
            lPerType = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice = Value Then Exit Property
            cUnitPrice = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Return cUnit
        End Get
        Set(ByVal Value As Decimal)
            If cUnit = Value Then Exit Property
            cUnit = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property
    Public Property FeePayType() As Integer
        Get
            Return lFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lFeePayType = Value Then Exit Property
            lFeePayType = Value
            '记录状态的处理
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Example: on a freshly constructed object LoadFromDB() finds lKey -1, copies lHBLFeeID, which
    ''' is also -1, and returns False without touching the database or ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '从数据库中读取一条记录到对象中
        On Error GoTo L1

        '如果没有给编号则采用当前编号
        If lKey < 0 Then lKey = lHBLFeeID
        '若没有指定编号，则不执行
        If lKey < 0 Then Return False

        LoadFromDB = False

        '如果有数据库的联结则读取
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the fields directly, bypassing the setters, so the status is
            ' set to Full only after the read succeeds.
            If LoadDataFromDB(lKey) Then
                lHBLFeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        '设定对象状态
        lObjStatus = SysObjStatusConstants.objStatusFull
        '完成
        Exit Function
' Every failure, including a missing row, wipes all fields and returns the object to New with key
' -1, so a failed load never leaves a half-filled record.
L1:
        '发生错误，恢复到起始状态
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从数据库中读取一条记录作为新记录，不会影响当前的纪录
        '如果已经读过，就已经有了一个新数据了，故不要再读，否则原新记录会丢失
        If lKey < 0 Then lKey = lHBLFeeID
        '若没有指定编号，则不执行
        If lKey < 0 Then Return False

        ' The row is already in memory, so only the status flips to New and nothing is read again.
        ' HBLFeeID becomes -1 as below; the insert never writes it and SaveToDB sets the new
        ' key.
        If lKey = lHBLFeeID And lObjStatus = SysConst.SysObjStatusConstants.objStatusFull Then
            '读进来的数据已经在类中
            lHBLFeeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.objStatusNew
            Return True
        Else
            ' Otherwise the row is read through LoadFromDB, which on failure has already cleared
            ' this object, so a failed copy also loses the data held before the call.
            If LoadFromDB(lKey) Then
                '记录状态的处理
                lHBLFeeID = -1
                lObjStatus = SysConst.SysObjStatusConstants.objStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean

        Dim strSQLExp As String

        On Error GoTo L1

        If G_objService.DB_IsConnect() Then

            '入库
            Select Case lObjStatus

                Case SysObjStatusConstants.objStatusNew
                    strSQLExp = GetInsertSQL()
                    ' The new key comes from the insert call and is stored before the check, so
                    ' when the call returns 0 or less HBLFeeID holds that value and the status
                    ' stays New.
                    lHBLFeeID = G_objService.DB_GetInsertID(strSQLExp, False)
                    If lHBLFeeID > 0 Then
                        lObjStatus = SysObjStatusConstants.objStatusFull
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.objStatusChanged
                    strSQLExp = GetUpdateSQL()
                    '修改数据库
                    If G_objService.DB_ExecUpdateSQL(strSQLExp, False) Then
                        lObjStatus = SysObjStatusConstants.objStatusFull
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged record counts as a successful save with no SQL sent.
                Case SysObjStatusConstants.objStatusFull
                    '完整的数据不应该入库
                    SaveToDB = True
                ' Reached for Empty or any status not listed above.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

' Unlike LoadFromDB, this failure path keeps the field values and status, so the caller can
' correct them and call SaveToDB again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key or else the current one; passing the key of a different row still
    ''' clears this object afterwards.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQLExp As String

        On Error GoTo L1

        '如果没有给编号则采用当前编号
        If lKey < 0 Then lKey = lHBLFeeID
        '若没有指定编号，则不执行
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        '根据情况，修改数据库
        If G_objService.DB_IsConnect() Then
            strSQLExp = "Delete From SvcHBLFee Where HBLFeeID= " & lKey
            '修改数据库
            If G_objService.DB_ExecUpdateSQL(strSQLExp, False) Then
                ' On success the status goes to New and ClearData below resets every field,
                ' leaving the object ready to be filled as a new record.
                lObjStatus = SysObjStatusConstants.objStatusNew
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

        '初始化数据
        ClearData()
        Exit Function
' On failure the fields and status are kept as they were.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the single row whose HBLFeeID equals lKey; when no row matches it returns False with
    ''' no field changed, because the EOF check comes before any assignment.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsData As ADODB.Recordset
        On Error GoTo L0

        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcHBLFee Where HBLFeeID = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        '写入到对象中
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
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it exists and is still open, since the error may come
        ' from the select call itself before rsData is set.
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column except the key, which goes in the WHERE clause;
    ''' for example OrderBillID 5 and HBLFeeID 7 give "...Set OrderBillID=5,... Where HBLFeeID=7".
    ''' Text columns are quoted after SB_FormatSQLString, and numeric ones are concatenated in their
    ''' string form.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQLExp As String

        strSQLExp = "Update SvcHBLFee Set "
        strSQLExp = strSQLExp & "OrderBillID=" & lOrderBillID & ","
        strSQLExp = strSQLExp & "HBillID=" & lHBillID & ","
        strSQLExp = strSQLExp & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQLExp = strSQLExp & "FeeTypeName='" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSQLExp = strSQLExp & "FeeAmount=" & cFeeAmount & ","
        strSQLExp = strSQLExp & "CurrencyType=" & lCurrencyType & ","
        strSQLExp = strSQLExp & "UnitType=" & lUnitType & ","
        strSQLExp = strSQLExp & "PerType=" & lPerType & ","
        strSQLExp = strSQLExp & "UnitPrice=" & cUnitPrice & ","
        strSQLExp = strSQLExp & "Unit=" & cUnit & ","
        strSQLExp = strSQLExp & "FeePayType=" & lFeePayType & ""
        strSQLExp = strSQLExp & " Where HBLFeeID=" & lHBLFeeID

        GetUpdateSQL = strSQLExp
    End Function

    ''' <summary>
    ''' Lists the columns and the values in the same order, so any column added or moved must change
    ''' both lists together. HBLFeeID is left out; SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQLExp As String

        strSQLExp = "Insert Into SvcHBLFee ("
        strSQLExp = strSQLExp & "OrderBillID,"
        strSQLExp = strSQLExp & "HBillID,"
        strSQLExp = strSQLExp & "FeeTypeNo,"
        strSQLExp = strSQLExp & "FeeTypeName,"
        strSQLExp = strSQLExp & "FeeAmount,"
        strSQLExp = strSQLExp & "CurrencyType,"
        strSQLExp = strSQLExp & "UnitType,"
        strSQLExp = strSQLExp & "PerType,"
        strSQLExp = strSQLExp & "UnitPrice,"
        strSQLExp = strSQLExp & "Unit,"
        strSQLExp = strSQLExp & "FeePayType"
        strSQLExp = strSQLExp & ") Values("
        strSQLExp = strSQLExp & lOrderBillID & ","
        strSQLExp = strSQLExp & lHBillID & ","
        strSQLExp = strSQLExp & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQLExp = strSQLExp & "'" & G_objService.SB_FormatSQLString(strFeeTypeName) & "',"
        strSQLExp = strSQLExp & cFeeAmount & ","
        strSQLExp = strSQLExp & lCurrencyType & ","
        strSQLExp = strSQLExp & lUnitType & ","
        strSQLExp = strSQLExp & lPerType & ","
        strSQLExp = strSQLExp & cUnitPrice & ","
        strSQLExp = strSQLExp & cUnit & ","
        strSQLExp = strSQLExp & lFeePayType & ""
        strSQLExp = strSQLExp & ")"

        GetInsertSQL = strSQLExp
    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to New; the three IDs get -1 to mark them
    ''' unset, text becomes empty and amounts become 0. strErrorMsg is not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.objStatusNew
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
    ''' The constructor relies on this to start every instance as a New record with key -1.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only Full moves to Changed. New stays New, so a record not yet inserted is still inserted,
    ''' and Empty is left as it is, so SaveToDB still rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '对象状态变化
        Select Case lObjStatus
            Case SysObjStatusConstants.objStatusEmpty
            Case SysObjStatusConstants.objStatusNew
            Case SysObjStatusConstants.objStatusChanged
            Case SysObjStatusConstants.objStatusFull
                lObjStatus = SysConst.SysObjStatusConstants.objStatusChanged
        End Select
    End Sub
End Class
