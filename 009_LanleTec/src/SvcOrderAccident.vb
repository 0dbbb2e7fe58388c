' Keeps one row of the SvcOrderAccident table in private fields and moves it between memory and
' the database through the shared G_objService, which SetService must point at a connected server
' before any load, save or delete. LoadFromDB and CopyFromDB read a row by AccidentID through
' LoadDataFromDB, and SaveToDB writes it back with the SQL text built by GetInsertSQL or
' GetUpdateSQL. The lObjStatus field decides which write happens. Property setters call
' ChangeObjStatus to mark a synced object as edited, a successful save marks it synced again, and
' ClearData returns everything to a new, empty record. Failures from saves and deletes are kept
' for the caller in the text behind ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Status drives every write: omsNew makes SaveToDB insert, omsEdit makes it update, omsLoad makes
''' it return True with no SQL, and any other status, omsOld included, makes it fail with an error
''' message.
''' </summary>
Public Class SvcOrderAccident

    Inherits SysBaseCargo

#Region "Const Defined"

#End Region

#Region "类变量定义 "

    '对象状态 
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Set only on failure by SaveToDB and Delete and never reset on success, so its text is
    ''' meaningful only right after one of them returns False; LoadDataFromDB logs its own
    ''' exceptions instead of writing here.
    ''' </summary>
    Private strErrorMsg As String

#End Region

#Region "模块码变量定义 "

#End Region

#Region "属性变量定义 "

    '整型变量定义
    Private lAccidentID As Integer
    ''' <summary>
    ''' These five IDs hold -1 after ClearData while the other integers hold 0, so a new record
    ''' saved without setting them writes -1 into these columns.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lTruckBillID As Integer
    Private lConBillID As Integer
    Private lTrkCarBillID As Integer
    Private lExPressID As Integer
    Private lAcdInnerType As Integer
    Private lAcdCompLevel As Integer

    '文本变量定义
    Private strAcdCompType As String
    Private strAcdCompObjNo As String
    Private strAcdCompSen As String
    Private strAcdCompPerson As String

    '整型变量定义
    Private lAcdBadFlag As Integer
    Private lAcdBadLevel As Integer

    '文本变量定义
    Private strAcdBadType As String

    '数值变量定义
    Private cAcdBadValue As Decimal
    Private cAcdBadFeePre As Decimal
    Private cAcdBadFeeFact As Decimal

    '文本变量定义
    Private strAcdBadNote As String

    '整型变量定义
    Private lAcdType As Integer
    Private lAcdSatiLevel As Integer

    '文本变量定义
    Private strAcdReson As String
    Private strAcdAdvise As String

    '数值变量定义
    Private cAcdPoint As Decimal

    '文本变量定义
    Private strAcdNote As String
    Private strMakingPerson As String

    '日期变量定义
    Private dtMakingDate As Date

    '数值变量定义
    Private cAcdOpPoint As Decimal

    '整型变量定义
    Private lAcdFromCompObj As Integer

#End Region

#Region "类构造函数"

    ''' <summary>
    ''' Starts as an empty new record with AccidentID -1 and status omsNew, so the first SaveToDB
    ''' inserts unless LoadFromDB is called first.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()

    End Sub

#End Region

#Region "接口属性定义"

    ''' <summary>
    ''' Stores the server only when DB_IsConnect reports a connection; on False the previously
    ''' stored G_objService is left as it was, so a caller that ignores the result keeps working
    ''' against whatever was there before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        '对象状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns the status with no check of the transition, so a caller can force omsLoad to
            ' make SaveToDB skip writing, or omsNew to make it insert the current values as
            ' another row.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property AccidentID() As Integer
        Get
            AccidentID = lAccidentID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike every other setter, this one neither skips equal values nor calls
            ' ChangeObjStatus, so changing the key leaves the status alone; in omsEdit the next
            ' update then targets the new key, and LoadFromDB with no argument reads it.
            lAccidentID = Value
        End Set
    End Property


    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern: an unchanged value exits early, so
            ' re-assigning what was loaded or saved leaves omsLoad in place and SaveToDB stays a
            ' no-op, while a real change goes through ChangeObjStatus.
            If lOrderBillID = Value Then Exit Property
            lOrderBillID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID = Value Then Exit Property
            lTruckBillID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID = Value Then Exit Property
            lConBillID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID = Value Then Exit Property
            lTrkCarBillID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property ExPressID() As Integer
        Get
            ExPressID = lExPressID
        End Get
        Set(ByVal Value As Integer)
            If lExPressID = Value Then Exit Property
            lExPressID = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdInnerType() As Integer
        Get
            AcdInnerType = lAcdInnerType
        End Get
        Set(ByVal Value As Integer)
            If lAcdInnerType = Value Then Exit Property
            lAcdInnerType = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdCompLevel() As Integer
        Get
            AcdCompLevel = lAcdCompLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdCompLevel = Value Then Exit Property
            lAcdCompLevel = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdCompType() As String
        Get
            AcdCompType = strAcdCompType
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and an empty string as equal, so setting Nothing
            ' over an empty field counts as no change and the status stays put.
            If strAcdCompType = Value Then Exit Property
            strAcdCompType = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdCompObjNo() As String
        Get
            AcdCompObjNo = strAcdCompObjNo
        End Get
        Set(ByVal Value As String)
            If strAcdCompObjNo = Value Then Exit Property
            strAcdCompObjNo = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdCompSen() As String
        Get
            AcdCompSen = strAcdCompSen
        End Get
        Set(ByVal Value As String)
            If strAcdCompSen = Value Then Exit Property
            strAcdCompSen = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdCompPerson() As String
        Get
            AcdCompPerson = strAcdCompPerson
        End Get
        Set(ByVal Value As String)
            If strAcdCompPerson = Value Then Exit Property
            strAcdCompPerson = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadFlag() As Integer
        Get
            AcdBadFlag = lAcdBadFlag
        End Get
        Set(ByVal Value As Integer)
            If lAcdBadFlag = Value Then Exit Property
            lAcdBadFlag = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadLevel() As Integer
        Get
            AcdBadLevel = lAcdBadLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdBadLevel = Value Then Exit Property
            lAcdBadLevel = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadType() As String
        Get
            AcdBadType = strAcdBadType
        End Get
        Set(ByVal Value As String)
            If strAcdBadType = Value Then Exit Property
            strAcdBadType = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadValue() As Decimal
        Get
            AcdBadValue = cAcdBadValue
        End Get
        Set(ByVal Value As Decimal)
            If cAcdBadValue = Value Then Exit Property
            cAcdBadValue = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadFeePre() As Decimal
        Get
            AcdBadFeePre = cAcdBadFeePre
        End Get
        Set(ByVal Value As Decimal)
            If cAcdBadFeePre = Value Then Exit Property
            cAcdBadFeePre = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadFeeFact() As Decimal
        Get
            AcdBadFeeFact = cAcdBadFeeFact
        End Get
        Set(ByVal Value As Decimal)
            If cAcdBadFeeFact = Value Then Exit Property
            cAcdBadFeeFact = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdBadNote() As String
        Get
            AcdBadNote = strAcdBadNote
        End Get
        Set(ByVal Value As String)
            If strAcdBadNote = Value Then Exit Property
            strAcdBadNote = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdType() As Integer
        Get
            AcdType = lAcdType
        End Get
        Set(ByVal Value As Integer)
            If lAcdType = Value Then Exit Property
            lAcdType = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdSatiLevel() As Integer
        Get
            AcdSatiLevel = lAcdSatiLevel
        End Get
        Set(ByVal Value As Integer)
            If lAcdSatiLevel = Value Then Exit Property
            lAcdSatiLevel = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdReson() As String
        Get
            AcdReson = strAcdReson
        End Get
        Set(ByVal Value As String)
            If strAcdReson = Value Then Exit Property
            strAcdReson = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdAdvise() As String
        Get
            AcdAdvise = strAcdAdvise
        End Get
        Set(ByVal Value As String)
            If strAcdAdvise = Value Then Exit Property
            strAcdAdvise = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdPoint() As Decimal
        Get
            AcdPoint = cAcdPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdPoint = Value Then Exit Property
            cAcdPoint = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdNote() As String
        Get
            AcdNote = strAcdNote
        End Get
        Set(ByVal Value As String)
            If strAcdNote = Value Then Exit Property
            strAcdNote = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property MakingPerson() As String
        Get
            MakingPerson = strMakingPerson
        End Get
        Set(ByVal Value As String)
            If strMakingPerson = Value Then Exit Property
            strMakingPerson = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare in full, including fractions of a second, so a value that differs only
            ' below one second still marks the object edited even though both SQL builders write
            ' whole seconds only.
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdOpPoint() As Decimal
        Get
            AcdOpPoint = cAcdOpPoint
        End Get
        Set(ByVal Value As Decimal)
            If cAcdOpPoint = Value Then Exit Property
            cAcdOpPoint = Value
            ChangeObjStatus()
        End Set
    End Property


    Public Property AcdFromCompObj() As Integer
        Get
            AcdFromCompObj = lAcdFromCompObj
        End Get
        Set(ByVal Value As Integer)
            If lAcdFromCompObj = Value Then Exit Property
            lAcdFromCompObj = Value
            ChangeObjStatus()
        End Set
    End Property


#End Region

    ''' <summary>
    ''' Reads the row for lKey, or for the current AccidentID when lKey is omitted or negative; a
    ''' key still negative after that fallback, such as -1 on a fresh object, returns False without
    ''' touching the database.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '数据库载入

        If lKey < 0 Then lKey = lAccidentID
        If lKey < 0 Then LoadFromDB = False : Exit Function

        ' On success the status becomes omsEdit rather than omsLoad, so a SaveToDB straight after
        ' loading issues an UPDATE with the loaded values; on failure ClearData wipes the object,
        ' AccidentID becomes -1 and a later save inserts.
        If (LoadDataFromDB(lKey) = True) Then
            lAccidentID = lKey
            lObjStatus = SysObjStatusConstants.omsEdit
            LoadFromDB = True
        Else
            ClearData()
            LoadFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Turns the object into a copy of an existing row that the next SaveToDB stores as a new row,
    ''' taking the values from the database or, when already synced on that key, from memory.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lAccidentID
        ' Same key fallback as LoadFromDB: an omitted key copies the object's own row, and a fresh
        ' object with AccidentID -1 returns False.
        If lKey < 0 Then CopyFromDB = False : Exit Function

        ' omsLoad is reached through a successful SaveToDB or the ObjStatus setter, so the values
        ' in memory already match this key's row and no reread is done. As on the reload path,
        ' AccidentID drops to -1 and the status flips to omsNew.
        If lKey = lAccidentID And lObjStatus = SysObjStatusConstants.omsLoad Then
            lAccidentID = -1
            lObjStatus = SysObjStatusConstants.omsNew
            CopyFromDB = True : Exit Function
        End If

        ' LoadFromDB sets AccidentID and omsEdit, which the next two lines override; on failure it
        ' has already run ClearData, so a failed copy leaves an empty new record behind.
        If LoadFromDB(lKey) = True Then

            lAccidentID = -1
            lObjStatus = SysObjStatusConstants.omsNew
            CopyFromDB = True

        Else
            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        '保存到数据库，新增或者更新
        Dim strSQL As String = String.Empty

        Try

            ' A save in omsLoad returns True without building any SQL, so calling SaveToDB twice
            ' in a row writes at most once.
            Select Case lObjStatus
                Case SysObjStatusConstants.omsNew
                    strSQL = GetInsertSQL()
                    ' The value from DB_GetInsertID is taken as the new key; 0 or below counts as
                    ' failure but still lands in lAccidentID, and the status stays omsNew so a
                    ' retry inserts again.
                    lAccidentID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccidentID > 0 Then
                        lObjStatus = SysObjStatusConstants.omsLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.omsEdit
                    strSQL = GetUpdateSQL()
                    ' GetUpdateSQL keys on lAccidentID and sets every column from the current
                    ' fields, not only the ones changed through setters.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.omsLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.omsLoad
                    SaveToDB = True
                ' omsOld and any other status not listed above reach this branch, so such an
                ' object can never be saved until its status is changed.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select

        Catch ex As Exception
            ' Exceptions from building or running the SQL end here without touching the status, so
            ' the same save can be attempted again.
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try

    End Function

    ''' <summary>
    ''' Deletes by lKey or the current AccidentID. The row is read first so a missing key stops with
    ''' an error before any DELETE runs; that read overwrites the non-key fields with the target
    ''' row's values.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty

        If lKey < 0 Then lKey = lAccidentID
        If lKey < 0 Then strErrorMsg = "请输入删除编号!" : Return False
        If (LoadDataFromDB(lKey) = False) Then strErrorMsg = "LoadDataFromDB错误!" : Return False

        ' For lKey 7 the statement is Delete From SvcOrderAccident Where AccidentID= 7.
        strSQL = "Delete From SvcOrderAccident Where AccidentID= " & lKey

        Try
            ' A successful delete leaves a blank new record through ClearData; on failure the
            ' object keeps the values just read from lKey's row, while AccidentID and status stay
            ' as they were.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.omsNew
                ClearData()
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Delete = False
        End Try

    End Function

    ''' <summary>
    ''' Fills every field except AccidentID and the status from the first row matching lKey; callers
    ''' set those two themselves. A Nothing or empty result returns False before any field changes.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsData As DataTable
        Try

            ' For lKey 42 the query is Select * From SvcOrderAccident Where AccidentID= 42.
            rsData = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderAccident Where AccidentID= " & lKey, False)

            If rsData Is Nothing Then Return False
            If rsData.Rows.Count = 0 Then Return False

            ' Fields are assigned one at a time, so an exception part way through leaves the
            ' earlier fields overwritten and the later ones holding their previous values; numbers
            ' pass through SB_MyVal and then CInt or CDec into the field's type.
            lOrderBillID = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("OrderBillID")))
            lTruckBillID = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("TruckBillID")))
            lConBillID = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("ConBillID")))
            lTrkCarBillID = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("TrkCarBillID")))
            lExPressID = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("ExPressID")))
            lAcdInnerType = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdInnerType")))
            lAcdCompLevel = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdCompLevel")))

            strAcdCompType = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdCompType"))
            strAcdCompObjNo = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdCompObjNo"))
            strAcdCompSen = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdCompSen"))
            strAcdCompPerson = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdCompPerson"))

            lAcdBadFlag = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdBadFlag")))
            lAcdBadLevel = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdBadLevel")))

            strAcdBadType = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdBadType"))

            cAcdBadValue = CDec(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdBadValue")))
            cAcdBadFeePre = CDec(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdBadFeePre")))
            cAcdBadFeeFact = CDec(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdBadFeeFact")))

            strAcdBadNote = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdBadNote"))

            lAcdType = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdType")))
            lAcdSatiLevel = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdSatiLevel")))

            strAcdReson = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdReson"))
            strAcdAdvise = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdAdvise"))

            cAcdPoint = CDec(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdPoint")))

            strAcdNote = G_objService.SB_MyTrim(rsData.Rows(0).Item("AcdNote"))
            strMakingPerson = G_objService.SB_MyTrim(rsData.Rows(0).Item("MakingPerson"))
            dtMakingDate = G_objService.DB_MyDate(rsData.Rows(0).Item("MakingDate"))

            cAcdOpPoint = CDec(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdOpPoint")))
            lAcdFromCompObj = CInt(G_objService.SB_MyVal(rsData.Rows(0).Item("AcdFromCompObj")))

            LoadDataFromDB = True
        Catch ex As Exception
            ' The exception is logged under this method's name and not copied to strErrorMsg, so
            ' Delete reports its own fixed text instead of the real cause.
            G_objService.Sys_WriteDebug("SvcOrderAccident.LoadDataFromDB", ex.Message)
            LoadDataFromDB = False
        End Try

    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets all 28 data columns and keys it on lAccidentID; numbers are
    ''' concatenated as they are, text goes through SB_FormatSQLString inside single quotes, and the
    ''' date is quoted in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Public Function GetUpdateSQL() As String

        GetUpdateSQL = "Update SvcOrderAccident Set "
        ' With the ClearData defaults the text begins Update SvcOrderAccident Set OrderBillID
        ' =-1,TruckBillID =-1, and ends MakingDate ='1900-01-01 00:00:00',AcdOpPoint
        ' =0,AcdFromCompObj =0 Where AccidentID =-1.
        GetUpdateSQL = GetUpdateSQL & "OrderBillID =" & lOrderBillID & ","
        GetUpdateSQL = GetUpdateSQL & "TruckBillID =" & lTruckBillID & ","
        GetUpdateSQL = GetUpdateSQL & "ConBillID =" & lConBillID & ","
        GetUpdateSQL = GetUpdateSQL & "TrkCarBillID =" & lTrkCarBillID & ","
        GetUpdateSQL = GetUpdateSQL & "ExPressID =" & lExPressID & ","
        GetUpdateSQL = GetUpdateSQL & "AcdInnerType =" & lAcdInnerType & ","
        GetUpdateSQL = GetUpdateSQL & "AcdCompLevel =" & lAcdCompLevel & ","
        GetUpdateSQL = GetUpdateSQL & "AcdCompType ='" & G_objService.SB_FormatSQLString(strAcdCompType) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdCompObjNo ='" & G_objService.SB_FormatSQLString(strAcdCompObjNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdCompSen ='" & G_objService.SB_FormatSQLString(strAcdCompSen) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdCompPerson ='" & G_objService.SB_FormatSQLString(strAcdCompPerson) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdBadFlag =" & lAcdBadFlag & ","
        GetUpdateSQL = GetUpdateSQL & "AcdBadLevel =" & lAcdBadLevel & ","
        GetUpdateSQL = GetUpdateSQL & "AcdBadType ='" & G_objService.SB_FormatSQLString(strAcdBadType) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdBadValue =" & cAcdBadValue & ","
        GetUpdateSQL = GetUpdateSQL & "AcdBadFeePre =" & cAcdBadFeePre & ","
        GetUpdateSQL = GetUpdateSQL & "AcdBadFeeFact =" & cAcdBadFeeFact & ","
        GetUpdateSQL = GetUpdateSQL & "AcdBadNote ='" & G_objService.SB_FormatSQLString(strAcdBadNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdType =" & lAcdType & ","
        GetUpdateSQL = GetUpdateSQL & "AcdSatiLevel =" & lAcdSatiLevel & ","
        GetUpdateSQL = GetUpdateSQL & "AcdReson ='" & G_objService.SB_FormatSQLString(strAcdReson) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdAdvise ='" & G_objService.SB_FormatSQLString(strAcdAdvise) & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdPoint =" & cAcdPoint & ","
        GetUpdateSQL = GetUpdateSQL & "AcdNote ='" & G_objService.SB_FormatSQLString(strAcdNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPerson ='" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "AcdOpPoint =" & cAcdOpPoint & ","
        ' The last column carries no trailing comma, so a column appended after it needs one added
        ' here.
        GetUpdateSQL = GetUpdateSQL & "AcdFromCompObj =" & lAcdFromCompObj & ""
        ' SaveToDB calls this only in omsEdit, which LoadFromDB or a setter after a successful
        ' save produces, so lAccidentID then holds a loaded or inserted key unless a caller has
        ' set ObjStatus or AccidentID directly.
        GetUpdateSQL = GetUpdateSQL & " Where AccidentID =" & lAccidentID

    End Function

    ''' <summary>
    ''' Builds an INSERT for the same 28 columns as GetUpdateSQL, leaving out AccidentID, which
    ''' SaveToDB takes from DB_GetInsertID. Adding a column means changing both lists here plus
    ''' GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Public Function GetInsertSQL() As String

        GetInsertSQL = "Insert Into SvcOrderAccident ("
        GetInsertSQL = GetInsertSQL & "OrderBillID,"
        GetInsertSQL = GetInsertSQL & "TruckBillID,"
        GetInsertSQL = GetInsertSQL & "ConBillID,"
        GetInsertSQL = GetInsertSQL & "TrkCarBillID,"
        GetInsertSQL = GetInsertSQL & "ExPressID,"
        GetInsertSQL = GetInsertSQL & "AcdInnerType,"
        GetInsertSQL = GetInsertSQL & "AcdCompLevel,"
        GetInsertSQL = GetInsertSQL & "AcdCompType,"
        GetInsertSQL = GetInsertSQL & "AcdCompObjNo,"
        GetInsertSQL = GetInsertSQL & "AcdCompSen,"
        GetInsertSQL = GetInsertSQL & "AcdCompPerson,"
        GetInsertSQL = GetInsertSQL & "AcdBadFlag,"
        GetInsertSQL = GetInsertSQL & "AcdBadLevel,"
        GetInsertSQL = GetInsertSQL & "AcdBadType,"
        GetInsertSQL = GetInsertSQL & "AcdBadValue,"
        GetInsertSQL = GetInsertSQL & "AcdBadFeePre,"
        GetInsertSQL = GetInsertSQL & "AcdBadFeeFact,"
        GetInsertSQL = GetInsertSQL & "AcdBadNote,"
        GetInsertSQL = GetInsertSQL & "AcdType,"
        GetInsertSQL = GetInsertSQL & "AcdSatiLevel,"
        GetInsertSQL = GetInsertSQL & "AcdReson,"
        GetInsertSQL = GetInsertSQL & "AcdAdvise,"
        GetInsertSQL = GetInsertSQL & "AcdPoint,"
        GetInsertSQL = GetInsertSQL & "AcdNote,"
        GetInsertSQL = GetInsertSQL & "MakingPerson,"
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        GetInsertSQL = GetInsertSQL & "AcdOpPoint,"
        GetInsertSQL = GetInsertSQL & "AcdFromCompObj"
        GetInsertSQL = GetInsertSQL & ") Values("
        ' Values follow exactly the column order above: positions 8 to 11 are the four quoted
        ' AcdComp texts and position 26 is the quoted MakingDate, so a shift in either list puts
        ' values into the wrong columns.
        GetInsertSQL = GetInsertSQL & lOrderBillID & ","
        GetInsertSQL = GetInsertSQL & lTruckBillID & ","
        GetInsertSQL = GetInsertSQL & lConBillID & ","
        GetInsertSQL = GetInsertSQL & lTrkCarBillID & ","
        GetInsertSQL = GetInsertSQL & lExPressID & ","
        GetInsertSQL = GetInsertSQL & lAcdInnerType & ","
        GetInsertSQL = GetInsertSQL & lAcdCompLevel & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompType) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompObjNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompSen) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdCompPerson) & "',"
        GetInsertSQL = GetInsertSQL & lAcdBadFlag & ","
        GetInsertSQL = GetInsertSQL & lAcdBadLevel & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdBadType) & "',"
        GetInsertSQL = GetInsertSQL & cAcdBadValue & ","
        GetInsertSQL = GetInsertSQL & cAcdBadFeePre & ","
        GetInsertSQL = GetInsertSQL & cAcdBadFeeFact & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdBadNote) & "',"
        GetInsertSQL = GetInsertSQL & lAcdType & ","
        GetInsertSQL = GetInsertSQL & lAcdSatiLevel & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdReson) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdAdvise) & "',"
        GetInsertSQL = GetInsertSQL & cAcdPoint & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAcdNote) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
        ' A MakingDate never set since ClearData goes out as '1900-01-01 00:00:00'.
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & cAcdOpPoint & ","
        GetInsertSQL = GetInsertSQL & lAcdFromCompObj & ""
        GetInsertSQL = GetInsertSQL & ")"

    End Function

    ''' <summary>
    ''' Resets to a blank new record: status omsNew, AccidentID and the five bill and express IDs
    ''' -1, other numbers 0, texts empty and MakingDate 1900-01-01.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '空白数据
        lObjStatus = SysObjStatusConstants.omsNew
        lAccidentID = -1
        lOrderBillID = -1
        lTruckBillID = -1
        lConBillID = -1
        lTrkCarBillID = -1
        lExPressID = -1
        lAcdInnerType = 0
        lAcdCompLevel = 0
        strAcdCompType = ""
        strAcdCompObjNo = ""
        strAcdCompSen = ""
        strAcdCompPerson = ""
        lAcdBadFlag = 0
        lAcdBadLevel = 0
        strAcdBadType = ""
        cAcdBadValue = 0D
        cAcdBadFeePre = 0D
        cAcdBadFeeFact = 0D
        strAcdBadNote = ""
        lAcdType = 0
        lAcdSatiLevel = 0
        strAcdReson = ""
        strAcdAdvise = ""
        cAcdPoint = 0D
        strAcdNote = ""
        strMakingPerson = ""
        dtMakingDate = CDate("1900-01-01")
        cAcdOpPoint = 0D
        lAcdFromCompObj = 0
    End Sub

    ''' <summary>
    ''' Called only from the constructor, so every new object starts in the ClearData state.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()

        ' Only omsLoad moves, to omsEdit, so a synced record is updated by the next SaveToDB;
        ' omsNew stays new so edits before the first save still insert, and omsEdit and omsOld are
        ' left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.omsNew
                '新增对象
            Case SysObjStatusConstants.omsEdit
                '编辑对象
            Case SysObjStatusConstants.omsLoad
                lObjStatus = SysObjStatusConstants.omsEdit
            Case SysObjStatusConstants.omsOld
                '删除对象
        End Select

    End Sub

    '}################ END of Class ################

End Class
