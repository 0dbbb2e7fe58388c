' Holds one ConMStatus row in memory, with a current set of status fields and a parallel Pre set,
' and moves it to and from the database through the service object given to SetService. Every
' database method uses G_objService, so SetService must succeed before LoadFromDB, SaveToDB,
' Delete or CopyTo are called. lObjStatus tracks the row's state: the constructor and ClearData
' make it New, a successful load or save makes it Saved, and a setter that changes a value turns
' Saved into Changed. SaveToDB uses that state to choose between an insert, an update or doing
' nothing. After an insert it can also write the new ID into an owner row.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports AWSvcMain
Public Class ConMStatus

    '-- object status property
    Private lObjStatus                As SysObjStatusConstants         '-当前对象状态
    ''' <summary>
    ''' Each error handler in this class appends to this text rather than replacing it, and
    ''' ClearData does not reset it, so it can hold messages from several calls.
    ''' </summary>
    Private strErrorMsg               As String                        '-当前错误信息
    ''' <summary>
    ''' A value of -1 means the object has no database row yet. ClearData sets it, and LoadFromDB
    ''' and Delete treat any negative value as "no key".
    ''' </summary>
    Private lConMStatusID             As Integer                       '-主索引
    Private lEmptyFullFlag            As Integer                       '-空重标志                                  
    Private lGoodBadFlag              As Integer                       '-好坏标志                                  
    Private lValidFlag                As Integer                       '-有效标志                                  
    Private strPortRegionNo           As String                        '-当前码头                                  
    ''' <summary>
    ''' Only the date part is persisted, formatted as yyyy-MM-dd; the time of day is kept separately
    ''' as text in strOperateTime.
    ''' </summary>
    Private dtOperateDate             As Date                          '-当前位置发生日期                          
    Private strOperateTime            As String                        '-当前位置发生时间HH:mm                     
    Private lCurrStatusType           As Integer                       '-确认当前状态标志码                        
    Private lOpStatusType             As Integer                       '-操作进入状态标志码                        
    Private lOverRentFlag             As Integer                       '-超期标志                                  
    Private strOperatePersonNo        As String                        '-当前操作人员                              
    ''' <summary>
    ''' ClearData resets this to -1, not 0 as it does for the other integer fields.
    ''' </summary>
    Private lConMConID                As Integer                       '-集装箱主索引                              
    Private strStatusNote             As String                        '-附加说明                                  
    ''' <summary>
    ''' The Pre fields mirror the current fields one for one and are stored in their own Pre
    ''' columns. CopyTo does not carry them over.
    ''' </summary>
    Private lPreEmptyFullFlag         As Integer                       '-空重标志                                  
    Private lPreGoodBadFlag           As Integer                       '-好坏标志                                  
    Private lPreValidFlag             As Integer                       '-有效标志                                  
    Private strPrePortRegionNo        As String                        '-当前码头                                  
    Private dtPreOperateDate          As Date                          '-当前位置发生日期                          
    Private strPreOperateTime         As String                        '-当前位置发生时间HH:mm                     
    Private lPreStatusType            As Integer                       '-确认当前状态标志码                        
    Private lPreOpStatusType          As Integer                       '-操作进入状态标志码                        
    Private lPreOverRentFlag          As Integer                       '-超期标志                                  
    Private strPreOperatePersonNo     As String                        '-当前操作人员                              
    Private strPreStatusNote          As String                        '-附加说明                                  
    ''' <summary>
    ''' This field is separate from lPreStatusType, and both are loaded and saved in their own
    ''' columns.
    ''' </summary>
    Private lPreCurrStatusType        As Integer                       '-前确认前状态标志码                        

    ''' <summary>
    ''' The object starts cleared, with ID -1 and status New, so a SaveToDB without a prior load
    ''' inserts a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' A service that is not connected is refused, and G_objService keeps whatever value it had
    ''' before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '-设置Service对象

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns any state directly, with no check. Forcing Changed, for example, makes
    ''' the next SaveToDB run an UPDATE even if no field changed.
    ''' </summary>
    Public Property objStatus() As SysObjStatusConstants
        Get
            '-得到ObjectStatus
            objStatus = lObjStatus
        End Get

        Set(ByVal Status As SysObjStatusConstants)
            '-设置ObjectStatus

            If lObjStatus <> Status Then
                lObjStatus = Status
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get

    End Property

    ''' <summary>
    ''' The key setter does not call ChangeObjStatus. Setting the ID only chooses which row
    ''' LoadFromDB(), CopyFromDB() or Delete() act on when called without an argument, and which row
    ''' an update targets.
    ''' </summary>
    Public Property ConMStatusID() As Integer
        '-主索引
        Get
            ConMStatusID = lConMStatusID
        End Get

        Set(ByVal Value As Integer)
            lConMStatusID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every data setter below follows one pattern: it acts only when the value differs and then
    ''' calls ChangeObjStatus. For example, setting 1 on a Saved object whose flag is 0 makes it
    ''' Changed, while setting 0 again leaves it Saved.
    ''' </summary>
    Public Property EmptyFullFlag() As Integer
        '-空重标志                                  
        Get
            EmptyFullFlag = lEmptyFullFlag
        End Get

        Set(ByVal Value As Integer)
            If lEmptyFullFlag <> Value Then
                lEmptyFullFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GoodBadFlag() As Integer
        '-好坏标志                                  
        Get
            GoodBadFlag = lGoodBadFlag
        End Get

        Set(ByVal Value As Integer)
            If lGoodBadFlag <> Value Then
                lGoodBadFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        '-有效标志                                  
        Get
            ValidFlag = lValidFlag
        End Get

        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegionNo() As String
        '-当前码头                                  
        Get
            PortRegionNo = strPortRegionNo
        End Get

        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so swapping one for the other
            ' does not mark the object Changed.
            If strPortRegionNo <> Value Then
                strPortRegionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateDate() As Date
        '-当前位置发生日期                          
        Get
            OperateDate = dtOperateDate
        End Get

        Set(ByVal Value As Date)
            If dtOperateDate <> Value Then
                dtOperateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateTime() As String
        '-当前位置发生时间HH:mm                     
        Get
            OperateTime = strOperateTime
        End Get

        Set(ByVal Value As String)
            If strOperateTime <> Value Then
                strOperateTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrStatusType() As Integer
        '-确认当前状态标志码                        
        Get
            CurrStatusType = lCurrStatusType
        End Get

        Set(ByVal Value As Integer)
            If lCurrStatusType <> Value Then
                lCurrStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OpStatusType() As Integer
        '-操作进入状态标志码                        
        Get
            OpStatusType = lOpStatusType
        End Get

        Set(ByVal Value As Integer)
            If lOpStatusType <> Value Then
                lOpStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverRentFlag() As Integer
        '-超期标志                                  
        Get
            OverRentFlag = lOverRentFlag
        End Get

        Set(ByVal Value As Integer)
            If lOverRentFlag <> Value Then
                lOverRentFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperatePersonNo() As String
        '-当前操作人员                              
        Get
            OperatePersonNo = strOperatePersonNo
        End Get

        Set(ByVal Value As String)
            If strOperatePersonNo <> Value Then
                strOperatePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConMConID() As Integer
        '-集装箱主索引             
        Get
            ConMConID = lConMConID
        End Get

        Set(ByVal Value As Integer)
            If lConMConID <> Value Then
                lConMConID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusNote() As String
        '-附加说明                 
        Get
            StatusNote = strStatusNote
        End Get

        Set(ByVal Value As String)
            If strStatusNote <> Value Then
                strStatusNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Pre setters mark the object dirty in the same way as the current-field setters.
    ''' </summary>
    Public Property PreEmptyFullFlag() As Integer
        '-空重标志                 
        Get
            PreEmptyFullFlag = lPreEmptyFullFlag
        End Get

        Set(ByVal Value As Integer)
            If lPreEmptyFullFlag <> Value Then
                lPreEmptyFullFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreGoodBadFlag() As Integer
        '-好坏标志                 
        Get
            PreGoodBadFlag = lPreGoodBadFlag
        End Get

        Set(ByVal Value As Integer)
            If lPreGoodBadFlag <> Value Then
                lPreGoodBadFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreValidFlag() As Integer
        '-有效标志                 
        Get
            PreValidFlag = lPreValidFlag
        End Get

        Set(ByVal Value As Integer)
            If lPreValidFlag <> Value Then
                lPreValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrePortRegionNo() As String
        '-当前码头                 
        Get
            PrePortRegionNo = strPrePortRegionNo
        End Get

        Set(ByVal Value As String)
            If strPrePortRegionNo <> Value Then
                strPrePortRegionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOperateDate() As Date
        '-当前位置发生日期         
        Get
            PreOperateDate = dtPreOperateDate
        End Get

        Set(ByVal Value As Date)
            If dtPreOperateDate <> Value Then
                dtPreOperateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOperateTime() As String
        '-当前位置发生时间HH:mm    
        Get
            PreOperateTime = strPreOperateTime
        End Get

        Set(ByVal Value As String)
            If strPreOperateTime <> Value Then
                strPreOperateTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStatusType() As Integer
        '-确认当前状态标志码       
        Get
            PreStatusType = lPreStatusType
        End Get

        Set(ByVal Value As Integer)
            If lPreStatusType <> Value Then
                lPreStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOpStatusType() As Integer
        '-操作进入状态标志码       
        Get
            PreOpStatusType = lPreOpStatusType
        End Get

        Set(ByVal Value As Integer)
            If lPreOpStatusType <> Value Then
                lPreOpStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOverRentFlag() As Integer
        '-超期标志                 
        Get
            PreOverRentFlag = lPreOverRentFlag
        End Get

        Set(ByVal Value As Integer)
            If lPreOverRentFlag <> Value Then
                lPreOverRentFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOperatePersonNo() As String
        '-当前操作人员             
        Get
            PreOperatePersonNo = strPreOperatePersonNo
        End Get

        Set(ByVal Value As String)
            If strPreOperatePersonNo <> Value Then
                strPreOperatePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStatusNote() As String
        '-附加说明                 
        Get
            PreStatusNote = strPreStatusNote
        End Get

        Set(ByVal Value As String)
            If strPreStatusNote <> Value Then
                strPreStatusNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCurrStatusType() As Integer
        '-前确认前状态标志码       
        Get
            PreCurrStatusType = lPreCurrStatusType
        End Get

        Set(ByVal Value As Integer)
            If lPreCurrStatusType <> Value Then
                lPreCurrStatusType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The default -1 means "reload the current ID". If that is also negative, the function returns
    ''' False without touching the data or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '-从数据库中得到指定代码的对象

        On Error GoTo ErrorHandler

        If lKey < 0 Then
            lKey = lConMStatusID
        End If

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        ' This is set before the connection check so that every path that falls through to the
        ' handler returns False.
        LoadFromDB = False

        If G_objService.DB_IsConnect() = True Then
            ' LoadDataFromDB returns False both for a missing row and for a read error. Either way
            ' the object is cleared below.
            If LoadDataFromDB(lKey) Then
                lConMStatusID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Saved is set only here, after the fields have been filled without going through the
        ' setters, so the freshly loaded values do not count as changes.
        lObjStatus = SysObjStatusConstants.SysObjSaved
        Exit Function

ErrorHandler:
        ' A failed load wipes whatever the object held before and leaves it New with ID -1. A
        ' caller that needs the old values must keep them elsewhere.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' The result is an unsaved duplicate. For example, with ID 42 loaded and Saved, CopyFromDB()
    ''' keeps all field values, sets the ID to -1 and the status to New, so the next SaveToDB
    ''' inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '-从数据库中得到指定代码的对象并且复本
        '-用以从现有的用户创建一个新的用户其ID为-1，系统自动生成一个新的序列号

        If lKey < 0 Then
            lKey = lConMStatusID
        End If

        ' A negative key, after falling back to the current ID, yields False with no error text.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lConMStatusID And lObjStatus = SysObjStatusConstants.SysObjSaved Then
            ' The key is already loaded and unchanged, so there is no reload. As on the reload path,
            ' the ID is cleared and the status flips to New.
            lConMStatusID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lConMStatusID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' lFromType and lBillKey are used only on the insert path, to link the new row into an owner
    ''' record through GetUdtFatherSQL.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean

      '-将对象保存到数据库当中

      Dim strSQL As String

      On Error GoTo ErrorHandler
      If G_objService.DB_IsConnect() = True Then
          ' The status decides the statement: New inserts, Changed updates by the current ID,
          ' Saved does nothing, and any other state is an error.
          Select Case lObjStatus
          Case SysObjStatusConstants.SysObjNew
              strSQL = GetInsertSQL()
              ' The returned value is stored even on failure, so after a failed insert the ID
              ' holds whatever DB_GetInsertID returned while the status stays New.
              lConMStatusID = G_objService.DB_GetInsertID(strSQL, False)
              If lConMStatusID > 0 Then
                  ' The ID must exist before the owner row can point at it, so the link is written
                  ' after the insert. A failed owner update makes SaveToDB return False.
                  lObjStatus = SysObjStatusConstants.SysObjSaved
                  SaveToDB = True
                  strSQL = GetUdtFatherSQL(lFromType, lBillKey)
                  ' GetUdtFatherSQL returns the text of CStr(True) for type 4, meaning there is no
                  ' owner row to update.
                  If strSQL <> CStr(True) Then
                      If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                          strErrorMsg = "更新关联数据错误!"
                          ' By this point the row exists and the status is already Saved. If the
                          ' owner update fails and SaveToDB is called again, it returns True at
                          ' once without retrying the link.
                          GoTo ErrorHandler
                      End If
                  End If
              Else
                  strErrorMsg = "新增数据错误!"
                  GoTo ErrorHandler
              End If

          ' The UPDATE rewrites every column from the in-memory fields, not only the ones that
          ' changed.
          Case SysObjStatusConstants.SysObjChanged
              strSQL = GetUpdateSQL()
              If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                  lObjStatus = SysObjStatusConstants.SysObjSaved
                  SaveToDB = True
              Else
                  strErrorMsg = "更新数据错误!"
                  GoTo ErrorHandler
              End If

          ' Nothing is written for an unchanged loaded object, and the call still reports success.
          Case SysObjStatusConstants.SysObjSaved
              SaveToDB = True

          ' This branch covers SysObjDeleted and any value forced in through the objStatus setter.
          Case Else
              strErrorMsg = "当前对象状态错误!"
              GoTo ErrorHandler
          End Select
      Else
          strErrorMsg = "没有数据库联结!"
          GoTo ErrorHandler
      End If

      Exit Function

ErrorHandler:
      ' Any error raised inside the Select, and each explicit GoTo, lands here. The function
      ' reports False and adds the error text.
      strErrorMsg = strErrorMsg & ErrorToString()
      SaveToDB = False
    End Function

    ''' <summary>
    ''' Without a key the current ID is used. A different key deletes that row only and leaves this
    ''' object's data untouched.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        '-删除指定ID的对象

        Dim strSQL As String

        On Error GoTo ErrorHandler
        If lKey < 0 Then lKey = lConMStatusID

        '-没有ID则不进行处理
        If lKey < 0 Then
            Delete = False
            ' Unlike LoadFromDB, a missing key here sets an error message.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect() = True Then
            strSQL = "Delete From ConMStatus Where ConMStatusID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The object is reset only when the deleted row is its own.
                If lKey = lConMStatusID Then lObjStatus = SysObjStatusConstants.SysObjNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' After a successful delete of its own row the object is blank and New, so a later SaveToDB
        ' would insert, not update.
        If lKey = lConMStatusID Then Call ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo ErrorHandler
        Dim rs As Recordset
        ' The key is an integer concatenated into the SQL, so no quoting is needed.
        rs = G_objService.DB_ExecSelectSQL("Select * From ConMStatus Where ConMStatusID = " & lKey, False)
        ' A missing row returns False without setting an error message. LoadFromDB then clears the
        ' object.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Values go straight into the fields rather than through the property setters, so the load
        ' does not mark the object Changed. Numeric columns pass through SB_MyVal and then CInt,
        ' text columns through SB_MyTrim, and dates through DB_MyDate.
        lEmptyFullFlag = CInt(G_objService.SB_MyVal(rs.Fields("EmptyFullFlag").Value))
        lGoodBadFlag = CInt(G_objService.SB_MyVal(rs.Fields("GoodBadFlag").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rs.Fields("ValidFlag").Value))
        strPortRegionNo = G_objService.SB_MyTrim(rs.Fields("PortRegionNo").Value)
        dtOperateDate = G_objService.DB_MyDate(rs.Fields("OperateDate").Value)
        strOperateTime = G_objService.SB_MyTrim(rs.Fields("OperateTime").Value)
        lCurrStatusType = CInt(G_objService.SB_MyVal(rs.Fields("CurrStatusType").Value))
        lOpStatusType = CInt(G_objService.SB_MyVal(rs.Fields("OpStatusType").Value))
        lOverRentFlag = CInt(G_objService.SB_MyVal(rs.Fields("OverRentFlag").Value))
        strOperatePersonNo = G_objService.SB_MyTrim(rs.Fields("OperatePersonNo").Value)
        lConMConID = CInt(G_objService.SB_MyVal(rs.Fields("ConMConID").Value))
        strStatusNote = G_objService.SB_MyTrim(rs.Fields("StatusNote").Value)
        lPreEmptyFullFlag = CInt(G_objService.SB_MyVal(rs.Fields("PreEmptyFullFlag").Value))
        lPreGoodBadFlag = CInt(G_objService.SB_MyVal(rs.Fields("PreGoodBadFlag").Value))
        lPreValidFlag = CInt(G_objService.SB_MyVal(rs.Fields("PreValidFlag").Value))
        strPrePortRegionNo = G_objService.SB_MyTrim(rs.Fields("PrePortRegionNo").Value)
        dtPreOperateDate = G_objService.DB_MyDate(rs.Fields("PreOperateDate").Value)
        strPreOperateTime = G_objService.SB_MyTrim(rs.Fields("PreOperateTime").Value)
        lPreStatusType = CInt(G_objService.SB_MyVal(rs.Fields("PreStatusType").Value))
        lPreOpStatusType = CInt(G_objService.SB_MyVal(rs.Fields("PreOpStatusType").Value))
        lPreOverRentFlag = CInt(G_objService.SB_MyVal(rs.Fields("PreOverRentFlag").Value))
        strPreOperatePersonNo = G_objService.SB_MyTrim(rs.Fields("PreOperatePersonNo").Value)
        strPreStatusNote = G_objService.SB_MyTrim(rs.Fields("PreStatusNote").Value)
        lPreCurrStatusType = CInt(G_objService.SB_MyVal(rs.Fields("PreCurrStatusType").Value))
        rs.Close()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' rs is Nothing here if DB_ExecSelectSQL itself raised, so it is checked before its state
        ' is tested.
        If Not rs Is Nothing Then
            If rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes all 24 data columns and keys on lConMStatusID. The ID must
    ''' come from a load or an insert, otherwise the WHERE matches no row.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        '-产生UPDATE的SQL语句

        Dim strSQL As String

        strSQL = "Update ConMStatus Set "

          strSQL = strSQL & "EmptyFullFlag=" & lEmptyFullFlag & ","
          strSQL = strSQL & "GoodBadFlag=" & lGoodBadFlag & ","
          strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
          ' Some text values are trimmed and have single quotes doubled by Replace, so A'B becomes
          ' 'A''B'. Others go through SB_FormatSQLString. The same split is used in GetInsertSQL.
          strSQL = strSQL & "PortRegionNo='" & Replace(G_objService.SB_MyTrim(strPortRegionNo), "'", "''") & "',"
          ' Only the date part is written, which keeps the stored date separate from the HH:mm
          ' text in OperateTime.
          strSQL = strSQL & "OperateDate='" & Format(dtOperateDate, "yyyy-MM-dd") & "',"
          strSQL = strSQL & "OperateTime='" & Replace(G_objService.SB_MyTrim(strOperateTime), "'", "''") & "',"
          strSQL = strSQL & "CurrStatusType=" & lCurrStatusType & ","
          strSQL = strSQL & "OpStatusType=" & lOpStatusType & ","
          strSQL = strSQL & "OverRentFlag=" & lOverRentFlag & ","
          strSQL = strSQL & "OperatePersonNo='" & Replace(G_objService.SB_MyTrim(strOperatePersonNo), "'", "''") & "',"
          strSQL = strSQL & "ConMConID=" & lConMConID & ","
          strSQL = strSQL & "StatusNote='" & G_objService.SB_FormatSQLString(strStatusNote) & "',"
          strSQL = strSQL & "PreEmptyFullFlag=" & lPreEmptyFullFlag & ","
          strSQL = strSQL & "PreGoodBadFlag=" & lPreGoodBadFlag & ","
          strSQL = strSQL & "PreValidFlag=" & lPreValidFlag & ","
          strSQL = strSQL & "PrePortRegionNo='" & G_objService.SB_FormatSQLString(strPrePortRegionNo) & "',"
          strSQL = strSQL & "PreOperateDate='" & Format(dtPreOperateDate, "yyyy-MM-dd") & "',"
          strSQL = strSQL & "PreOperateTime='" & G_objService.SB_FormatSQLString(strPreOperateTime) & "',"
          strSQL = strSQL & "PreStatusType=" & lPreStatusType & ","
          strSQL = strSQL & "PreOpStatusType=" & lPreOpStatusType & ","
          strSQL = strSQL & "PreOverRentFlag=" & lPreOverRentFlag & ","
          strSQL = strSQL & "PreOperatePersonNo='" & G_objService.SB_FormatSQLString(strPreOperatePersonNo) & "',"
          strSQL = strSQL & "PreStatusNote='" & G_objService.SB_FormatSQLString(strPreStatusNote) & "',"
          ' The last assignment has no trailing comma, so this must stay the final column if
          ' columns are added.
          strSQL = strSQL & "PreCurrStatusType=" & lPreCurrStatusType & ""


        strSQL = strSQL & " Where ConMStatusID=" & lConMStatusID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, 24 entries each.
    ''' ConMStatusID is left out so that the database supplies it, and DB_GetInsertID in SaveToDB
    ''' returns it.
    ''' </summary>
    Private Function GetInsertSQL() As String

      '-产生Insert的sql语句

      Dim strSQL As String
      strSQL = "Insert Into ConMStatus ("
      strSQL = strSQL & "EmptyFullFlag,"
      strSQL = strSQL & "GoodBadFlag,"
      strSQL = strSQL & "ValidFlag,"
      strSQL = strSQL & "PortRegionNo,"
      strSQL = strSQL & "OperateDate,"
      strSQL = strSQL & "OperateTime,"
      strSQL = strSQL & "CurrStatusType,"
      strSQL = strSQL & "OpStatusType,"
      strSQL = strSQL & "OverRentFlag,"
      strSQL = strSQL & "OperatePersonNo,"
      strSQL = strSQL & "ConMConID,"
      strSQL = strSQL & "StatusNote,"
      strSQL = strSQL & "PreEmptyFullFlag,"
      strSQL = strSQL & "PreGoodBadFlag,"
      strSQL = strSQL & "PreValidFlag,"
      strSQL = strSQL & "PrePortRegionNo,"
      strSQL = strSQL & "PreOperateDate,"
      strSQL = strSQL & "PreOperateTime,"
      strSQL = strSQL & "PreStatusType,"
      strSQL = strSQL & "PreOpStatusType,"
      strSQL = strSQL & "PreOverRentFlag,"
      strSQL = strSQL & "PreOperatePersonNo,"
      strSQL = strSQL & "PreStatusNote,"
      ' The last column and the last value have no trailing comma. Add new columns before these
      ' lines, in both lists.
      strSQL = strSQL & "PreCurrStatusType"
      strSQL = strSQL & ") Values("
      strSQL = strSQL & lEmptyFullFlag & ","
      strSQL = strSQL & lGoodBadFlag & ","
      strSQL = strSQL & lValidFlag & ","
      strSQL = strSQL & "'" & Replace(G_objService.SB_MyTrim(strPortRegionNo), "'", "''") & "',"
      strSQL = strSQL & "'" & Format(dtOperateDate, "yyyy-MM-dd") & "',"
      strSQL = strSQL & "'" & Replace(G_objService.SB_MyTrim(strOperateTime), "'", "''") & "',"
      strSQL = strSQL & lCurrStatusType & ","
      strSQL = strSQL & lOpStatusType & ","
      strSQL = strSQL & lOverRentFlag & ","
      strSQL = strSQL & "'" & Replace(G_objService.SB_MyTrim(strOperatePersonNo), "'", "''") & "',"
      strSQL = strSQL & lConMConID & ","
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStatusNote) & "',"
      strSQL = strSQL & lPreEmptyFullFlag & ","
      strSQL = strSQL & lPreGoodBadFlag & ","
      strSQL = strSQL & lPreValidFlag & ","
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrePortRegionNo) & "',"
      strSQL = strSQL & "'" & Format(dtPreOperateDate, "yyyy-MM-dd") & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreOperateTime) & "',"
      strSQL = strSQL & lPreStatusType & ","
      strSQL = strSQL & lPreOpStatusType & ","
      strSQL = strSQL & lPreOverRentFlag & ","
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreOperatePersonNo) & "',"
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreStatusNote) & "',"
      strSQL = strSQL & lPreCurrStatusType & ""


      strSQL = strSQL & ")"
      GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its default, sets the ID to -1 and the status to New, so the next
    ''' SaveToDB inserts a row. strErrorMsg is not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        '-清空数据

        lObjStatus = SysObjStatusConstants.SysObjNew
        lConMStatusID = -1
        lEmptyFullFlag = 0
        lGoodBadFlag = 0
        lValidFlag = 0
        strPortRegionNo = ""
        ' Under Option Strict Off the string is converted implicitly to a Date. Unless it is
        ' changed, this default date is what an insert writes.
        dtOperateDate = "1900-01-01"
        strOperateTime = ""
        lCurrStatusType = 0
        lOpStatusType = 0
        lOverRentFlag = 0
        strOperatePersonNo = ""
        ' With -1 here, an insert made before this is set stores -1 in ConMConID.
        lConMConID = -1
        strStatusNote = ""
        lPreEmptyFullFlag = 0
        lPreGoodBadFlag = 0
        lPreValidFlag = 0
        strPrePortRegionNo = ""
        dtPreOperateDate = "1900-01-01"
        strPreOperateTime = ""
        lPreStatusType = 0
        lPreOpStatusType = 0
        lPreOverRentFlag = 0
        strPreOperatePersonNo = ""
        strPreStatusNote = ""
        lPreCurrStatusType = 0
    End Sub

    ''' <summary>
    ''' The constructor's only setup step, delegated to ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        '-初始化一个缺省的用于新增的数据

        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved moves to Changed. A New object stays New so it is still inserted, Changed stays
    ''' Changed, and Deleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        '-改变当前对象的状态

        Select Case lObjStatus

        Case SysObjStatusConstants.SysObjNew
            '-新对象不需要改变

        Case SysObjStatusConstants.SysObjChanged
            '-已经修改，不需要改变

        Case SysObjStatusConstants.SysObjSaved
            '-已经从数据库中调入
            lObjStatus = SysObjStatusConstants.SysObjChanged

        Case SysObjStatusConstants.SysObjDeleted
            '-已经被删除（清空状态）不可能修改
        End Select
    End Sub

    ''' <summary>
    ''' Maps the caller type to the owner table and column that should point at this row's ID. For
    ''' example, type 2, bill key 15 and ID 88 give "Update ConMOp Set GetConStatusID=88 Where
    ''' ConMOpID=15".
    ''' </summary>
    Private Function GetUdtFatherSQL(ByVal lFromType As Integer, ByVal lBillKey As Integer) As String


        Dim strSQL As String
        Dim strTable As String, strWhere As String, strField As String

        Select Case lFromType

            ' Types 0 and 1 both write ConStatusID, in ConMCon and ConMImEx respectively.
            Case 0
                strTable = "ConMCon"
                strWhere = "ConMConID"
                strField = "ConStatusID"


                strSQL = "Update " & strTable & " Set " & strField & "=" & lConMStatusID & " Where " & strWhere & "=" & lBillKey
                GetUdtFatherSQL = strSQL

            Case 1
                strTable = "ConMImEx"
                strWhere = "ConMImExID"
                strField = "ConStatusID"


                strSQL = "Update " & strTable & " Set " & strField & "=" & lConMStatusID & " Where " & strWhere & "=" & lBillKey
                GetUdtFatherSQL = strSQL

            ' Types 2 and 3 both update ConMOp and differ only in the column, GetConStatusID or
            ' BackConStatusID.
            Case 2
                strTable = "ConMOp"
                strWhere = "ConMOpID"
                strField = "GetConStatusID"


                strSQL = "Update " & strTable & " Set " & strField & "=" & lConMStatusID & " Where " & strWhere & "=" & lBillKey
                GetUdtFatherSQL = strSQL

            Case 3
                strTable = "ConMOp"
                strWhere = "ConMOpID"
                strField = "BackConStatusID"


                strSQL = "Update " & strTable & " Set " & strField & "=" & lConMStatusID & " Where " & strWhere & "=" & lBillKey
                GetUdtFatherSQL = strSQL

            ' Type 4 returns the text of CStr(True), which SaveToDB checks to skip the owner
            ' update. Any value other than 0 to 4 matches no case, and the function returns
            ' Nothing.
            Case 4
                GetUdtFatherSQL = CStr(True)


        End Select

    End Function

    ''' <summary>
    ''' Applies this object's current-state fields onto another existing row. The target is loaded
    ''' into a fresh object, its setters are driven with these values, and it is saved, so only the
    ''' fields that actually differ mark the target Changed and cause an UPDATE.
    ''' </summary>
    Public Function CopyTo(ByVal lStatusID As Integer) As Boolean
        '-追加对象到数据库中

        Dim objConMStatus As ConMStatus

        CopyTo = False

        ' Target IDs below 1 are rejected at once.
        If lStatusID < 1 Then
            Exit Function
        End If

        ' The source must be Saved, meaning loaded or freshly saved with no pending edits.
        ' Otherwise the function ends with False.
        If lObjStatus <> SysObjStatusConstants.SysObjSaved Then
            GoTo Copy_Exit
        End If

        objConMStatus = New ConMStatus
        ' The helper object is given the same service object that this one uses.
        objConMStatus.SetService(G_objService)

        ' If the target row cannot be loaded, the function returns False, and the helper's error
        ' text is not passed on.
        If objConMStatus.LoadFromDB(lStatusID) Then
            objConMStatus.EmptyFullFlag = lEmptyFullFlag
            objConMStatus.GoodBadFlag = lGoodBadFlag
            objConMStatus.ValidFlag = lValidFlag
            ' An empty port region keeps the target's own value instead of blanking it.
            If strPortRegionNo <> "" Then
                objConMStatus.PortRegionNo = strPortRegionNo
            End If
            ' ConMConID, StatusNote and all Pre fields are not copied, so the target keeps its own
            ' values for those.
            objConMStatus.OperateDate = dtOperateDate
            objConMStatus.OperateTime = strOperateTime
            objConMStatus.CurrStatusType = lCurrStatusType
            objConMStatus.OpStatusType = lOpStatusType
            objConMStatus.OverRentFlag = lOverRentFlag
            objConMStatus.OperatePersonNo = strOperatePersonNo
            ' The target was loaded, so SaveToDB either updates it or, if no setter changed
            ' anything, returns True without writing. The 0, 0 arguments are used only by inserts.
            CopyTo = objConMStatus.SaveToDB(0, 0)
        End If

Copy_Exit:

    End Function
End Class
