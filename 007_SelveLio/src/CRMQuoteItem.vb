' Keeps one row of the CRMQuoteItem table in private fields and moves it to and from the database
' through the shared G_objService, tracking whether the in-memory copy is new, unchanged or
' edited. LoadFromDB reads a row by key through LoadDataFromDB and marks the object STATUS_COPY.
' Property setters then move a STATUS_COPY object to STATUS_CHANGE through ChangeObjStatus, and
' SaveToDB chooses GetInsertSQL or GetUpdateSQL from that status. CopyFromDB turns a loaded row
' into an unsaved new object by dropping its key. Every database method first checks
' G_objService.DB_IsConnect, and failures are reported by a False return with text appended to
' ErrorMessage rather than by an exception.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex

Public Class CRMQuoteItem
    Inherits SysBaseCargo

#Region "类属性定义"

    ''' <summary>
    ''' Edit state that drives SaveToDB: STATUS_NEW inserts, STATUS_CHANGE updates and STATUS_COPY
    ''' writes nothing. The constructor leaves it at STATUS_NEW by way of ClearData.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this rather than reset it, so text
    ''' from earlier failures stays until the caller clears it through ErrorMessage.
    ''' </summary>
    Dim strErrorMsg As String               '记录错误信息


    ''' <summary>
    ''' Created with each item and exposed only through CRMQuoteItems; none of the load, save, copy
    ''' or clear methods here read or write it.
    ''' </summary>
    Dim oCRMQuote As New CRMQuote

    '其他属性定义部分
    Dim lCRMQuoteItemID As Integer          '报价单明细编号    数值          必须 , 
    ''' <summary>
    ''' Key of the parent quote row; ClearData sets it to -1, and that value is written as is if
    ''' saved unchanged.
    ''' </summary>
    Dim lQuotedPriceID As Integer           '报价单编号    数值          必须 , 
    Dim strQuoteItemName As String          '报价单明细名称    文字<50>         必须 , 
    Dim strCRMQuoteItemBMR As String        '交付清单    文字<-1>            ,
    Dim strServicesAvailable As String      '可用服务    文字<-1>            ,
    Dim lUnitType As Integer                '单位    数值            , 
    ''' <summary>
    ''' Prices are Double while tax fields are Decimal; the class never derives one from another, so
    ''' whatever values the caller sets are stored as given.
    ''' </summary>
    Dim dUnitPrice As Double                '单价    小数<18,2>            , 
    Dim strCRMQuoteItemNote As String       '报价单明细备注    文字<250>            ,    
    Dim dAfterTaxUnitPrice As Double        '税后单价    小数<18,2>            , 
    Dim cTaxAmount As Decimal               '税额    小数<18,2>            , 
    Dim cTaxRate As Decimal                 '税率    小数<18,2>            , 
#End Region

    Sub New()

        ' Runs ClearData, so a fresh object has key -1 and STATUS_NEW, and its first SaveToDB is
        ' an insert.
        SetDefaultNew()

    End Sub

#Region "外设置数据库联接"
    '设置工作数据库联接
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' When the passed service is not connected the current G_objService is left in place and
        ' False is returned.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function
#End Region

#Region "类属性操作"
    '定义类属性
    Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns directly without checks, so a caller can force any status, including
            ' STATUS_DELETE, which SaveToDB rejects with an error.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

#End Region

#Region "字段属性"
    '其他属性定义部分
    Public Property CRMQuoteItemID() As Integer
        Get
            Return lCRMQuoteItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not call ChangeObjStatus; setting the key alone
            ' never marks the object changed, and LoadFromDB() or Delete() with no argument then
            ' use it.
            lCRMQuoteItemID = Value
        End Set
    End Property
    Public Property QuotedPriceID() As Integer
        Get
            Return lQuotedPriceID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value exits before ChangeObjStatus, so re-setting the same data
            ' keeps STATUS_COPY and SaveToDB skips the write. The same pattern holds for every
            ' setter below.
            If lQuotedPriceID = Value Then Exit Property
            lQuotedPriceID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property QuoteItemName() As String
        Get
            Return strQuoteItemName
        End Get
        Set(ByVal Value As String)
            If strQuoteItemName = Value Then Exit Property
            strQuoteItemName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CRMQuoteItemBMR() As String
        Get
            Return strCRMQuoteItemBMR
        End Get
        Set(ByVal Value As String)
            If strCRMQuoteItemBMR = Value Then Exit Property
            strCRMQuoteItemBMR = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ServicesAvailable() As String
        Get
            Return strServicesAvailable
        End Get
        Set(ByVal Value As String)
            If strServicesAvailable = Value Then Exit Property
            strServicesAvailable = Value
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
            ChangeObjStatus()
        End Set
    End Property
    Public Property UnitPrice() As Double
        Get
            Return dUnitPrice
        End Get
        Set(ByVal Value As Double)
            If dUnitPrice = Value Then Exit Property
            dUnitPrice = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CRMQuoteItemNote() As String
        Get
            Return strCRMQuoteItemNote
        End Get
        Set(ByVal Value As String)
            If strCRMQuoteItemNote = Value Then Exit Property
            strCRMQuoteItemNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public ReadOnly Property CRMQuoteItems As CRMQuote
        Get
            Return oCRMQuote
        End Get
    End Property

    Public Property AfterTaxUnitPrice() As Double
        Get
            Return dAfterTaxUnitPrice
        End Get
        Set(ByVal Value As Double)
            If dAfterTaxUnitPrice = Value Then Exit Property
            dAfterTaxUnitPrice = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TaxAmount() As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount = Value Then Exit Property
            cTaxAmount = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property TaxRate() As Decimal
        Get
            Return cTaxRate
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRate = Value Then Exit Property
            cTaxRate = Value
            ChangeObjStatus()
        End Set
    End Property

#End Region

#Region "对象操作"
    '根据标识加载对象数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean

        ' A negative argument means "use the current key"; after ClearData the key is -1, so the
        ' call returns False without setting an error message.
        If lKey < 0 Then lKey = lCRMQuoteItemID

        If lKey < 0 Then Return False

        bRet = False

        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both when no row matches and when reading fails; either
            ' way control goes to L1.
            If LoadDataFromDB(lKey) Then
                lCRMQuoteItemID = lKey
                bRet = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful read, so STATUS_COPY always goes with fields that match
        ' the stored row.
        lObjStatus = SysObjStatusConstants.STATUS_COPY

        Return bRet

L1:
        ' Any failure wipes every field, sets the key to -1 and the status to STATUS_NEW, so a
        ' failed reload also discards unsaved edits.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '数据拷贝模式
    '赋值数据,适合生成子对象数组后,把值赋予对象,注意不要把Id值赋予对象!
    '使用方法和新建对象相同,保存后使用ByRef传参的对象Key编号属性获得新对象的编号!
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRet As Boolean

        bRet = False

        If lKey < 0 Then lKey = lCRMQuoteItemID
        If lKey < 0 Then Return False

        ' Fast path with no database read: if this key is already loaded and unedited, the fields
        ' are kept and only detached. For example, with key 12 in STATUS_COPY, CopyFromDB(12) sets
        ' the key to -1 and STATUS_NEW, and the next SaveToDB inserts a second row holding the
        ' same values under a new key.
        If lKey = lCRMQuoteItemID And lObjStatus = SysObjStatusConstants.STATUS_COPY Then

            lCRMQuoteItemID = -1
            lObjStatus = SysObjStatusConstants.STATUS_NEW
            Return True

        Else

            ' Also taken when the object holds edits (STATUS_CHANGE), so those edits are replaced
            ' by the stored row before detaching; a failed load leaves the object cleared.
            bRet = LoadFromDB(lKey)

            If bRet Then

                lCRMQuoteItemID = -1
                lObjStatus = SysObjStatusConstants.STATUS_NEW
                Return True

            Else
                Return False
            End If

        End If

    End Function

    Public Function SaveToDB() As Boolean

        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus
                Case SysObjStatusConstants.STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The new key is stored before it is checked, so after a failed insert the key
                    ' field holds whatever non-positive value DB_GetInsertID returned.
                    lCRMQuoteItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lCRMQuoteItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.STATUS_COPY
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.STATUS_CHANGE
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.STATUS_COPY
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Unchanged data needs no write and succeeds without touching the database.
                Case SysObjStatusConstants.STATUS_COPY
                    'Do nothing:
                    bRet = True
                ' STATUS_DELETE, or any other value forced through ObjStatus, ends here as a
                ' failure.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bRet
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Deletes by the given key or, with no argument, by the current key; after a successful delete
    ''' this object's fields are cleared even when the deleted key was a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String

        If lKey < 0 Then lKey = lCRMQuoteItemID

        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bRet = False

        If G_objService.DB_IsConnect() Then

            ' The key is an Integer, so it is concatenated as a bare number with no quoting.
            strSQL = "Delete From CRMQuoteItem Where CRMQuoteItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.STATUS_NEW
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '删除完成后清空数据
        ClearData(False)

        Return bRet

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '根据标识加载对象数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0
        Dim bRet As Boolean

        Dim rsTemp As Recordset

        ' Only the first record returned is read; the recordset is closed on both the empty and
        ' the filled path.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From CRMQuoteItem Where CRMQuoteItemID = " & lKey, False)
        If rsTemp.EOF Then
            rsTemp.Close()
            bRet = False
            Return bRet
        End If

        bRet = True
        ' Values go straight into the private fields, bypassing the setters, so the read does not
        ' trigger ChangeObjStatus; LoadFromDB sets the status afterwards.
        lCRMQuoteItemID = G_objService.SB_MyVal(rsTemp.Fields("CRMQuoteItemID").Value)
        lQuotedPriceID = G_objService.SB_MyVal(rsTemp.Fields("QuotedPriceID").Value)
        strQuoteItemName = G_objService.SB_MyTrim(rsTemp.Fields("QuoteItemName").Value)
        strCRMQuoteItemBMR = G_objService.SB_MyTrim(rsTemp.Fields("CRMQuoteItemBMR").Value)
        strServicesAvailable = G_objService.SB_MyTrim(rsTemp.Fields("ServicesAvailable").Value)
        lUnitType = G_objService.SB_MyVal(rsTemp.Fields("UnitType").Value)
        dUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice").Value)
        strCRMQuoteItemNote = G_objService.SB_MyTrim(rsTemp.Fields("CRMQuoteItemNote").Value)
        dAfterTaxUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("AfterTaxUnitPrice").Value)
        cTaxAmount = G_objService.SB_MyVal(rsTemp.Fields("TaxAmount").Value)
        cTaxRate = G_objService.SB_MyVal(rsTemp.Fields("TaxRate").Value)
        rsTemp.Close()

        Return bRet

L0:
        ' On an error the recordset may be unassigned or already closed, so it is closed only if
        ' it exists and is still open.
        If Not rsTemp Is Nothing Then
            If rsTemp.State = ObjectStateEnum.adStateOpen Then rsTemp.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    '生成更新对象数据的SQL
    Friend Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update CRMQuoteItem Set "

        ' Numeric fields are concatenated unquoted, and text fields are passed through
        ' SB_FormatSQLString inside single quotes; GetInsertSQL follows the same split.
        strSQL = strSQL & "QuotedPriceID=" & lQuotedPriceID & ","
        strSQL = strSQL & "QuoteItemName='" & G_objService.SB_FormatSQLString(strQuoteItemName) & "',"
        strSQL = strSQL & "CRMQuoteItemBMR='" & G_objService.SB_FormatSQLString(strCRMQuoteItemBMR) & "',"
        strSQL = strSQL & "ServicesAvailable='" & G_objService.SB_FormatSQLString(strServicesAvailable) & "',"
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "UnitPrice=" & dUnitPrice & ","
        strSQL = strSQL & "CRMQuoteItemNote='" & G_objService.SB_FormatSQLString(strCRMQuoteItemNote) & "',"
        strSQL = strSQL & "AfterTaxUnitPrice=" & dAfterTaxUnitPrice & ","
        strSQL = strSQL & "TaxAmount =" & cTaxAmount & ","
        strSQL = strSQL & "TaxRate =" & cTaxRate & ""

        ' Targets the current key, which is valid when STATUS_CHANGE was reached normally from a
        ' loaded or saved object in STATUS_COPY.
        strSQL = strSQL & " Where CRMQuoteItemID=" & lCRMQuoteItemID

        Return strSQL

    End Function

    '生成新增数据的SQL
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out of the list, and SaveToDB reads the new key back through
        ' DB_GetInsertID.
        strSQL = "Insert Into CRMQuoteItem ("
        strSQL = strSQL & "QuotedPriceID,"
        strSQL = strSQL & "QuoteItemName,"
        strSQL = strSQL & "CRMQuoteItemBMR,"
        strSQL = strSQL & "ServicesAvailable,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "CRMQuoteItemNote,"
        strSQL = strSQL & "AfterTaxUnitPrice,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "TaxRate"
        strSQL = strSQL & ") Values("

        ' The values must stay in the same order as the column list above; adding a column means
        ' editing both lists.
        strSQL = strSQL & lQuotedPriceID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQuoteItemName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMQuoteItemBMR) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strServicesAvailable) & "',"
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & dUnitPrice & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMQuoteItemNote) & "',"
        strSQL = strSQL & dAfterTaxUnitPrice & ","
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & cTaxRate & ""

        strSQL = strSQL & ")"

        Return strSQL

    End Function

    ''' <summary>
    ''' Resets the status to STATUS_NEW along with the data, so a cleared object saves as an insert;
    ''' both keys become -1 while numbers become 0 and text becomes empty.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.STATUS_NEW

        lCRMQuoteItemID = -1
        lQuotedPriceID = -1
        strQuoteItemName = ""
        strCRMQuoteItemBMR = ""
        strServicesAvailable = ""
        lUnitType = 0
        dUnitPrice = 0
        strCRMQuoteItemNote = ""
        dAfterTaxUnitPrice = 0
        cTaxAmount = 0
        cTaxRate = 0

    End Sub

    Private Sub SetDefaultNew()
        '设置相应的默认值,业务要求的默认值在这设置而不是在Clear中!
        ClearData(False)
    End Sub

#End Region

#Region "内部子过程"
    ''' <summary>
    ''' Only STATUS_COPY moves, to STATUS_CHANGE; a STATUS_NEW object stays new so it is still
    ''' inserted, and STATUS_CHANGE and STATUS_DELETE are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.STATUS_NEW
                '对象为新建状态,不需要改变状态
            Case SysObjStatusConstants.STATUS_CHANGE
                '对象本身已经为改变状态, 不处理
            Case SysObjStatusConstants.STATUS_COPY
                '状态由复制模式转为改变模式
                lObjStatus = SysObjStatusConstants.STATUS_CHANGE
            Case SysObjStatusConstants.STATUS_DELETE
                '删除状态不处理
        End Select
    End Sub

#End Region

End Class
