' Holds one row of the SvcOrderPic table in memory and loads, copies, saves and deletes it by
' building SQL text that runs through G_objService. The setters record edits through
' ChangeObjStatus, which moves a loaded object to UpDate. SaveToDB then reads that status and
' chooses an insert, an update or no action. A connected server must be in G_objService, for
' example through SetService, before any database method runs. The usual sequence is to fill a new
' object or call LoadFromDB or CopyFromDB, then set properties, then call SaveToDB. Failures
' return False and append text to ErrorMessage.
Imports CalvoBex

Public Class SvcOrderPic
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB. It starts as Create through ClearData in the constructor, becomes Load
    ''' after a successful load or save, and becomes UpDate when a tracked setter changes a value on
    ''' a loaded object.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Nothing in this class resets this field; it is only appended to. After several failed calls
    ''' it holds each message one after another.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. A value of -1 marks an object that is not yet in the database. The
    ''' insert sets it, and load, update and delete use it as their key.
    ''' </summary>
    Private lOrderPicID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strPicDocumentNo As String
    Private strPicFileName As String
    Private strPicPath As String
    Private strPicNote As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, so an insert writes that value when MakingDate is never
    ''' assigned.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strPicSize As String
    Private lOutID1 As Integer
    Private lOutID2 As Integer
    Private lOutID3 As Integer
    Private lOutID4 As Integer
    Private lOutID5 As Integer
    Private lPicFromType As Integer
    Private lPicShowType As Integer
    Private lInnerType As Integer
    Private strDateTypeNo As String
    Private lWMSInPreMainID As Integer
    Private lWMSInMainID As Integer
    Private lWMSOutPreMainID As Integer
    Private lWMSOutMainID As Integer
    Private lTrkCarBillID As Integer
    Private lTrkTruckBillID As Integer
    Private lTrkProcessID As Integer
    Private lConBillID As Integer
    Private strMTKeyNo As String
    Private lMTType As Integer
    Private lB2CExpressID As Integer
    Private lMstType As Integer
    ''' <summary>
    ''' Decimal coordinates are written unquoted with CStr in both SQL builders and reset to 0 by
    ''' ClearData.
    ''' </summary>
    Private cPicLatitude As Decimal
    Private cPicLongitude As Decimal
    Private strPicLocation As String

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object starts as Create with ID -1 and its
    ''' first SaveToDB inserts a row.
    ''' </summary>
    Sub New()
        MyBase.New()
        '设置数据模型的默认变量值,有些可能需要参考数据库表中的缺省值,如在缺省的数据库表的Field.DefaultValue中定义
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when it reports a connection. Otherwise G_objService keeps whatever
    ''' it held before and the caller gets False.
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
    ''' The setter writes the field directly and skips ChangeObjStatus, so a caller can force a
    ''' state. Setting Create makes the next SaveToDB insert a new row with a new OrderPicID.
    ''' Setting Load makes SaveToDB ignore pending edits.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        'Description:对象的状态,Load后的状态为SysObjLoad,新增调用函数后变量为SysObjCreate,
        'Create适用于直接在内存中设置对象的变量值
        'Argument: 0 for Create,1 for Load,2 for UpDate 
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. For example, with row 42
    ''' loaded, setting OrderPicID to 43 leaves the status at Load, so SaveToDB writes nothing. If
    ''' the status was already UpDate, the update targets row 43.
    ''' </summary>
    Public Property OrderPicID() As Integer
        Get
            OrderPicID = lOrderPicID
        End Get
        Set(ByVal Value As Integer)
            lOrderPicID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each tracked setter follows this pattern: store and notify only on a real change.
            ' Assigning the same value again keeps a loaded object at Load and avoids a needless
            ' UPDATE.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicDocumentNo() As String
        Get
            PicDocumentNo = strPicDocumentNo
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing as equal to "". Assigning Nothing to an empty field
            ' therefore counts as no change, and the field stays "".
            If strPicDocumentNo <> Value Then
                strPicDocumentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicFileName() As String
        Get
            PicFileName = strPicFileName
        End Get
        Set(ByVal Value As String)
            If strPicFileName <> Value Then
                strPicFileName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicPath() As String
        Get
            PicPath = strPicPath
        End Get
        Set(ByVal Value As String)
            If strPicPath <> Value Then
                strPicPath = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicNote() As String
        Get
            PicNote = strPicNote
        End Get
        Set(ByVal Value As String)
            If strPicNote <> Value Then
                strPicNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by full value, so the same day with a different time of day counts as
            ' a change.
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

    Public Property PicSize() As String
        Get
            PicSize = strPicSize
        End Get
        Set(ByVal Value As String)
            If strPicSize <> Value Then
                strPicSize = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutID1() As Integer
        Get
            OutID1 = lOutID1
        End Get
        Set(ByVal Value As Integer)
            If lOutID1 <> Value Then
                lOutID1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutID2() As Integer
        Get
            OutID2 = lOutID2
        End Get
        Set(ByVal Value As Integer)
            If lOutID2 <> Value Then
                lOutID2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutID3() As Integer
        Get
            OutID3 = lOutID3
        End Get
        Set(ByVal Value As Integer)
            If lOutID3 <> Value Then
                lOutID3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutID4() As Integer
        Get
            OutID4 = lOutID4
        End Get
        Set(ByVal Value As Integer)
            If lOutID4 <> Value Then
                lOutID4 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutID5() As Integer
        Get
            OutID5 = lOutID5
        End Get
        Set(ByVal Value As Integer)
            If lOutID5 <> Value Then
                lOutID5 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '0=Unknow  1=PhotoFromAOC  
    Public Property PicFromType() As Integer
        Get
            PicFromType = lPicFromType
        End Get
        Set(ByVal Value As Integer)
            If lPicFromType <> Value Then
                lPicFromType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '0=Normal  1=HasStamped(外箱上加了印，表示里面有特效要求)  
    Public Property PicShowType() As Integer
        Get
            PicShowType = lPicShowType
        End Get
        Set(ByVal Value As Integer)
            If lPicShowType <> Value Then
                lPicShowType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InnerType() As Integer
        Get
            InnerType = lInnerType
        End Get
        Set(ByVal Value As Integer)
            If lInnerType <> Value Then
                lInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DateTypeNo() As String
        Get
            DateTypeNo = strDateTypeNo
        End Get
        Set(ByVal Value As String)
            If strDateTypeNo <> Value Then
                strDateTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInPreMainID() As Integer
        Get
            WMSInPreMainID = lWMSInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInPreMainID <> Value Then
                lWMSInPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInMainID() As Integer
        Get
            WMSInMainID = lWMSInMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSInMainID <> Value Then
                lWMSInMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOutPreMainID() As Integer
        Get
            WMSOutPreMainID = lWMSOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutPreMainID <> Value Then
                lWMSOutPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOutMainID() As Integer
        Get
            WMSOutMainID = lWMSOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lWMSOutMainID <> Value Then
                lWMSOutMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrkTruckBillID() As Integer
        Get
            TrkTruckBillID = lTrkTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkTruckBillID <> Value Then
                lTrkTruckBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkProcessID() As Integer
        Get
            TrkProcessID = lTrkProcessID
        End Get
        Set(ByVal Value As Integer)
            If lTrkProcessID <> Value Then
                lTrkProcessID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MTKeyNo() As String
        Get
            MTKeyNo = strMTKeyNo
        End Get
        Set(ByVal Value As String)
            If strMTKeyNo <> Value Then
                strMTKeyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTType() As Integer
        Get
            MTType = lMTType
        End Get
        Set(ByVal Value As Integer)
            If lMTType <> Value Then
                lMTType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CExpressID() As Integer
        Get
            B2CExpressID = lB2CExpressID
        End Get
        Set(ByVal Value As Integer)
            If lB2CExpressID <> Value Then
                lB2CExpressID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstType() As Integer
        Get
            MstType = lMstType
        End Get
        Set(ByVal Value As Integer)
            If lMstType <> Value Then
                lMstType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicLatitude() As Decimal
        Get
            PicLatitude = cPicLatitude
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros, so 1.50 and 1.5 are equal here and no
            ' status change happens.
            If cPicLatitude <> Value Then
                cPicLatitude = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicLongitude() As Decimal
        Get
            PicLongitude = cPicLongitude
        End Get
        Set(ByVal Value As Decimal)
            If cPicLongitude <> Value Then
                cPicLongitude = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PicLocation() As String
        Get
            PicLocation = strPicLocation
        End Get
        Set(ByVal Value As String)
            If strPicLocation <> Value Then
                strPicLocation = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '与数据库有关的基本操作函数LoadFromDB(lKey),CopyFromDB(lKey),SaveToDB()

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' With the default lKey of -1, the current OrderPicID is used. On a fresh object that is
        ' also -1, so the next line returns False without querying and without writing an error
        ' message. A key of 0 passes this check and is queried.
        On Error GoTo L1
        Dim bolRet As Boolean
        If lKey < 0 Then lKey = lOrderPicID
        If lKey < 0 Then LoadFromDB = False : Exit Function
        bolRet = False
        ' Every failure path jumps to L1, where ClearData runs. A failed load therefore leaves a
        ' blank Create object with ID -1, and any previously loaded values are lost.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both when no row matches and when reading fails. Only
            ' the read failure adds text of its own.
            If LoadDataFromDB(lKey) Then lOrderPicID = lKey : bolRet = True Else GoTo L1
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success. From here the next setter that changes a value moves the status
        ' to UpDate.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjLoad
        LoadFromDB = bolRet
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    '由另一个对象复制对象数据，lKey为要复制的对象主键
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The result is an unsaved duplicate: field values from the source row, ID -1 and status
        ' Create. The next SaveToDB therefore inserts a new row and leaves the source untouched.
        Dim bolRet As Boolean
        If lKey < 0 Then lKey = lOrderPicID
        If lKey < 0 Then CopyFromDB = False : Exit Function
        '相同的记录
        If lKey = lOrderPicID And lObjStatus = SysConst.SysObjStatusConstants.SysObjLoad Then
            lOrderPicID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjCreate
            CopyFromDB = True
            Exit Function
        End If
        ' On failure LoadFromDB has already run ClearData, so a failed copy leaves a blank Create
        ' object.
        bolRet = LoadFromDB(lKey)
        If bolRet Then
            lOrderPicID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjCreate
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
        Exit Function
    End Function

    '保存对象到数据库中，如对象的ObjStatus为SysObjCreate时，执行insert SQL插入数据到库中,
    '如对象的ObjStatus为SysObjUpDate时，执行Update SQL更新数据到库中,如对象的ObjStatus为SysObjLoad时，
    '或LoadFromDB,Copy后没有改变过数据则不做任何操作
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        Dim bolRet As Boolean
        If G_objService.DB_IsConnect Then
            ' Example: a new object with OrderBillID 57 takes the Create branch. Once the insert
            ' returns a key such as 1001, the object holds OrderPicID 1001 with status Load, and a
            ' second SaveToDB without edits does nothing.
            Select Case lObjStatus
                ' CheckHBillID runs before GetInsertSQL so that any HBillID it fills in is written
                ' into the inserted row.
                Case SysConst.SysObjStatusConstants.SysObjCreate
                    '通过HBillID找出MBillID或通过MBillID找出HBillID
                    Call CheckHBillID()
                    '执行插入的SQL语句
                    strSQL = GetInsertSQL()
                    ' The returned key replaces lOrderPicID even when it is 0 or less. In that
                    ' case the object keeps that value and stays in Create.
                    lOrderPicID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderPicID > 0 Then lObjStatus = SysConst.SysObjStatusConstants.SysObjLoad : bolRet = True Else strErrorMsg = "新增数据错误!" : GoTo L1
                Case SysConst.SysObjStatusConstants.SysObjUpDate
                    strSQL = GetUpdateSQL
                    '执行更新的SQL语句
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then lObjStatus = SysConst.SysObjStatusConstants.SysObjLoad : bolRet = True Else strErrorMsg = "更新数据错误!" : GoTo L1
                ' Load means nothing changed since the last load or save, so no SQL runs and the
                ' result is True.
                Case SysConst.SysObjStatusConstants.SysObjLoad
                    bolRet = True
                ' SysObjDelete lands here, along with any other value. ChangeObjStatus never
                ' leaves Delete, so such an object cannot be saved until ObjStatus is set again.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bolRet
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    '由主键删除对象和数据库中的数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' The key defaults to the current OrderPicID. ClearData runs after any successful delete,
        ' even when the deleted key is not the loaded one. For example, Delete(50) while holding
        ' row 42 blanks this object, while row 42 itself remains in the table.
        Dim strSQL As String
        On Error GoTo L1
        Dim bolRet As Boolean
        If lKey < 0 Then lKey = lOrderPicID
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        bolRet = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SvcOrderPic Where OrderPicID= " & CStr(lKey)
            '执行删除的SQL语句
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then lObjStatus = SysConst.SysObjStatusConstants.SysObjCreate : bolRet = True Else strErrorMsg = "删除数据错误!" : GoTo L1
            bolRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Call ClearData()
        Delete = bolRet
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function


    ''' <summary>
    ''' Runs one SELECT by key and copies every column into the fields. It returns True only when a
    ''' row exists and every read succeeds. Each name in rst.Fields must match a table column,
    ''' because a missing name raises an error that lands at L0.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rst As ADODB.Recordset
        Dim bolBOF As Boolean

        rst = G_objService.DB_ExecSelectSQL("Select * From SvcOrderPic Where OrderPicID = " & CStr(lKey), False)

        ' EOF straight after the query means no row has this key. Exit Function returns the
        ' default False, and the fields stay as they were for the caller to clear.
        If rst.EOF = True Then
            rst.Close()
            bolBOF = False
            Exit Function
        Else
            bolBOF = True
        End If

        ' Numeric columns go through SB_MyVal, text through SB_MyTrim and MakingDate through
        ' DB_MyDate before being stored.
        lOrderPicID = G_objService.SB_MyVal(rst.Fields("OrderPicID").Value)
        lOrderBillID = G_objService.SB_MyVal(rst.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rst.Fields("HBillID").Value)
        strPicDocumentNo = G_objService.SB_MyTrim(rst.Fields("PicDocumentNo").Value)
        strPicFileName = G_objService.SB_MyTrim(rst.Fields("PicFileName").Value)
        strPicPath = G_objService.SB_MyTrim(rst.Fields("PicPath").Value)
        strPicNote = G_objService.SB_MyTrim(rst.Fields("PicNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rst.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rst.Fields("MakingPersonNo").Value)
        strPicSize = G_objService.SB_MyTrim(rst.Fields("PicSize").Value)
        lOutID1 = G_objService.SB_MyVal(rst.Fields("OutID1").Value)
        lOutID2 = G_objService.SB_MyVal(rst.Fields("OutID2").Value)
        lOutID3 = G_objService.SB_MyVal(rst.Fields("OutID3").Value)
        lOutID4 = G_objService.SB_MyVal(rst.Fields("OutID4").Value)
        lOutID5 = G_objService.SB_MyVal(rst.Fields("OutID5").Value)
        lPicFromType = G_objService.SB_MyVal(rst.Fields("PicFromType").Value)
        lPicShowType = G_objService.SB_MyVal(rst.Fields("PicShowType").Value)
        lInnerType = G_objService.SB_MyVal(rst.Fields("InnerType").Value)
        strDateTypeNo = G_objService.SB_MyTrim(rst.Fields("DateTypeNo").Value)
        lWMSInPreMainID = G_objService.SB_MyVal(rst.Fields("WMSInPreMainID").Value)
        lWMSInMainID = G_objService.SB_MyVal(rst.Fields("WMSInMainID").Value)
        lWMSOutPreMainID = G_objService.SB_MyVal(rst.Fields("WMSOutPreMainID").Value)
        lWMSOutMainID = G_objService.SB_MyVal(rst.Fields("WMSOutMainID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(rst.Fields("TrkCarBillID").Value)
        lTrkTruckBillID = G_objService.SB_MyVal(rst.Fields("TrkTruckBillID").Value)
        lTrkProcessID = G_objService.SB_MyVal(rst.Fields("TrkProcessID").Value)
        lConBillID = G_objService.SB_MyVal(rst.Fields("ConBillID").Value)
        strMTKeyNo = G_objService.SB_MyTrim(rst.Fields("MTKeyNo").Value)
        lMTType = G_objService.SB_MyVal(rst.Fields("MTType").Value)
        lB2CExpressID = G_objService.SB_MyVal(rst.Fields("B2CExpressID").Value)
        lMstType = G_objService.SB_MyVal(rst.Fields("MstType").Value)
        cPicLatitude = G_objService.SB_MyVal(rst.Fields("PicLatitude").Value)
        cPicLongitude = G_objService.SB_MyVal(rst.Fields("PicLongitude").Value)
        strPicLocation = G_objService.SB_MyTrim(rst.Fields("PicLocation").Value)
        rst.Close()

        LoadDataFromDB = bolBOF
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing if DB_ExecSelectSQL itself failed, or already closed, so it
        ' is closed only when it exists and is open.
        If Not rst Is Nothing AndAlso rst.State <> ADODB.ObjectStateEnum.adStateClosed Then rst.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Writes every column except the key, whether or not it changed. Text is passed through
    ''' SB_FormatSQLString and quoted, numbers are unquoted CStr values, and the date uses a fixed
    ''' pattern. A new column needs matching edits here, in GetInsertSQL, LoadDataFromDB, ClearData
    ''' and a property.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim retSQL As String
        retSQL = "Update SvcOrderPic Set "
        retSQL = retSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        retSQL = retSQL & "HBillID=" & CStr(lHBillID) & ","
        retSQL = retSQL & "PicDocumentNo='" & G_objService.SB_FormatSQLString(strPicDocumentNo) & "',"
        retSQL = retSQL & "PicFileName='" & G_objService.SB_FormatSQLString(strPicFileName) & "',"
        retSQL = retSQL & "PicPath='" & G_objService.SB_FormatSQLString(strPicPath) & "',"
        retSQL = retSQL & "PicNote='" & G_objService.SB_FormatSQLString(strPicNote) & "',"
        ' The fixed 24-hour pattern keeps the text independent of regional date settings. For
        ' example, ClearData's default becomes '1900-01-01 00:00:00'.
        retSQL = retSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        retSQL = retSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        retSQL = retSQL & "PicSize='" & G_objService.SB_FormatSQLString(strPicSize) & "',"
        retSQL = retSQL & "OutID1=" & CStr(lOutID1) & ","
        retSQL = retSQL & "OutID2=" & CStr(lOutID2) & ","
        retSQL = retSQL & "OutID3=" & CStr(lOutID3) & ","
        retSQL = retSQL & "OutID4=" & CStr(lOutID4) & ","
        retSQL = retSQL & "OutID5=" & CStr(lOutID5) & ","
        retSQL = retSQL & "PicFromType=" & CStr(lPicFromType) & ","
        retSQL = retSQL & "PicShowType=" & CStr(lPicShowType) & ","
        retSQL = retSQL & "InnerType=" & CStr(lInnerType) & ","
        retSQL = retSQL & "DateTypeNo='" & G_objService.SB_FormatSQLString(strDateTypeNo) & "',"
        retSQL = retSQL & "WMSInPreMainID=" & CStr(lWMSInPreMainID) & ","
        retSQL = retSQL & "WMSInMainID=" & CStr(lWMSInMainID) & ","
        retSQL = retSQL & "WMSOutPreMainID=" & CStr(lWMSOutPreMainID) & ","
        retSQL = retSQL & "WMSOutMainID=" & CStr(lWMSOutMainID) & ","
        retSQL = retSQL & "TrkCarBillID=" & CStr(lTrkCarBillID) & ","
        retSQL = retSQL & "TrkTruckBillID=" & CStr(lTrkTruckBillID) & ","
        retSQL = retSQL & "TrkProcessID=" & CStr(lTrkProcessID) & ","
        retSQL = retSQL & "ConBillID=" & CStr(lConBillID) & ","
        retSQL = retSQL & "MTKeyNo='" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        retSQL = retSQL & "MTType=" & CStr(lMTType) & ","
        retSQL = retSQL & "B2CExpressID=" & CStr(lB2CExpressID) & ","
        retSQL = retSQL & "MstType=" & CStr(lMstType) & ","
        retSQL = retSQL & "PicLatitude=" & CStr(cPicLatitude) & ","
        retSQL = retSQL & "PicLongitude=" & CStr(cPicLongitude) & ","
        retSQL = retSQL & "PicLocation='" & G_objService.SB_FormatSQLString(strPicLocation) & "'"

        ' The WHERE clause uses lOrderPicID as it is at call time, so changing OrderPicID first
        ' redirects the update.
        retSQL = retSQL & " Where OrderPicID=" & CStr(lOrderPicID)
        GetUpdateSQL = retSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are matched by position, with 33 entries each. Both must
    ''' keep the same order and count. OrderPicID is left out because DB_GetInsertID returns the key
    ''' after the row is created.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim retSQL As String
        retSQL = "Insert Into SvcOrderPic ("
        retSQL = retSQL & "OrderBillID,"
        retSQL = retSQL & "HBillID,"
        retSQL = retSQL & "PicDocumentNo,"
        retSQL = retSQL & "PicFileName,"
        retSQL = retSQL & "PicPath,"
        retSQL = retSQL & "PicNote,"
        retSQL = retSQL & "MakingDate,"
        retSQL = retSQL & "MakingPersonNo,"
        retSQL = retSQL & "PicSize,"
        retSQL = retSQL & "OutID1,"
        retSQL = retSQL & "OutID2,"
        retSQL = retSQL & "OutID3,"
        retSQL = retSQL & "OutID4,"
        retSQL = retSQL & "OutID5,"
        retSQL = retSQL & "PicFromType,"
        retSQL = retSQL & "PicShowType,"
        retSQL = retSQL & "InnerType,"
        retSQL = retSQL & "DateTypeNo,"
        retSQL = retSQL & "WMSInPreMainID,"
        retSQL = retSQL & "WMSInMainID,"
        retSQL = retSQL & "WMSOutPreMainID,"
        retSQL = retSQL & "WMSOutMainID,"
        retSQL = retSQL & "TrkCarBillID,"
        retSQL = retSQL & "TrkTruckBillID,"
        retSQL = retSQL & "TrkProcessID,"
        retSQL = retSQL & "ConBillID,"
        retSQL = retSQL & "MTKeyNo,"
        retSQL = retSQL & "MTType,"
        retSQL = retSQL & "B2CExpressID,"
        retSQL = retSQL & "MstType,"
        retSQL = retSQL & "PicLatitude,"
        retSQL = retSQL & "PicLongitude,"
        ' This is the last column and has no trailing comma. A column added after it needs a comma
        ' here and in the value at the end of the list below.
        retSQL = retSQL & "PicLocation"

        retSQL = retSQL & ") Values("
        retSQL = retSQL & CStr(lOrderBillID) & ","
        retSQL = retSQL & CStr(lHBillID) & ","
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strPicDocumentNo) & "',"
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strPicFileName) & "',"
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strPicPath) & "',"
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strPicNote) & "',"
        retSQL = retSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strPicSize) & "',"
        retSQL = retSQL & CStr(lOutID1) & ","
        retSQL = retSQL & CStr(lOutID2) & ","
        retSQL = retSQL & CStr(lOutID3) & ","
        retSQL = retSQL & CStr(lOutID4) & ","
        retSQL = retSQL & CStr(lOutID5) & ","
        retSQL = retSQL & CStr(lPicFromType) & ","
        retSQL = retSQL & CStr(lPicShowType) & ","
        retSQL = retSQL & CStr(lInnerType) & ","
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strDateTypeNo) & "',"
        retSQL = retSQL & CStr(lWMSInPreMainID) & ","
        retSQL = retSQL & CStr(lWMSInMainID) & ","
        retSQL = retSQL & CStr(lWMSOutPreMainID) & ","
        retSQL = retSQL & CStr(lWMSOutMainID) & ","
        retSQL = retSQL & CStr(lTrkCarBillID) & ","
        retSQL = retSQL & CStr(lTrkTruckBillID) & ","
        retSQL = retSQL & CStr(lTrkProcessID) & ","
        retSQL = retSQL & CStr(lConBillID) & ","
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strMTKeyNo) & "',"
        retSQL = retSQL & CStr(lMTType) & ","
        retSQL = retSQL & CStr(lB2CExpressID) & ","
        retSQL = retSQL & CStr(lMstType) & ","
        retSQL = retSQL & CStr(cPicLatitude) & ","
        retSQL = retSQL & CStr(cPicLongitude) & ","
        retSQL = retSQL & "'" & G_objService.SB_FormatSQLString(strPicLocation) & "'"

        retSQL = retSQL & ")"
        GetInsertSQL = retSQL
    End Function

    ''' <summary>
    ''' Resets every field to its blank default: IDs to -1, type codes and coordinates to 0, text to
    ''' "", and the date to 1900-01-01. It also sets the status to Create. It is public, so a caller
    ''' can reuse an object for a new record.
    ''' </summary>
    Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjCreate
        lOrderPicID = -1
        lOrderBillID = -1
        lHBillID = -1
        strPicDocumentNo = ""
        strPicFileName = ""
        strPicPath = ""
        strPicNote = ""
        ' The string literal is converted implicitly to a Date.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strPicSize = ""
        lOutID1 = -1
        lOutID2 = -1
        lOutID3 = -1
        lOutID4 = -1
        lOutID5 = -1
        lPicFromType = 0
        lPicShowType = 0
        lInnerType = 0
        strDateTypeNo = ""
        lWMSInPreMainID = -1
        lWMSInMainID = -1
        lWMSOutPreMainID = -1
        lWMSOutMainID = -1
        lTrkCarBillID = -1
        lTrkTruckBillID = -1
        lTrkProcessID = -1
        lConBillID = -1
        strMTKeyNo = ""
        lMTType = 0
        lB2CExpressID = -1
        lMstType = 0
        cPicLatitude = 0
        cPicLongitude = 0
        strPicLocation = ""

    End Sub

    ''' <summary>
    ''' Blank defaults come entirely from ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
        '在此设置需要的默认值，如在缺省的数据库表的Field.DefaultValue中定义了，则不用设置
    End Sub

    ''' <summary>
    ''' Example: a loaded object whose OrderBillID changes from 57 to 58 becomes UpDate. Setting it
    ''' back to 57 does not return it to Load, because only the Load case changes anything.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '当有数据发生变化时，在调用其他函数修改变量的值，当修改的
        '的值和原来的值相同时，不产生任何状态变化
        '注意此函数只能由类库中定义的变量修改函数调用，以保证每
        '一次修改变量值都能影响对象的状态
        '目的是保证对象内的任何一个变量发生变化时，这个对象的ObjStatus都要
        '同步改变，而又不希望反复无谓的改变对象的状态

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjCreate
            Case SysConst.SysObjStatusConstants.SysObjUpDate
            Case SysConst.SysObjStatusConstants.SysObjLoad
                ' This is the only transition made here. A Create object stays Create, so its
                ' pending insert still carries every value set before the save.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjUpDate
            ' In this class only the ObjStatus setter can put the object into Delete; the Delete
            ' method sets Create instead.
            Case SysConst.SysObjStatusConstants.SysObjDelete
        End Select
    End Sub

    ''' <summary>
    ''' This runs only when OrderBillID is 1 or more and HBillID is 0 or less, for example
    ''' OrderBillID 57 with HBillID -1. A record that already has an HBillID keeps it.
    ''' </summary>
    Private Sub CheckHBillID()
        If lOrderBillID > 0 And lHBillID < 1 Then
            ' The field is assigned directly rather than through HBillID, so the status is
            ' untouched. The status is already Create here, since only the Create branch of
            ' SaveToDB calls this, and ChangeObjStatus would leave Create as it is anyway.
            lHBillID = modOrderBill.GetMBLToHBLID(G_objService, lOrderBillID)
        End If
    End Sub

End Class
