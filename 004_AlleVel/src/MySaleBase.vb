' Keeps one row of the MySaleBase table in private fields and moves it to and from the database
' through G_objService. SetService assigns that service only when it reports a live connection.
' LoadFromDB reads a row by key through LoadDataFromDB and marks the object Exist. CopyFromDB
' loads a row and then turns it New with key -1, so the next SaveToDB inserts a copy. SaveToDB
' chooses GetInsertSQL or GetUpdateSQL by the status, and Delete removes a row by key. The public
' database methods return False on failure and append text to ErrorMessage, so callers should
' check both.
Option Strict Off
Option Explicit On 

Imports CalvoBex
Imports CalvoBex.SysConst

'Revision History::
'<4>14-6-25|-Renamed::(From Property Provice No>City No To  Province No>City No) Path::(MySaleBase.cls)
''名称更改: 省份>市 到  省份>市的
'<3>14-6-25|-Renamed::(From Property Provice No>City No To  Province No>City No) Path::(MySaleBase.cls)
''名称更改: 省份>市 到  省份>市的
'<2>14-6-7|-Added new(Sub/Function/Const/Var) Path::(MySaleBase.cls) Name::(Mx Lm Check.Property ExceedDate)
''增加新(例程/函数/常数/变量)
'<1>14-5-19|- Added new(Sub/Function/Const/Var) Path::(MySaleBase.cls) Name::(Garden Comments.Property CheckFlag)
''增加新(例程/函数/常数/变量)
''' <summary>
''' Holds one row of the MySaleBase table. ObjStatus decides what SaveToDB does: New inserts,
''' Changed updates and Exist writes nothing. Loading sets Exist, and editing a field through its
''' property turns Exist into Changed.
''' </summary>
Public Class MySaleBase

    '//Define Class Private Field Var.
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Backing text for ErrorMessage. Failures append to it, and no method here resets it, not even
    ''' ClearData, so it can still hold messages from earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key. The value -1 means no row is held; ClearData and CopyFromDB set it. SaveToDB
    ''' replaces it with the insert ID, and GetUpdateSQL and Delete use it in their Where clauses.
    ''' </summary>
    Private lSaleBaseID As Integer
    Private lSaleBaseType As Integer
    Private strSalesNo As String
    Private strSaleCustomerNo As String
    Private strSaleCustomerName As String
    Private lCustomerClass As Integer
    Private strSaleAddress As String
    Private strSalePIC As String
    Private strSaleTEL As String
    Private strSaleMobile As String
    Private strSaleActor As String
    Private strSaleCustomerNote As String
    Private lCustomerStatus As Integer
    ''' <summary>
    ''' Like the other three date fields, this holds 1900-01-01 after ClearData. That is the value
    ''' the insert and update statements write when no date was set.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtSaleOverDate As Date
    Private strSaleOverPersonNo As String
    Private lSaleOverFlag As Integer
    Private strDepartmentNo As String
    Private lMstWholePartType As Integer
    Private strMstLineNo As String
    Private lContainerCount As Integer
    ''' <summary>
    ''' The three Decimal counts are written to SQL in the invariant culture. After ClearData they
    ''' are 0.
    ''' </summary>
    Private cWeightCount As Decimal
    Private cVolumnCount As Decimal
    Private cBusinessCount As Decimal
    Private lCustomerType As Integer
    Private strCustomerDepNo As String
    Private strSaleRemberCode As String
    Private strNoteSale As String
    Private strNoteNew As String
    Private strNoteNext As String
    Private strNoteHelp As String
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private lCheckFlag As Integer

    ''' <summary>
    ''' The fields from here to the end were added after the CheckFlag group, but each one is read,
    ''' inserted and updated like the earlier ones. A new field needs matching lines in
    ''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData.
    ''' </summary>
    Private strSaleBaseCode As String

    Private dtExceedDate As Date

    Private strProvinceNo As String

    Private strCityNo As String

    Private lMstAirSeaType As Integer

    Private lMstPayModeType As Integer

    Private lCustomerSourceType As Integer

    Private strMstCargoNameC As String

    Public Sub New()
        ' A new instance starts as an empty New object with key -1, so its first SaveToDB inserts
        ' a row rather than updating one.
        Call SetDefaultNew()
    End Sub

    '//Sevice Operation.
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is stored only when it reports a connection. On False, G_objService keeps
        ' whatever it held before, and the database methods keep using that.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '//Public Property Definition.
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status here bypasses ChangeObjStatus and is not checked against the key.
            ' For example, marking a fresh object Changed makes SaveToDB send an update whose
            ' Where clause is SaleBaseID=-1.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the field setters below, this setter writes the key without calling ChangeObjStatus,
    ''' so changing it alone never makes SaveToDB write anything. It does choose the row that
    ''' LoadFromDB, CopyFromDB and Delete use when they get no key, and the row that an update
    ''' targets.
    ''' </summary>
    Public Property SaleBaseID() As Integer
        Get
            SaleBaseID = lSaleBaseID
        End Get
        Set(ByVal Value As Integer)
            lSaleBaseID = Value
        End Set
    End Property

    Public Property SaleBaseType() As Integer
        Get
            SaleBaseType = lSaleBaseType
        End Get
        Set(ByVal Value As Integer)
            ' Like every field setter after it, this one writes the field and calls
            ' ChangeObjStatus only when the value differs. Assigning the value a loaded object
            ' already holds leaves it Exist, so SaveToDB writes nothing.
            If lSaleBaseType <> Value Then
                lSaleBaseType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
        End Get
        Set(ByVal Value As String)
            ' In Visual Basic, comparing a string with <> treats Nothing as equal to an empty
            ' string. After ClearData has set the field to "", assigning Nothing is therefore no
            ' change: the field stays "" and the status stays as it was.
            If strSalesNo <> Value Then
                strSalesNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleCustomerNo() As String
        Get
            SaleCustomerNo = strSaleCustomerNo
        End Get
        Set(ByVal Value As String)
            If strSaleCustomerNo <> Value Then
                strSaleCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleCustomerName() As String
        Get
            SaleCustomerName = strSaleCustomerName
        End Get
        Set(ByVal Value As String)
            If strSaleCustomerName <> Value Then
                strSaleCustomerName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerClass() As Integer
        Get
            CustomerClass = lCustomerClass
        End Get
        Set(ByVal Value As Integer)
            If lCustomerClass <> Value Then
                lCustomerClass = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleAddress() As String
        Get
            SaleAddress = strSaleAddress
        End Get
        Set(ByVal Value As String)
            If strSaleAddress <> Value Then
                strSaleAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalePIC() As String
        Get
            SalePIC = strSalePIC
        End Get
        Set(ByVal Value As String)
            If strSalePIC <> Value Then
                strSalePIC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleTEL() As String
        Get
            SaleTEL = strSaleTEL
        End Get
        Set(ByVal Value As String)
            If strSaleTEL <> Value Then
                strSaleTEL = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleMobile() As String
        Get
            SaleMobile = strSaleMobile
        End Get
        Set(ByVal Value As String)
            If strSaleMobile <> Value Then
                strSaleMobile = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleActor() As String
        Get
            SaleActor = strSaleActor
        End Get
        Set(ByVal Value As String)
            If strSaleActor <> Value Then
                strSaleActor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleCustomerNote() As String
        Get
            SaleCustomerNote = strSaleCustomerNote
        End Get
        Set(ByVal Value As String)
            If strSaleCustomerNote <> Value Then
                strSaleCustomerNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerStatus() As Integer
        Get
            CustomerStatus = lCustomerStatus
        End Get
        Set(ByVal Value As Integer)
            If lCustomerStatus <> Value Then
                lCustomerStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared by value. Assigning 1900-01-01 to a cleared object counts as no
            ' change, because ClearData already uses that date as the empty value.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleOverDate() As Date
        Get
            SaleOverDate = dtSaleOverDate
        End Get
        Set(ByVal Value As Date)
            If dtSaleOverDate <> Value Then
                dtSaleOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleOverPersonNo() As String
        Get
            SaleOverPersonNo = strSaleOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strSaleOverPersonNo <> Value Then
                strSaleOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleOverFlag() As Integer
        Get
            SaleOverFlag = lSaleOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lSaleOverFlag <> Value Then
                lSaleOverFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstWholePartType() As Integer
        Get
            MstWholePartType = lMstWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lMstWholePartType <> Value Then
                lMstWholePartType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstLineNo() As String
        Get
            MstLineNo = strMstLineNo
        End Get
        Set(ByVal Value As String)
            If strMstLineNo <> Value Then
                strMstLineNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContainerCount() As Integer
        Get
            ContainerCount = lContainerCount
        End Get
        Set(ByVal Value As Integer)
            If lContainerCount <> Value Then
                lContainerCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WeightCount() As Decimal
        Get
            WeightCount = cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros, so setting 12.50 on a field that holds
            ' 12.5 is no change and does not mark the object Changed.
            If cWeightCount <> Value Then
                cWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VolumnCount() As Decimal
        Get
            VolumnCount = cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BusinessCount() As Decimal
        Get
            BusinessCount = cBusinessCount
        End Get
        Set(ByVal Value As Decimal)
            If cBusinessCount <> Value Then
                cBusinessCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerType() As Integer
        Get
            CustomerType = lCustomerType
        End Get
        Set(ByVal Value As Integer)
            If lCustomerType <> Value Then
                lCustomerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerDepNo() As String
        Get
            CustomerDepNo = strCustomerDepNo
        End Get
        Set(ByVal Value As String)
            If strCustomerDepNo <> Value Then
                strCustomerDepNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleRemberCode() As String
        Get
            SaleRemberCode = strSaleRemberCode
        End Get
        Set(ByVal Value As String)
            If strSaleRemberCode <> Value Then
                strSaleRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NoteSale() As String
        Get
            NoteSale = strNoteSale
        End Get
        Set(ByVal Value As String)
            If strNoteSale <> Value Then
                strNoteSale = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NoteNew() As String
        Get
            NoteNew = strNoteNew
        End Get
        Set(ByVal Value As String)
            If strNoteNew <> Value Then
                strNoteNew = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NoteNext() As String
        Get
            NoteNext = strNoteNext
        End Get
        Set(ByVal Value As String)
            If strNoteNext <> Value Then
                strNoteNext = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NoteHelp() As String
        Get
            NoteHelp = strNoteHelp
        End Get
        Set(ByVal Value As String)
            If strNoteHelp <> Value Then
                strNoteHelp = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SaleBaseCode() As String
        Get
            SaleBaseCode = strSaleBaseCode
        End Get
        Set(ByVal Value As String)
            If strSaleBaseCode <> Value Then
                strSaleBaseCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExceedDate() As Date
        Get
            ExceedDate = dtExceedDate
        End Get
        Set(ByVal Value As Date)
            If dtExceedDate <> Value Then
                dtExceedDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProvinceNo() As String
        Get
            ProvinceNo = strProvinceNo
        End Get
        Set(ByVal Value As String)
            If strProvinceNo <> Value Then
                strProvinceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal Value As String)
            If strCityNo <> Value Then
                strCityNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstAirSeaType() As Integer
        Get
            MstAirSeaType = lMstAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lMstAirSeaType <> Value Then
                lMstAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstPayModeType() As Integer
        Get
            MstPayModeType = lMstPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lMstPayModeType <> Value Then
                lMstPayModeType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerSourceType() As Integer
        Get
            CustomerSourceType = lCustomerSourceType
        End Get
        Set(ByVal Value As Integer)
            If lCustomerSourceType <> Value Then
                lCustomerSourceType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstCargoNameC() As String
        Get
            MstCargoNameC = strMstCargoNameC
        End Get
        Set(ByVal Value As String)
            If strMstCargoNameC <> Value Then
                strMstCargoNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '//Public Function to be provided.
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in this method goes to L1, which clears the whole object. A failed
        ' load never leaves a mix of old and new field values behind.
        On Error GoTo L1

        Dim bSuccess As Boolean

        ' A negative or omitted key falls back to the held key. If that is also negative, such as
        ' -1 after ClearData, the call returns False at once and leaves the fields, status and
        ' ErrorMessage untouched.
        If lKey < 0 Then lKey = lSaleBaseID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bSuccess = False
        ' With no connection, or with no row for the key, control jumps to L1. A missing row adds
        ' no message text of its own there; only the current ErrorToString text is appended.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) = True Then
                ' The key is stored only after LoadDataFromDB has filled every field, so the key
                ' and the field values always describe the same row.
                lSaleBaseID = lKey
                bSuccess = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the private fields directly rather than through the property
        ' setters, so ChangeObjStatus never runs while loading and the object ends as Exist.
        lObjStatus = SysObjStatusConstants.sysObjExist

        LoadFromDB = bSuccess
        Exit Function
L1:
        ' ClearData sets the key to -1 and the status to New, so after a failed load a SaveToDB
        ' would insert an empty row rather than update the old one.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Makes this object an unsaved copy of a stored row: the field values come from that row, and
    ''' the next SaveToDB inserts them as a new row with a new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lSaleBaseID
        End If

        If lKey < 0 Then
            ' No usable key is held, so the call returns False without setting ErrorMessage.
            CopyFromDB = False
        Else
            ' When the requested key is the row already held and unchanged, nothing is reread. The
            ' object turns New, keeping its field values, and lSaleBaseID is reset to -1. A Changed
            ' object with the same key is reloaded instead, which drops its unsaved edits.
            If lKey = lSaleBaseID And lObjStatus = SysObjStatusConstants.sysObjExist Then
                lSaleBaseID = -1
                lObjStatus = SysObjStatusConstants.sysObjNew
                CopyFromDB = True
            Else
                ' LoadFromDB sets the key and Exist, and both are overwritten below. If the load
                ' fails, its L1 path has already emptied the fields and set the key to -1 and the
                ' status to New.
                If LoadFromDB(lKey) Then
                    lSaleBaseID = -1
                    lObjStatus = SysObjStatusConstants.sysObjNew
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status and, on success, leaves it Exist. A caller can
    ''' therefore call SaveToDB again at once, and the second call sends nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo L1

        SaveToDB = False

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.sysObjNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID supplies the new key, and only a value above 0 counts as
                    ' success. With 0 or a negative result, the key keeps that returned value, the
                    ' status stays New, and the call fails.
                    lSaleBaseID = G_objService.DB_GetInsertID(strSQL, False)

                    If lSaleBaseID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysObjExist
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.sysObjChanged
                    ' The update targets the row in lSaleBaseID, which was set by the last load or
                    ' insert. It writes every column, not only the ones that were edited.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.sysObjExist
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Exist means nothing has changed since the last load or save, so no statement is
                ' sent and the result is True.
                Case SysObjStatusConstants.sysObjExist
                    SaveToDB = True
                ' Any other status fails here, including Deleted. Within this file, only the
                ' ObjStatus setter can assign Deleted.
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
        ' Every failure path adds the current ErrorToString text after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or the held row when lKey is omitted or negative. It
    ''' does not check ObjStatus, so it also runs for an object marked New that still holds a key.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bSuccess As Boolean

        On Error GoTo L1

        If lKey < 0 Then lKey = lSaleBaseID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bSuccess = False
        If G_objService.DB_IsConnect() = True Then
            ' The key is formatted with CStr, so key 42 gives the clause Where SaleBaseID= 42.
            strSQL = "Delete From MySaleBase Where SaleBaseID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only deleting the held row changes this object. For example, with key 5 held,
                ' Delete(7) removes row 7 and leaves this object, its key and its status as they
                ' were.
                If lKey = lSaleBaseID Then lObjStatus = SysObjStatusConstants.sysObjNew
                bSuccess = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bSuccess = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' This runs after a successful delete only when lKey named the row held here. On failure
        ' the fields are kept.
        If lKey = lSaleBaseID Then Call ClearData(False)
        ' For the held row, ClearData has just set the key to -1, so a later Delete or LoadFromDB
        ' without a key returns False.
        Delete = bSuccess
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    '//Private Function to be implemented.
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim strSQL As String
        Dim rdDetail As ADODB.Recordset

        On Error GoTo L0

        ' Select * returns the columns by name. Each Fields name below must match a column; an
        ' unknown name makes ADODB raise an error that goes to L0.
        strSQL = "Select * From MySaleBase Where SaleBaseID = " & CStr(lKey)

        rdDetail = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' When no row is found, the recordset is closed, the fields are left untouched and False
        ' is returned. LoadFromDB then clears the object.
        If rdDetail.EOF Then
            LoadDataFromDB = False
            rdDetail.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numbers pass through SB_MyVal and then CInt or CDec, strings through SB_MyTrim, and
        ' dates through DB_MyDate. CInt rounds half to even, so a value of 2.5 gives 2 and 3.5
        ' gives 4. A value outside the Integer range raises an overflow that goes to L0.
        lSaleBaseType = CInt(G_objService.SB_MyVal(rdDetail.Fields("SaleBaseType").Value))
        strSalesNo = G_objService.SB_MyTrim(rdDetail.Fields("SalesNo").Value)
        strSaleCustomerNo = G_objService.SB_MyTrim(rdDetail.Fields("SaleCustomerNo").Value)
        strSaleCustomerName = G_objService.SB_MyTrim(rdDetail.Fields("SaleCustomerName").Value)
        lCustomerClass = CInt(G_objService.SB_MyVal(rdDetail.Fields("CustomerClass").Value))
        strSaleAddress = G_objService.SB_MyTrim(rdDetail.Fields("SaleAddress").Value)
        strSalePIC = G_objService.SB_MyTrim(rdDetail.Fields("SalePIC").Value)
        strSaleTEL = G_objService.SB_MyTrim(rdDetail.Fields("SaleTEL").Value)
        strSaleMobile = G_objService.SB_MyTrim(rdDetail.Fields("SaleMobile").Value)
        strSaleActor = G_objService.SB_MyTrim(rdDetail.Fields("SaleActor").Value)
        strSaleCustomerNote = G_objService.SB_MyTrim(rdDetail.Fields("SaleCustomerNote").Value)
        lCustomerStatus = CInt(G_objService.SB_MyVal(rdDetail.Fields("CustomerStatus").Value))
        dtMakingDate = G_objService.DB_MyDate(rdDetail.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rdDetail.Fields("MakingPersonNo").Value)
        dtSaleOverDate = G_objService.DB_MyDate(rdDetail.Fields("SaleOverDate").Value)
        strSaleOverPersonNo = G_objService.SB_MyTrim(rdDetail.Fields("SaleOverPersonNo").Value)
        lSaleOverFlag = CInt(G_objService.SB_MyVal(rdDetail.Fields("SaleOverFlag").Value))
        strDepartmentNo = G_objService.SB_MyTrim(rdDetail.Fields("DepartmentNo").Value)
        lMstWholePartType = CInt(G_objService.SB_MyVal(rdDetail.Fields("MstWholePartType").Value))
        strMstLineNo = G_objService.SB_MyTrim(rdDetail.Fields("MstLineNo").Value)
        lContainerCount = CInt(G_objService.SB_MyVal(rdDetail.Fields("ContainerCount").Value))
        ' CDec keeps the fractional part that the Integer fields would round away.
        cWeightCount = CDec(G_objService.SB_MyVal(rdDetail.Fields("WeightCount").Value))
        cVolumnCount = CDec(G_objService.SB_MyVal(rdDetail.Fields("VolumnCount").Value))
        cBusinessCount = CDec(G_objService.SB_MyVal(rdDetail.Fields("BusinessCount").Value))
        lCustomerType = CInt(G_objService.SB_MyVal(rdDetail.Fields("CustomerType").Value))
        strCustomerDepNo = G_objService.SB_MyTrim(rdDetail.Fields("CustomerDepNo").Value)
        strSaleRemberCode = G_objService.SB_MyTrim(rdDetail.Fields("SaleRemberCode").Value)
        strNoteSale = G_objService.SB_MyTrim(rdDetail.Fields("NoteSale").Value)
        strNoteNew = G_objService.SB_MyTrim(rdDetail.Fields("NoteNew").Value)
        strNoteNext = G_objService.SB_MyTrim(rdDetail.Fields("NoteNext").Value)
        strNoteHelp = G_objService.SB_MyTrim(rdDetail.Fields("NoteHelp").Value)
        dtCheckDate = G_objService.DB_MyDate(rdDetail.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rdDetail.Fields("CheckPersonNo").Value)
        lCheckFlag = CInt(G_objService.SB_MyVal(rdDetail.Fields("CheckFlag").Value))

        strSaleBaseCode = G_objService.SB_MyTrim(rdDetail.Fields("SaleBaseCode").Value)

        dtExceedDate = G_objService.DB_MyDate(rdDetail.Fields("ExceedDate").Value)

        strProvinceNo = G_objService.SB_MyTrim(rdDetail.Fields("ProvinceNo").Value)

        strCityNo = G_objService.SB_MyTrim(rdDetail.Fields("CityNo").Value)

        lMstAirSeaType = CInt(G_objService.SB_MyVal(rdDetail.Fields("MstAirSeaType").Value))

        lMstPayModeType = CInt(G_objService.SB_MyVal(rdDetail.Fields("MstPayModeType").Value))

        lCustomerSourceType = CInt(G_objService.SB_MyVal(rdDetail.Fields("CustomerSourceType").Value))

        strMstCargoNameC = G_objService.SB_MyTrim(rdDetail.Fields("MstCargoNameC").Value)

        ' The recordset is closed on success too, so no open recordset outlives this call.
        rdDetail.Close()
        Exit Function
L0:
        ' Fields assigned before the error keep their new values here. LoadFromDB's L1 path then
        ' clears them.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' AndAlso stops State from being read when rdDetail is Nothing. That is the case when
        ' DB_ExecSelectSQL raised before anything was assigned to it.
        If Not rdDetail Is Nothing AndAlso rdDetail.State <> ADODB.ObjectStateEnum.adStateClosed Then rdDetail.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one Update statement that sets every column LoadDataFromDB reads, except the key, and
    ''' restricts it to the row in lSaleBaseID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MySaleBase Set "
        strSQL = strSQL & "SaleBaseType=" & CStr(lSaleBaseType) & ","
        ' Text values pass through SB_FormatSQLString and are wrapped in single quotes, while
        ' Integer values are written bare with CStr. Each piece must keep its trailing comma so
        ' that the columns stay separated.
        strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "SaleCustomerNo='" & G_objService.SB_FormatSQLString(strSaleCustomerNo) & "',"
        strSQL = strSQL & "SaleCustomerName='" & G_objService.SB_FormatSQLString(strSaleCustomerName) & "',"
        strSQL = strSQL & "CustomerClass=" & CStr(lCustomerClass) & ","
        strSQL = strSQL & "SaleAddress='" & G_objService.SB_FormatSQLString(strSaleAddress) & "',"
        strSQL = strSQL & "SalePIC='" & G_objService.SB_FormatSQLString(strSalePIC) & "',"
        strSQL = strSQL & "SaleTEL='" & G_objService.SB_FormatSQLString(strSaleTEL) & "',"
        strSQL = strSQL & "SaleMobile='" & G_objService.SB_FormatSQLString(strSaleMobile) & "',"
        strSQL = strSQL & "SaleActor='" & G_objService.SB_FormatSQLString(strSaleActor) & "',"
        strSQL = strSQL & "SaleCustomerNote='" & G_objService.SB_FormatSQLString(strSaleCustomerNote) & "',"
        strSQL = strSQL & "CustomerStatus=" & CStr(lCustomerStatus) & ","
        ' Dates use the pattern yyyy-MM-dd HH:mm:ss with a 24-hour clock. For example, the empty
        ' date from ClearData is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "SaleOverDate='" & Format(dtSaleOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SaleOverPersonNo='" & G_objService.SB_FormatSQLString(strSaleOverPersonNo) & "',"
        strSQL = strSQL & "SaleOverFlag=" & CStr(lSaleOverFlag) & ","

        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MstWholePartType=" & CStr(lMstWholePartType) & ","
        strSQL = strSQL & "MstLineNo='" & G_objService.SB_FormatSQLString(strMstLineNo) & "',"
        strSQL = strSQL & "ContainerCount=" & CStr(lContainerCount) & ","
        ' Decimal numbers are written in the invariant culture, so the decimal separator is a
        ' point whatever the thread's culture. The statement text expects a point, as in 12.5.
        strSQL = strSQL & "WeightCount=" & cWeightCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "VolumnCount=" & cVolumnCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "BusinessCount=" & cBusinessCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & "CustomerType=" & CStr(lCustomerType) & ","
        strSQL = strSQL & "CustomerDepNo='" & G_objService.SB_FormatSQLString(strCustomerDepNo) & "',"
        strSQL = strSQL & "SaleRemberCode='" & G_objService.SB_FormatSQLString(strSaleRemberCode) & "',"
        strSQL = strSQL & "NoteSale='" & G_objService.SB_FormatSQLString(strNoteSale) & "',"
        strSQL = strSQL & "NoteNew='" & G_objService.SB_FormatSQLString(strNoteNew) & "',"
        strSQL = strSQL & "NoteNext='" & G_objService.SB_FormatSQLString(strNoteNext) & "',"
        strSQL = strSQL & "NoteHelp='" & G_objService.SB_FormatSQLString(strNoteHelp) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckFlag=" & CStr(lCheckFlag) & ","

        strSQL = strSQL & "SaleBaseCode='" & G_objService.SB_FormatSQLString(strSaleBaseCode) & "',"

        strSQL = strSQL & "ExceedDate='" & Format(dtExceedDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "ProvinceNo='" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"

        strSQL = strSQL & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"

        strSQL = strSQL & "MstAirSeaType=" & CStr(lMstAirSeaType) & ","

        strSQL = strSQL & "MstPayModeType=" & CStr(lMstPayModeType) & ","

        strSQL = strSQL & "CustomerSourceType=" & CStr(lCustomerSourceType) & ","

        ' The last column has no trailing comma because the Where clause follows directly. A
        ' column added after it needs a comma added here.
        strSQL = strSQL & "MstCargoNameC='" & G_objService.SB_FormatSQLString(strMstCargoNameC) & "'"

        ' A New object has key -1 here, which is why SaveToDB uses this statement only for the
        ' Changed status.
        strSQL = strSQL & " Where SaleBaseID=" & CStr(lSaleBaseID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the Insert statement from the current fields. The key column is left out; SaveToDB
    ''' takes the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MySaleBase ("
        ' The column names here and the values after Values are built in the same order and must
        ' stay matched one to one. A column inserted at one place in this list needs its value at
        ' the same place in the value list.
        strSQL = strSQL & "SaleBaseType,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "SaleCustomerNo,"
        strSQL = strSQL & "SaleCustomerName,"
        strSQL = strSQL & "CustomerClass,"
        strSQL = strSQL & "SaleAddress,"
        strSQL = strSQL & "SalePIC,"
        strSQL = strSQL & "SaleTEL,"
        strSQL = strSQL & "SaleMobile,"
        strSQL = strSQL & "SaleActor,"
        strSQL = strSQL & "SaleCustomerNote,"
        strSQL = strSQL & "CustomerStatus,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "SaleOverDate,"
        strSQL = strSQL & "SaleOverPersonNo,"
        strSQL = strSQL & "SaleOverFlag,"

        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MstWholePartType,"
        strSQL = strSQL & "MstLineNo,"
        strSQL = strSQL & "ContainerCount,"
        strSQL = strSQL & "WeightCount,"
        strSQL = strSQL & "VolumnCount,"
        strSQL = strSQL & "BusinessCount,"
        strSQL = strSQL & "CustomerType,"
        strSQL = strSQL & "CustomerDepNo,"
        strSQL = strSQL & "SaleRemberCode,"
        strSQL = strSQL & "NoteSale,"
        strSQL = strSQL & "NoteNew,"
        strSQL = strSQL & "NoteNext,"
        strSQL = strSQL & "NoteHelp,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckFlag,"

        strSQL = strSQL & "SaleBaseCode,"

        strSQL = strSQL & "ExceedDate,"

        strSQL = strSQL & "ProvinceNo,"

        strSQL = strSQL & "CityNo,"

        strSQL = strSQL & "MstAirSeaType,"

        strSQL = strSQL & "MstPayModeType,"

        strSQL = strSQL & "CustomerSourceType,"

        ' The last name has no comma because the closing parenthesis and Values follow next.
        strSQL = strSQL & "MstCargoNameC"

        strSQL = strSQL & ") Values("
        ' Values are formatted exactly as in GetUpdateSQL: quoted and escaped text, bare integers,
        ' invariant-culture decimals and the same date pattern.
        strSQL = strSQL & CStr(lSaleBaseType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleCustomerName) & "',"
        strSQL = strSQL & CStr(lCustomerClass) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalePIC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleTEL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleMobile) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleActor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleCustomerNote) & "',"
        strSQL = strSQL & CStr(lCustomerStatus) & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtSaleOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleOverPersonNo) & "',"
        strSQL = strSQL & CStr(lSaleOverFlag) & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & CStr(lMstWholePartType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstLineNo) & "',"
        strSQL = strSQL & CStr(lContainerCount) & ","
        strSQL = strSQL & cWeightCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & cVolumnCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & cBusinessCount.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
        strSQL = strSQL & CStr(lCustomerType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNoteSale) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNoteNew) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNoteNext) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNoteHelp) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & CStr(lCheckFlag) & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleBaseCode) & "',"

        strSQL = strSQL & "'" & Format(dtExceedDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"

        strSQL = strSQL & CStr(lMstAirSeaType) & ","

        strSQL = strSQL & CStr(lMstPayModeType) & ","

        strSQL = strSQL & CStr(lCustomerSourceType) & ","

        ' The last value likewise has no comma before the closing parenthesis.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstCargoNameC) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '//Data Member Operation.
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is reset first and the fields are written directly, so ChangeObjStatus never
        ' runs here. A SaveToDB straight after ClearData inserts a row of these defaults.
        lObjStatus = SysObjStatusConstants.sysObjNew
        lSaleBaseID = -1
        lSaleBaseType = 0
        strSalesNo = ""
        strSaleCustomerNo = ""
        strSaleCustomerName = ""
        lCustomerClass = 0
        strSaleAddress = ""
        strSalePIC = ""
        strSaleTEL = ""
        strSaleMobile = ""
        strSaleActor = ""
        strSaleCustomerNote = ""
        lCustomerStatus = 0
        ' CDate parses this date literal. The same value is used as the empty value for all four
        ' date fields, and the setters compare against it.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtSaleOverDate = CDate("1900-01-01")
        strSaleOverPersonNo = ""
        lSaleOverFlag = 0
        strDepartmentNo = ""
        lMstWholePartType = 0
        strMstLineNo = ""
        lContainerCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        cBusinessCount = 0
        lCustomerType = 0
        strCustomerDepNo = ""
        strSaleRemberCode = ""
        strNoteSale = ""
        strNoteNew = ""
        strNoteNext = ""
        strNoteHelp = ""
        dtCheckDate = CDate("1900-01-01")
        strCheckPersonNo = ""
        lCheckFlag = 0

        strSaleBaseCode = ""

        dtExceedDate = CDate("1900-01-01")

        strProvinceNo = ""

        strCityNo = ""

        lMstAirSeaType = 0

        lMstPayModeType = 0

        lCustomerSourceType = 0

        strMstCargoNameC = ""

    End Sub

    Private Sub SetDefaultNew()
        ' The constructor's only step, so a new instance has exactly the state ClearData gives.
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Exist moves, and it moves to Changed. New stays New, so an edited new object is still
    ''' inserted; Changed stays Changed; Deleted and any other value are left alone. For example,
    ''' load (Exist), set SalesNo (Changed), then SaveToDB sends an update and the status returns to
    ''' Exist.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.sysObjNew
            Case SysObjStatusConstants.sysObjChanged
            Case SysObjStatusConstants.sysObjExist
                lObjStatus = SysObjStatusConstants.sysObjChanged
            Case SysObjStatusConstants.sysObjDeleted
            Case Else
        End Select
    End Sub
End Class
