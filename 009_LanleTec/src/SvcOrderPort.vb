' Maps one row of the SvcOrderPort table, keyed by the integer OrderPortID, onto thirty string
' fields exposed as properties, and persists it through the server object handed to SetService.
' lObjStatus drives persistence: construction and ClearData give STATUS_NEW, LoadFromDB gives
' STATUS_UNCHANGE, and a property setter that really changes a value turns UNCHANGE into
' STATUS_CHANGE. SaveToDB picks INSERT, UPDATE or nothing from that state. CopyFromDB turns a
' stored row into an unsaved new record, and Delete removes a row by key. SetService has to
' succeed before any call that reaches the database, since every SQL statement and every column
' read goes through G_objService.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderPort
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does: STATUS_NEW inserts, STATUS_CHANGE updates, STATUS_UNCHANGE does
    ''' nothing, and any other value, such as STATUS_DELETE, fails with a state error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants ' 对象状态

    ''' <summary>
    ''' Written by SaveToDB and Delete when they fail; no success clears it, and a failed LoadFromDB
    ''' leaves it untouched because LoadDataFromDB writes to the debug log instead.
    ''' </summary>
    Private strErrorMsg As String '最后一次出现的错误信息

    ' 关键变量定义
    Private lOrderPortID As Integer '关键字段
    ' 基本变量定义
    Private strLoadingPortNo As String
    ''' <summary>
    ''' Together with strLoadingPortNo above, each of these thirty strings maps to the column of the
    ''' same name without the str prefix. LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData
    ''' list them in the same order, so a new column needs an entry in each of those four places
    ''' plus a field and a property.
    ''' </summary>
    Private strDeliveryPortNo As String
    Private strCargoSource As String
    Private strDestination As String
    Private strPortRegion As String
    Private strPreCarriage As String
    Private strLoadingPortName As String
    Private strDeliveryPortName As String
    Private strMiddlePortNo As String
    Private strMiddlePortName As String
    Private strPortRegionNo As String
    Private strLoadProvinceNo As String
    Private strLoadCityNo As String
    Private strLoadAreaNo As String
    Private strDestProvinceNo As String
    Private strDestCityNo As String
    Private strDestAreaNo As String
    Private strOrderLoadingPortNo As String
    Private strOrderDeliveryPortNo As String
    Private strOrderMiddlePortNo As String
    Private strOverPortNo As String
    Private strFinPortNo As String
    Private strMiddlePort1No As String
    Private strMiddlePort2No As String
    Private strMiddlePort1Name As String
    Private strMiddlePort2Name As String
    Private strDepPortNo As String
    Private strDepPortName As String
    Private strOverPortName As String
    Private strFinPortName As String

    ''' <summary>
    ''' Through SetDefaultNew and ClearData, a new instance starts with ID -1, STATUS_NEW and every
    ''' port field set to an empty string, so a SaveToDB right after construction inserts.
    ''' </summary>
    Public Sub New()
        '构造函数
        SetDefaultNew()
    End Sub

    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        Dim bIsConnect As Boolean
        bIsConnect = objSvc.DB_IsConnect()
        ' Only a server that reports DB_IsConnect as True is stored; on False the previous
        ' G_objService stays in place and the caller just gets False.
        If bIsConnect = True Then
            G_objService = objSvc 'service
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal newValue As SysObjStatusConstants)
            ' The setter writes lObjStatus directly and skips ChangeObjStatus, so a caller can
            ' force any state; for example, setting STATUS_UNCHANGE after edits makes SaveToDB
            ' return True without writing them.
            If Me.lObjStatus <> newValue Then
                Me.lObjStatus = newValue
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the port properties, setting the ID does not dirty the object; it only redirects
    ''' later calls. After LoadFromDB(5), OrderPortID = 7 and a change to LoadingPortNo, SaveToDB
    ''' sends its UPDATE with Where OrderPortID =7.
    ''' </summary>
    Public Property OrderPortID() As Integer
        Get
            Return Me.lOrderPortID
        End Get
        Set(ByVal newValue As Integer)
            Me.lOrderPortID = newValue
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            Return Me.strLoadingPortNo
        End Get

        Set(ByVal newValue As String)
            ' Every string property below follows this pattern: the value is stored and
            ' ChangeObjStatus called only when it differs, so assigning the same text leaves an
            ' unchanged record unchanged. VB's string <> treats Nothing and an empty string as
            ' equal, so swapping one for the other also counts as no change.
            If Me.strLoadingPortNo <> newValue Then
                Me.strLoadingPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return Me.strDeliveryPortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strDeliveryPortNo <> newValue Then
                Me.strDeliveryPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoSource() As String
        Get
            Return Me.strCargoSource
        End Get

        Set(ByVal newValue As String)
            If Me.strCargoSource <> newValue Then
                Me.strCargoSource = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Destination() As String
        Get
            Return Me.strDestination
        End Get

        Set(ByVal newValue As String)
            If Me.strDestination <> newValue Then
                Me.strDestination = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegion() As String
        Get
            Return Me.strPortRegion
        End Get

        Set(ByVal newValue As String)
            If Me.strPortRegion <> newValue Then
                Me.strPortRegion = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCarriage() As String
        Get
            Return Me.strPreCarriage
        End Get

        Set(ByVal newValue As String)
            If Me.strPreCarriage <> newValue Then
                Me.strPreCarriage = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Name fields are stored as given; nothing in this class derives a port name from its number
    ''' or checks that the two agree.
    ''' </summary>
    Public Property LoadingPortName() As String
        Get
            Return Me.strLoadingPortName
        End Get

        Set(ByVal newValue As String)
            If Me.strLoadingPortName <> newValue Then
                Me.strLoadingPortName = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortName() As String
        Get
            Return Me.strDeliveryPortName
        End Get

        Set(ByVal newValue As String)
            If Me.strDeliveryPortName <> newValue Then
                Me.strDeliveryPortName = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On a STATUS_NEW object this setter, like the others, leaves the state at NEW, so edits made
    ''' before the first save still go out as an INSERT.
    ''' </summary>
    Public Property MiddlePortNo() As String
        Get
            Return Me.strMiddlePortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strMiddlePortNo <> newValue Then
                Me.strMiddlePortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePortName() As String
        Get
            Return Me.strMiddlePortName
        End Get

        Set(ByVal newValue As String)
            If Me.strMiddlePortName <> newValue Then
                Me.strMiddlePortName = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegionNo() As String
        Get
            Return Me.strPortRegionNo
        End Get

        Set(ByVal newValue As String)
            If Me.strPortRegionNo <> newValue Then
                Me.strPortRegionNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The load and destination province, city and area codes are independent strings; no setter
    ''' here checks them against each other.
    ''' </summary>
    Public Property LoadProvinceNo() As String
        Get
            Return Me.strLoadProvinceNo
        End Get

        Set(ByVal newValue As String)
            If Me.strLoadProvinceNo <> newValue Then
                Me.strLoadProvinceNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadCityNo() As String
        Get
            Return Me.strLoadCityNo
        End Get

        Set(ByVal newValue As String)
            If Me.strLoadCityNo <> newValue Then
                Me.strLoadCityNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadAreaNo() As String
        Get
            Return Me.strLoadAreaNo
        End Get

        Set(ByVal newValue As String)
            If Me.strLoadAreaNo <> newValue Then
                Me.strLoadAreaNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestProvinceNo() As String
        Get
            Return Me.strDestProvinceNo
        End Get

        Set(ByVal newValue As String)
            If Me.strDestProvinceNo <> newValue Then
                Me.strDestProvinceNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestCityNo() As String
        Get
            Return Me.strDestCityNo
        End Get

        Set(ByVal newValue As String)
            If Me.strDestCityNo <> newValue Then
                Me.strDestCityNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestAreaNo() As String
        Get
            Return Me.strDestAreaNo
        End Get

        Set(ByVal newValue As String)
            If Me.strDestAreaNo <> newValue Then
                Me.strDestAreaNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderLoadingPortNo() As String
        Get
            Return Me.strOrderLoadingPortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strOrderLoadingPortNo <> newValue Then
                Me.strOrderLoadingPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderDeliveryPortNo() As String
        Get
            Return Me.strOrderDeliveryPortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strOrderDeliveryPortNo <> newValue Then
                Me.strOrderDeliveryPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderMiddlePortNo() As String
        Get
            Return Me.strOrderMiddlePortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strOrderMiddlePortNo <> newValue Then
                Me.strOrderMiddlePortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Over, Fin, Dep and numbered middle-port fields each have their own column; setting a
    ''' number does not change the matching name, and setting a name does not change the number.
    ''' </summary>
    Public Property OverPortNo() As String
        Get
            Return Me.strOverPortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strOverPortNo <> newValue Then
                Me.strOverPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinPortNo() As String
        Get
            Return Me.strFinPortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strFinPortNo <> newValue Then
                Me.strFinPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePort1No() As String
        Get
            Return Me.strMiddlePort1No
        End Get

        Set(ByVal newValue As String)
            If Me.strMiddlePort1No <> newValue Then
                Me.strMiddlePort1No = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePort2No() As String
        Get
            Return Me.strMiddlePort2No
        End Get

        Set(ByVal newValue As String)
            If Me.strMiddlePort2No <> newValue Then
                Me.strMiddlePort2No = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePort1Name() As String
        Get
            Return Me.strMiddlePort1Name
        End Get

        Set(ByVal newValue As String)
            If Me.strMiddlePort1Name <> newValue Then
                Me.strMiddlePort1Name = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MiddlePort2Name() As String
        Get
            Return Me.strMiddlePort2Name
        End Get

        Set(ByVal newValue As String)
            If Me.strMiddlePort2Name <> newValue Then
                Me.strMiddlePort2Name = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepPortNo() As String
        Get
            Return Me.strDepPortNo
        End Get

        Set(ByVal newValue As String)
            If Me.strDepPortNo <> newValue Then
                Me.strDepPortNo = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepPortName() As String
        Get
            Return Me.strDepPortName
        End Get

        Set(ByVal newValue As String)
            If Me.strDepPortName <> newValue Then
                Me.strDepPortName = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPortName() As String
        Get
            Return Me.strOverPortName
        End Get

        Set(ByVal newValue As String)
            If Me.strOverPortName <> newValue Then
                Me.strOverPortName = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinPortName() As String
        Get
            Return Me.strFinPortName
        End Get

        Set(ByVal newValue As String)
            If Me.strFinPortName <> newValue Then
                Me.strFinPortName = newValue
                '   ** "Dirty" this object.
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A key of -1 (the default) or any other negative value falls back to the current ID; if
        ' that is also negative, as on a new object, False is returned without a query. Zero is
        ' not rejected and is looked up like any other key.
        If lKey < 0 Then lKey = Me.lOrderPortID
        If lKey < 0 Then
            Return False
        End If

        If LoadDataFromDB(lKey) = True Then
            ' The key is adopted only after a successful read, so a failed lookup never leaves the
            ' object pointing at the requested key.
            Me.lOrderPortID = lKey
            ' A loaded record is marked unchanged, so SaveToDB sends no UPDATE for it until a
            ' property is set.
            Me.lObjStatus = SysObjStatusConstants.STATUS_UNCHANGE
            Return True
        Else
            ' A failed read also wipes the object. ClearData empties every field and resets to
            ' STATUS_NEW with ID -1, so a failed reload of a loaded record loses its in-memory
            ' values, including unsaved edits.
            ClearData(False)
            Return False
        End If
    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate of a stored row. After success the fields hold that row, the
    ''' ID is -1 and the state is STATUS_NEW, so the next SaveToDB inserts a second row and takes
    ''' its new ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        CopyFromDB = False
        If lKey < 0 Then lKey = Me.lOrderPortID

        If lKey < 0 Then
            Return False
        End If

        ' When the key is the current one and the object is unchanged since its last save, the
        ' fields in memory already match the row, so the copy skips the reload and only turns the
        ' object into a new record. A just-loaded record is in STATUS_UNCHANGE too.
        If lKey = Me.lOrderPortID And Me.lObjStatus = SysObjStatusConstants.STATUS_UNCHANGE Then
            Me.lOrderPortID = -1
            Me.lObjStatus = SysObjStatusConstants.STATUS_NEW
            Return True
        End If

        '取出原始数据
        If LoadFromDB(lKey) = True Then
            Me.lOrderPortID = -1
            Me.lObjStatus = SysObjStatusConstants.STATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the object and its row agree after the call, including the no-op case. On
    ''' False the reason is in ErrorMessage and the state is not changed, so the same save can be
    ''' retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Dim bStatus As Boolean

        Try
            Select Case Me.lObjStatus
                Case SysObjStatusConstants.STATUS_NEW   '增加一条新纪录
                    strSQL = GetInsertSQL()
                    ' The ID is overwritten with whatever DB_GetInsertID returns before it is
                    ' checked, and only a value above zero counts as success. A result of 0 or -1
                    ' leaves the state at STATUS_NEW, with OrderPortID now holding that result.
                    Me.lOrderPortID = G_objService.DB_GetInsertID(strSQL, False)
                    Dim lKey As Integer
                    lKey = Me.lOrderPortID
                    If lKey > 0 Then
                        Me.lObjStatus = SysObjStatusConstants.STATUS_UNCHANGE
                        Return True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.STATUS_CHANGE '更新原有纪录
                    strSQL = GetUpdateSQL()
                    ' The UPDATE writes all thirty columns, whichever property was changed.
                    bStatus = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bStatus = True Then
                        Me.lObjStatus = SysObjStatusConstants.STATUS_UNCHANGE
                        Return True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.STATUS_UNCHANGE
                    '无须保存，直接返回真
                    Return True
                ' Any other state, such as STATUS_DELETE set through ObjStatus, is refused without
                ' touching the database.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch exc As Exception
            '捕获任何意外的错误
            Me.strErrorMsg = exc.Message
            ' An exception from building or running either statement ends up here as its message
            ' text, with the state left as it was.
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Deletes by key, not by object: any OrderPortID can be passed, and the object's own fields
    ''' and state are touched only when the key is its own ID. The object's state does not matter,
    ''' so a STATUS_CHANGE object is deleted with its edits unsaved.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String = String.Empty

        ' A negative or default key means the object's own row, so a new object with ID -1 gets
        ' the error message instead of a query.
        If lKey < 0 Then lKey = Me.lOrderPortID
        If lKey < 0 Then
            Me.strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read into a second object first so that a missing key is reported before any
        ' Delete is sent; the port fields in memory stay as they are.
        Dim objChk As New SvcOrderPort
        ' The check object is given the same service object so that its LoadFromDB can query; the
        ' return value of SetService is not looked at.
        objChk.SetService(G_objService)
        If objChk.LoadFromDB(lKey) = False Then
            ' A missing row and a read error logged by LoadDataFromDB both end here with the same
            ' message.
            Me.strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer, so concatenation yields plain digits; lKey 42 gives "Delete From
        ' SvcOrderPort Where OrderPortID= 42".
        strSql = "Delete From SvcOrderPort Where OrderPortID= " & lKey

        Try
            Dim bStatus As Boolean
            bStatus = G_objService.DB_ExecUpdateSQL(strSql, False)
            If bStatus = True Then
                ' ClearData also sets STATUS_NEW and ID -1, so after deleting its own row the object
                ' is an empty new record and a later SaveToDB inserts.
                If lKey = Me.lOrderPortID Then
                    Me.lObjStatus = SysObjStatusConstants.STATUS_NEW
                    ClearData(False)
                End If
                Return True
            Else
                Me.strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch exc As System.Exception
            '捕获任何意外的错误
            Me.strErrorMsg = exc.Message
            Return False
        End Try
    End Function

    '========================================================
    '输入  lKey
    '返回：逻辑型
    '功能：读取数据
    '========================================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills the fields from the row but leaves the ID and state alone; LoadFromDB sets those
        ' after a True result. Fields are written directly rather than through the properties, so
        ' loading never calls ChangeObjStatus.
        Dim objTemp As DataTable

        Try
            ' ** Get the rowsource.
            objTemp = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderPort Where OrderPortID= " &
                                                         lKey, False)
            ' A Nothing table and an empty table both mean there is no row for this key.
            If objTemp Is Nothing Then
                Return False
            End If
            If objTemp.Rows.Count = 0 Then
                Return False
            End If

            ' Only row 0 is read, so if several rows matched, the first one returned wins. Each
            ' column value passes through SB_MyTrim before it is stored, and each column name must
            ' exist in the result, or Item throws and the catch below returns False.
            Me.strLoadingPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("LoadingPortNo"))
            Me.strDeliveryPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DeliveryPortNo"))
            Me.strCargoSource = G_objService.SB_MyTrim(objTemp.Rows(0).Item("CargoSource"))
            Me.strDestination = G_objService.SB_MyTrim(objTemp.Rows(0).Item("Destination"))
            Me.strPortRegion = G_objService.SB_MyTrim(objTemp.Rows(0).Item("PortRegion"))
            Me.strPreCarriage = G_objService.SB_MyTrim(objTemp.Rows(0).Item("PreCarriage"))
            Me.strLoadingPortName = G_objService.SB_MyTrim(objTemp.Rows(0).Item("LoadingPortName"))
            Me.strDeliveryPortName = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DeliveryPortName"))
            Me.strMiddlePortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("MiddlePortNo"))
            Me.strMiddlePortName = G_objService.SB_MyTrim(objTemp.Rows(0).Item("MiddlePortName"))
            Me.strPortRegionNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("PortRegionNo"))
            Me.strLoadProvinceNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("LoadProvinceNo"))
            Me.strLoadCityNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("LoadCityNo"))
            Me.strLoadAreaNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("LoadAreaNo"))
            Me.strDestProvinceNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DestProvinceNo"))
            Me.strDestCityNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DestCityNo"))
            Me.strDestAreaNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DestAreaNo"))
            Me.strOrderLoadingPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("OrderLoadingPortNo"))
            Me.strOrderDeliveryPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("OrderDeliveryPortNo"))
            Me.strOrderMiddlePortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("OrderMiddlePortNo"))
            Me.strOverPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("OverPortNo"))
            Me.strFinPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("FinPortNo"))
            Me.strMiddlePort1No = G_objService.SB_MyTrim(objTemp.Rows(0).Item("MiddlePort1No"))
            Me.strMiddlePort2No = G_objService.SB_MyTrim(objTemp.Rows(0).Item("MiddlePort2No"))
            Me.strMiddlePort1Name = G_objService.SB_MyTrim(objTemp.Rows(0).Item("MiddlePort1Name"))
            Me.strMiddlePort2Name = G_objService.SB_MyTrim(objTemp.Rows(0).Item("MiddlePort2Name"))
            Me.strDepPortNo = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DepPortNo"))
            Me.strDepPortName = G_objService.SB_MyTrim(objTemp.Rows(0).Item("DepPortName"))
            Me.strOverPortName = G_objService.SB_MyTrim(objTemp.Rows(0).Item("OverPortName"))
            Me.strFinPortName = G_objService.SB_MyTrim(objTemp.Rows(0).Item("FinPortName"))

            Return True
        Catch exc As Exception
            '捕获任何意外的错误
            G_objService.Sys_WriteDebug("SvcOrderPort.LoadDataFromDB", exc.Message)
            ' Fields assigned before a failing column keep their new values here, but LoadFromDB
            ' then calls ClearData, so the caller never sees a half-loaded object.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a full-row UPDATE: each of the thirty columns is set from its field, and each value
    ''' is run through SB_FormatSQLString and wrapped in single quotes.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSql As String = "Update SvcOrderPort Set "

        strSql += "LoadingPortNo ='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSql += "DeliveryPortNo ='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSql += "CargoSource ='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSql += "Destination ='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSql += "PortRegion ='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSql += "PreCarriage ='" & G_objService.SB_FormatSQLString(strPreCarriage) & "',"
        strSql += "LoadingPortName ='" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSql += "DeliveryPortName ='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSql += "MiddlePortNo ='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSql += "MiddlePortName ='" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSql += "PortRegionNo ='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSql += "LoadProvinceNo ='" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
        strSql += "LoadCityNo ='" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
        strSql += "LoadAreaNo ='" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
        strSql += "DestProvinceNo ='" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        strSql += "DestCityNo ='" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        strSql += "DestAreaNo ='" & G_objService.SB_FormatSQLString(strDestAreaNo) & "',"
        strSql += "OrderLoadingPortNo ='" & G_objService.SB_FormatSQLString(strOrderLoadingPortNo) & "',"
        strSql += "OrderDeliveryPortNo ='" & G_objService.SB_FormatSQLString(strOrderDeliveryPortNo) & "',"
        strSql += "OrderMiddlePortNo ='" & G_objService.SB_FormatSQLString(strOrderMiddlePortNo) & "',"
        strSql += "OverPortNo ='" & G_objService.SB_FormatSQLString(strOverPortNo) & "',"
        strSql += "FinPortNo ='" & G_objService.SB_FormatSQLString(strFinPortNo) & "',"
        strSql += "MiddlePort1No ='" & G_objService.SB_FormatSQLString(strMiddlePort1No) & "',"
        strSql += "MiddlePort2No ='" & G_objService.SB_FormatSQLString(strMiddlePort2No) & "',"
        strSql += "MiddlePort1Name ='" & G_objService.SB_FormatSQLString(strMiddlePort1Name) & "',"
        strSql += "MiddlePort2Name ='" & G_objService.SB_FormatSQLString(strMiddlePort2Name) & "',"
        strSql += "DepPortNo ='" & G_objService.SB_FormatSQLString(strDepPortNo) & "',"
        strSql += "DepPortName ='" & G_objService.SB_FormatSQLString(strDepPortName) & "',"
        strSql += "OverPortName ='" & G_objService.SB_FormatSQLString(strOverPortName) & "',"
        ' The last assignment has no trailing comma, because the Where clause is appended right
        ' after it.
        strSql += "FinPortName ='" & G_objService.SB_FormatSQLString(strFinPortName) & "'"
        ' The statement targets the row of the current ID. SaveToDB reaches it only in
        ' STATUS_CHANGE, which a setter sets on a record loaded with its key.
        strSql += " Where OrderPortID =" & Me.lOrderPortID

        Return strSql
    End Function

    ''' <summary>
    ''' OrderPortID is left out of the column list; the database supplies it, and SaveToDB reads it
    ''' back through DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSql As String = "Insert Into SvcOrderPort ("
        strSql += "LoadingPortNo,"
        strSql += "DeliveryPortNo,"
        strSql += "CargoSource,"
        strSql += "Destination,"
        strSql += "PortRegion,"
        strSql += "PreCarriage,"
        strSql += "LoadingPortName,"
        strSql += "DeliveryPortName,"
        strSql += "MiddlePortNo,"
        strSql += "MiddlePortName,"
        strSql += "PortRegionNo,"
        strSql += "LoadProvinceNo,"
        strSql += "LoadCityNo,"
        strSql += "LoadAreaNo,"
        strSql += "DestProvinceNo,"
        strSql += "DestCityNo,"
        strSql += "DestAreaNo,"
        strSql += "OrderLoadingPortNo,"
        strSql += "OrderDeliveryPortNo,"
        strSql += "OrderMiddlePortNo,"
        strSql += "OverPortNo,"
        strSql += "FinPortNo,"
        strSql += "MiddlePort1No,"
        strSql += "MiddlePort2No,"
        strSql += "MiddlePort1Name,"
        strSql += "MiddlePort2Name,"
        strSql += "DepPortNo,"
        strSql += "DepPortName,"
        strSql += "OverPortName,"
        strSql += "FinPortName"
        ' The values follow in exactly the column order above, thirty of each, so adding or moving
        ' a column means changing both lists at the same position.
        strSql = strSql & ") " & "Values("
        strSql += "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strPreCarriage) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strMiddlePortName) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strLoadProvinceNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strLoadCityNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strLoadAreaNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDestProvinceNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDestCityNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDestAreaNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strOrderLoadingPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strOrderDeliveryPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strOrderMiddlePortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strOverPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strFinPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strMiddlePort1No) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strMiddlePort2No) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strMiddlePort1Name) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strMiddlePort2Name) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDepPortNo) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strDepPortName) & "',"
        strSql += "'" & G_objService.SB_FormatSQLString(strOverPortName) & "',"
        ' Only the last value lacks the trailing comma before the closing parenthesis.
        strSql += "'" & G_objService.SB_FormatSQLString(strFinPortName) & "'"

        strSql += ")"
        Return strSql
    End Function

    '========================================================
    '输入  bCopy
    '功能：清除所有属性值
    '========================================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Besides emptying the fields, this resets the state to STATUS_NEW and the ID to -1.
        ' LoadFromDB relies on that after a failed read, and so does the constructor through
        ' SetDefaultNew.
        Me.lObjStatus = SysObjStatusConstants.STATUS_NEW

        Me.lOrderPortID = -1
        ' Fields are set to empty strings rather than Nothing, so GetInsertSQL and GetUpdateSQL
        ' always pass SB_FormatSQLString a string for every column.
        Me.strLoadingPortNo = ""
        Me.strDeliveryPortNo = ""
        Me.strCargoSource = ""
        Me.strDestination = ""
        Me.strPortRegion = ""
        Me.strPreCarriage = ""
        Me.strLoadingPortName = ""
        Me.strDeliveryPortName = ""
        Me.strMiddlePortNo = ""
        Me.strMiddlePortName = ""
        Me.strPortRegionNo = ""
        Me.strLoadProvinceNo = ""
        Me.strLoadCityNo = ""
        Me.strLoadAreaNo = ""
        Me.strDestProvinceNo = ""
        Me.strDestCityNo = ""
        Me.strDestAreaNo = ""
        Me.strOrderLoadingPortNo = ""
        Me.strOrderDeliveryPortNo = ""
        Me.strOrderMiddlePortNo = ""
        Me.strOverPortNo = ""
        Me.strFinPortNo = ""
        Me.strMiddlePort1No = ""
        Me.strMiddlePort2No = ""
        Me.strMiddlePort1Name = ""
        Me.strMiddlePort2Name = ""
        Me.strDepPortNo = ""
        Me.strDepPortName = ""
        Me.strOverPortName = ""
        Me.strFinPortName = ""

        '清空变量值，复位变量
    End Sub


    '========================================================
    '输入  无
    '功能：内部调用，初始化所有变量
    '========================================================
    Private Sub SetDefaultNew()
        ' Gives a new object the same starting point ClearData gives: ID -1, STATUS_NEW and empty
        ' fields.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only STATUS_UNCHANGE moves, to STATUS_CHANGE. A NEW object stays NEW so that edits before
    ''' the first save still end in an INSERT, CHANGE stays CHANGE, and DELETE is left as it is,
    ''' which SaveToDB then refuses.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysObjStatusConstants.STATUS_NEW
            Case SysObjStatusConstants.STATUS_CHANGE

                ' VB Select Case has no fall-through, so the empty NEW branch does nothing on its
                ' own, and this Return only leaves the sub early.
                Return
            Case SysObjStatusConstants.STATUS_UNCHANGE
                Me.lObjStatus = SysObjStatusConstants.STATUS_CHANGE
            Case SysObjStatusConstants.STATUS_DELETE
        End Select
    End Sub

End Class
