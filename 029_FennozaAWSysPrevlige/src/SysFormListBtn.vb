' Holds one row of the SysFormListBtn table in private fields and moves it to and from the
' database through G_objService. A caller sets the service with SetService, loads a row by key
' with LoadFromDB, edits it through the properties, and writes it back with SaveToDB. CopyFromDB
' loads a row as a template for a new insert, and Delete removes a row by key. lObjStatus decides
' the write: New gives an INSERT, Chg gives an UPDATE keyed on FormListBtnID, and Load needs no
' write. Every data property setter except FormListBtnID and ObjStatus moves Load to Chg when it
' sees a different value. Failures return False and append text to ErrorMessage.
Option Strict Off
Option Explicit On

''' <summary>
''' Inherits the base cargo class; G_objService, assigned by SetService, is read by every database
''' method in this class.
''' </summary>
Public Class SysFormListBtn
	Inherits CalvoBex.SysBaseCargo
	
	''' <summary>
	''' Lifecycle state that picks the SQL in SaveToDB; it starts as New through the constructor's
	''' ClearData, becomes Load after a successful load or save, and becomes Chg after an edit of a
	''' loaded record.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Accumulated error text: each failure path appends to it and nothing in this class resets it,
	''' not even ClearData, so after several failures it holds all their messages in turn.
	''' </summary>
	Private strErrorMsg As String
	
    '本地属性定义,从这里开始
	Private lFormListBtnID As Integer
	Private lFormListIndex As Integer
    Private lListBtnType As Integer
	Private strBtnName As String
	Private strFunctionName As String
	Private strFunctionBody As String
	Private lBtnCaptionIdx As Integer
	Private strBtnCaption As String
	Private lBtnTitleIdx As Integer
	Private strBtnTitle As String
	Private lBtnWidth As Integer
	Private lDisableType As Integer
	Private lPrvLockType As Integer
	Private strBtnNote As String
	Private lOrderIdx As Integer
	Private lValidFlag As Integer
	Private lPrvBtnValIdx As Integer
	Private lPrvBtnBitIdx As Integer
	Private lPrvShowFlag As Integer
	Private lMatchIdx As Integer
	Private strServerBody As String
	Private strVisibleBody As String
    Private dtLatestDate As Date
	Private lInnerType As Integer
	Private lInnerIdx As Integer
  Private strBtnImg As String
  ''' <summary>
  ''' Dim at class level is private like the fields around it; the value is persisted as
  ''' NewShowFlag, the last column in both the INSERT and the UPDATE.
  ''' </summary>
  Dim lNewShowFlag As Integer
  Private strBtnMenuType As String
	'本地属性定义,到这个结束

	Public Sub New()
		
		MyBase.New()
		
		' Goes through ClearData, so a fresh object starts in New state with ID -1 and the column
		' defaults, ready for SaveToDB to insert it.
		SetDefaultNew()
		
	End Sub
	
	''' <summary>
	''' Adopts the service only when it reports an open connection; on False any previously set
	''' service stays in G_objService. Each database method still checks DB_IsConnect itself before
	''' use.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
		
	End Function
	
	''' <summary>
	''' Setting this bypasses ChangeObjStatus, so a caller can force a state, for example Load to
	''' make SaveToDB skip writing, or ReadOnly to make it refuse.
	''' </summary>
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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
	''' Unlike the data properties, assigning the key never marks the object changed; it only
	''' redirects which row Delete, LoadFromDB without an argument, and the UPDATE's WHERE clause
	''' target.
	''' </summary>
	Public Property FormListBtnID() As Integer
		Get
			FormListBtnID = lFormListBtnID
		End Get
		Set(ByVal Value As Integer)
			lFormListBtnID = Value
		End Set
	End Property


    ''' <summary>
    ''' Each data setter from here on follows one pattern: when the value differs it stores it and
    ''' calls ChangeObjStatus, so a loaded record becomes Chg; assigning an equal value leaves the
    ''' status alone and SaveToDB will not write.
    ''' </summary>
    Public Property FormListIndex() As Integer
        Get
            FormListIndex = lFormListIndex
        End Get
        Set(ByVal Value As Integer)
            If lFormListIndex <> Value Then
                lFormListIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ListBtnType() As Integer
        Get
            ListBtnType = lListBtnType
        End Get
        Set(ByVal Value As Integer)
            If lListBtnType <> Value Then
                lListBtnType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnName() As String
        Get
            BtnName = strBtnName
        End Get
        Set(ByVal Value As String)
            If strBtnName <> Value Then
                strBtnName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FunctionName() As String
        Get
            FunctionName = strFunctionName
        End Get
        Set(ByVal Value As String)
            If strFunctionName <> Value Then
                strFunctionName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FunctionBody() As String
        Get
            FunctionBody = strFunctionBody
        End Get
        Set(ByVal Value As String)
            If strFunctionBody <> Value Then
                strFunctionBody = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnCaptionIdx() As Integer
        Get
            BtnCaptionIdx = lBtnCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If lBtnCaptionIdx <> Value Then
                lBtnCaptionIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnCaption() As String
        Get
            BtnCaption = strBtnCaption
        End Get
        Set(ByVal Value As String)
            If strBtnCaption <> Value Then
                strBtnCaption = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnTitleIdx() As Integer
        Get
            BtnTitleIdx = lBtnTitleIdx
        End Get
        Set(ByVal Value As Integer)
            If lBtnTitleIdx <> Value Then
                lBtnTitleIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnTitle() As String
        Get
            BtnTitle = strBtnTitle
        End Get
        Set(ByVal Value As String)
            If strBtnTitle <> Value Then
                strBtnTitle = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnWidth() As Integer
        Get
            BtnWidth = lBtnWidth
        End Get
        Set(ByVal Value As Integer)
            If lBtnWidth <> Value Then
                lBtnWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisableType() As Integer
        Get
            DisableType = lDisableType
        End Get
        Set(ByVal Value As Integer)
            If lDisableType <> Value Then
                lDisableType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvLockType() As Integer
        Get
            PrvLockType = lPrvLockType
        End Get
        Set(ByVal Value As Integer)
            If lPrvLockType <> Value Then
                lPrvLockType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnNote() As String
        Get
            BtnNote = strBtnNote
        End Get
        Set(ByVal Value As String)
            If strBtnNote <> Value Then
                strBtnNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvBtnValIdx() As Integer
        Get
            PrvBtnValIdx = lPrvBtnValIdx
        End Get
        Set(ByVal Value As Integer)
            If lPrvBtnValIdx <> Value Then
                lPrvBtnValIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvBtnBitIdx() As Integer
        Get
            PrvBtnBitIdx = lPrvBtnBitIdx
        End Get
        Set(ByVal Value As Integer)
            If lPrvBtnBitIdx <> Value Then
                lPrvBtnBitIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvShowFlag() As Integer
        Get
            PrvShowFlag = lPrvShowFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrvShowFlag <> Value Then
                lPrvShowFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MatchIdx() As Integer
        Get
            MatchIdx = lMatchIdx
        End Get
        Set(ByVal Value As Integer)
            If lMatchIdx <> Value Then
                lMatchIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ServerBody() As String
        Get
            ServerBody = strServerBody
        End Get
        Set(ByVal Value As String)
            If strServerBody <> Value Then
                strServerBody = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisibleBody() As String
        Get
            VisibleBody = strVisibleBody
        End Get
        Set(ByVal Value As String)
            If strVisibleBody <> Value Then
                strVisibleBody = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only the UPDATE writes this value back; GetInsertSQL stores the current time instead.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InnerIdx() As Integer
        Get
            InnerIdx = lInnerIdx
        End Get
        Set(ByVal Value As Integer)
            If lInnerIdx <> Value Then
                lInnerIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NewShowFlag() As Integer
        Get
            NewShowFlag = lNewShowFlag
        End Get
        Set(ByVal Value As Integer)
            If lNewShowFlag <> Value Then
                lNewShowFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnImg() As String
        Get
            BtnImg = strBtnImg
        End Get
        Set(ByVal Value As String)
            If strBtnImg <> Value Then
                strBtnImg = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BtnMenuType() As String
        Get
            BtnMenuType = strBtnMenuType
        End Get
        Set(ByVal Value As String)
            If strBtnMenuType <> Value Then
                strBtnMenuType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads one row into this object. A negative argument, including the default -1, falls back to
    ''' the held ID; if that is also negative, as after ClearData, it returns False without touching
    ''' the object or ErrorMessage. Example: a fresh object called with no argument returns False,
    ''' while LoadFromDB(5) reads row 5.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lFormListBtnID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' Set after the key checks; every failure below leaves through L1.
        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then

            ' A missing row makes LoadDataFromDB return False without a runtime error, and this
            ' path still lands in L1.
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            End If

            ' Re-stores the requested key over the ID value that LoadDataFromDB read from the row.
            lFormListBtnID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success; the failure paths go through L1, where ClearData sets New
        ' instead.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Load

        Exit Function
L1:
        ' Any failed load wipes the object to its defaults, with ID -1 and New state, so earlier
        ' unsaved edits are lost and a later SaveToDB would insert the default values.
        ClearData(False)
        ' ErrorToString with no argument gives the message of the current runtime error, which is
        ' appended after any text set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns this object into a new, unsaved copy of a row: after success the ID is -1 and the
    ''' status is New, so SaveToDB inserts a duplicate under a fresh key. Example: CopyFromDB(15) on
    ''' an empty object loads row 15 and then drops the ID, and the next SaveToDB stores the new key
    ''' returned by DB_GetInsertID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lFormListBtnID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When this object already holds the same row unedited, nothing is reread. As on the
        ' reload path, the ID is dropped and the status flips to New. A record in Changed state
        ' with the same key is reread instead, which drops its unsaved edits.
        If lKey = lFormListBtnID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Load Then
            lFormListBtnID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
            CopyFromDB = True
            Exit Function
        Else

            ' A failed load has already reset this object through ClearData, so on False the
            ' caller is left with defaults, not its earlier data.
            If LoadFromDB(lKey) Then
                lFormListBtnID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Writes according to lObjStatus. It returns True after a successful insert or update, or at
    ''' once when nothing was changed. Unlike LoadFromDB, a failure here keeps every field value, so
    ''' the caller can retry; only the error text grows.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L2

        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_New

                    strSQL = GetInsertSQL()

                    ' DB_GetInsertID runs the INSERT, and its return value is taken as the new
                    ' key. A value of 0 or less counts as failure; that value stays in
                    ' lFormListBtnID while the status remains New, so a retry inserts again.
                    lFormListBtnID = G_objService.DB_GetInsertID(strSQL, False)

                    If lFormListBtnID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Load
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Chg

                    ' The UPDATE rewrites every column, not only the edited ones, and is keyed on
                    ' the current lFormListBtnID.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Load
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' A loaded record with no edits needs no SQL, so callers can call SaveToDB without
                ' checking for changes first.
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Load

                    SaveToDB = True
                    Exit Function

                ' Any other status, such as ReadOnly set through ObjStatus, is refused.
                Case Else

                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or the held ID when none is given, then clears this
    ''' object to defaults even when the deleted key was not its own. Example: an object holding row
    ''' 3 that calls Delete(8) removes row 8 and ends up with ID -1 and default fields.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lFormListBtnID
        End If

        ' Unlike LoadFromDB, a missing key here sets an error message.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim strSQL As String

        Delete = False

        If G_objService.DB_IsConnect = True Then

            strSQL = "Delete From SysFormListBtn" _
            & " Where FormListBtnID= " & CStr(lKey)

            ' Success is whatever DB_ExecUpdateSQL reports; no count of affected rows is checked
            ' here.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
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

        ' Runs only on success; on any failure the object keeps its data.
        ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Runs one SELECT by key and copies each column into its field through the service's SB_MyVal,
    ''' SB_MyTrim or DB_MyDate. The setters are bypassed, so the status is not changed here;
    ''' LoadFromDB sets it afterwards. Returns False when there is no row or on any runtime error.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsInfo As ADODB.Recordset

        Dim strSQL As String

        ' The key is an Integer joined in with CStr, so the WHERE clause is purely numeric.
        strSQL = "Select * From SysFormListBtn Where FormListBtnID = " & CStr(lKey)
 
        rsInfo = G_objService.DB_ExecSelectSQL(strSQL, False)

        With rsInfo
            ' No matching row is not an error: it returns False with ErrorMessage untouched, and
            ' the recordset is closed before leaving.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            ' Columns are read by name, so their order here need not follow the table. A column
            ' added to the table needs a line here, in ClearData, and in both SQL builders.
            lFormListBtnID = G_objService.SB_MyVal(.Fields("FormListBtnID").Value)
            lFormListIndex = G_objService.SB_MyVal(.Fields("FormListIndex").Value)
            lListBtnType = G_objService.SB_MyVal(.Fields("ListBtnType").Value)
            strBtnName = G_objService.SB_MyTrim(.Fields("BtnName").Value)
            strFunctionName = G_objService.SB_MyTrim(.Fields("FunctionName").Value)
            strFunctionBody = G_objService.SB_MyTrim(.Fields("FunctionBody").Value)
            lBtnCaptionIdx = G_objService.SB_MyVal(.Fields("BtnCaptionIdx").Value)
            strBtnCaption = G_objService.SB_MyTrim(.Fields("BtnCaption").Value)
            lBtnTitleIdx = G_objService.SB_MyVal(.Fields("BtnTitleIdx").Value)
            strBtnTitle = G_objService.SB_MyTrim(.Fields("BtnTitle").Value)
            lBtnWidth = G_objService.SB_MyVal(.Fields("BtnWidth").Value)
            lDisableType = G_objService.SB_MyVal(.Fields("DisableType").Value)
            lPrvLockType = G_objService.SB_MyVal(.Fields("PrvLockType").Value)
            strBtnNote = G_objService.SB_MyTrim(.Fields("BtnNote").Value)
            lOrderIdx = G_objService.SB_MyVal(.Fields("OrderIdx").Value)
            lValidFlag = G_objService.SB_MyVal(.Fields("ValidFlag").Value)
            lPrvBtnValIdx = G_objService.SB_MyVal(.Fields("PrvBtnValIdx").Value)
            lPrvBtnBitIdx = G_objService.SB_MyVal(.Fields("PrvBtnBitIdx").Value)
            lPrvShowFlag = G_objService.SB_MyVal(.Fields("PrvShowFlag").Value)
            lMatchIdx = G_objService.SB_MyVal(.Fields("MatchIdx").Value)
            strServerBody = G_objService.SB_MyTrim(.Fields("ServerBody").Value)
            strVisibleBody = G_objService.SB_MyTrim(.Fields("VisibleBody").Value)
            dtLatestDate = G_objService.DB_MyDate(.Fields("LatestDate").Value)
            lInnerType = G_objService.SB_MyVal(.Fields("InnerType").Value)
            lInnerIdx = G_objService.SB_MyVal(.Fields("InnerIdx").Value)
            lNewShowFlag = G_objService.SB_MyVal(.Fields("NewShowFlag").Value)
            strBtnImg = G_objService.SB_MyTrim(.Fields("BtnImg").Value)
            strBtnMenuType = G_objService.SB_MyTrim(.Fields("BtnMenuType").Value)
            .Close()
        End With

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it is still open, since the error may come from the SELECT
        ' itself before rsInfo was assigned.
        If Not rsInfo Is Nothing AndAlso rsInfo.State <> ADODB.ObjectStateEnum.adStateClosed Then rsInfo.Close()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Builds the full UPDATE: numbers go through CStr, strings are quoted after
    ''' SB_FormatSQLString, and the date uses yyyy-MM-dd HH:mm:ss. Example: for ID 7 with
    ''' NewShowFlag 0, the text ends with NewShowFlag=0 Where FormListBtnID=7.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update SysFormListBtn Set "

        strSQL = strSQL & "FormListIndex=" & CStr(lFormListIndex) & ","
        strSQL = strSQL & "ListBtnType=" & CStr(lListBtnType) & ","
        strSQL = strSQL & "BtnName='" & G_objService.SB_FormatSQLString(strBtnName) & "',"
        strSQL = strSQL & "FunctionName='" & G_objService.SB_FormatSQLString(strFunctionName) & "',"
        strSQL = strSQL & "FunctionBody='" & G_objService.SB_FormatSQLString(strFunctionBody) & "',"
        strSQL = strSQL & "BtnCaptionIdx=" & CStr(lBtnCaptionIdx) & ","
        strSQL = strSQL & "BtnCaption='" & G_objService.SB_FormatSQLString(strBtnCaption) & "',"
        strSQL = strSQL & "BtnTitleIdx=" & CStr(lBtnTitleIdx) & ","
        strSQL = strSQL & "BtnTitle='" & G_objService.SB_FormatSQLString(strBtnTitle) & "',"
        strSQL = strSQL & "BtnWidth=" & CStr(lBtnWidth) & ","
        strSQL = strSQL & "DisableType=" & CStr(lDisableType) & ","
        strSQL = strSQL & "PrvLockType=" & CStr(lPrvLockType) & ","
        strSQL = strSQL & "BtnNote='" & G_objService.SB_FormatSQLString(strBtnNote) & "',"
        strSQL = strSQL & "OrderIdx=" & CStr(lOrderIdx) & ","
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "PrvBtnValIdx=" & CStr(lPrvBtnValIdx) & ","
        strSQL = strSQL & "PrvBtnBitIdx=" & CStr(lPrvBtnBitIdx) & ","
        strSQL = strSQL & "PrvShowFlag=" & CStr(lPrvShowFlag) & ","
        strSQL = strSQL & "MatchIdx=" & CStr(lMatchIdx) & ","
        strSQL = strSQL & "ServerBody='" & G_objService.SB_FormatSQLString(strServerBody) & "',"
        strSQL = strSQL & "VisibleBody='" & G_objService.SB_FormatSQLString(strVisibleBody) & "',"
        ' Writes the held dtLatestDate back, so the stored value stays whatever was loaded or set;
        ' unlike the insert, no current time is taken.
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InnerType=" & CStr(lInnerType) & ","
        strSQL = strSQL & "InnerIdx=" & CStr(lInnerIdx) & ","
        strSQL = strSQL & "BtnImg='" & G_objService.SB_FormatSQLString(strBtnImg) & "',"
        strSQL = strSQL & "BtnMenuType='" & G_objService.SB_FormatSQLString(strBtnMenuType) & "',"
        ' This last assignment has no trailing comma, so a new column must go before it, or the
        ' comma must move.
        strSQL = strSQL & "NewShowFlag=" & CStr(lNewShowFlag) & ""
        strSQL = strSQL & " Where FormListBtnID=" & CStr(lFormListBtnID)

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The column list and the Values list are matched by position, so both must keep the same
    ''' order when a column is added or moved.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into SysFormListBtn ("

        strSQL = strSQL & "FormListIndex" & ","
        strSQL = strSQL & "ListBtnType" & ","
        strSQL = strSQL & "BtnName" & ","
        strSQL = strSQL & "FunctionName" & ","
        strSQL = strSQL & "FunctionBody" & ","
        strSQL = strSQL & "BtnCaptionIdx" & ","
        strSQL = strSQL & "BtnCaption" & ","
        strSQL = strSQL & "BtnTitleIdx" & ","
        strSQL = strSQL & "BtnTitle" & ","
        strSQL = strSQL & "BtnWidth" & ","
        strSQL = strSQL & "DisableType" & ","
        strSQL = strSQL & "PrvLockType" & ","
        strSQL = strSQL & "BtnNote" & ","
        strSQL = strSQL & "OrderIdx" & ","
        strSQL = strSQL & "ValidFlag" & ","
        strSQL = strSQL & "PrvBtnValIdx" & ","
        strSQL = strSQL & "PrvBtnBitIdx" & ","
        strSQL = strSQL & "PrvShowFlag" & ","
        strSQL = strSQL & "MatchIdx" & ","
        strSQL = strSQL & "ServerBody" & ","
        strSQL = strSQL & "VisibleBody" & ","
        strSQL = strSQL & "LatestDate" & ","
        strSQL = strSQL & "InnerType" & ","
        strSQL = strSQL & "InnerIdx" & ","
        strSQL = strSQL & "BtnImg" & ","
        strSQL = strSQL & "BtnMenuType" & ","
        strSQL = strSQL & "NewShowFlag"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & CStr(lFormListIndex) & ","
        strSQL = strSQL & CStr(lListBtnType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBtnName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFunctionName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFunctionBody) & "',"
        strSQL = strSQL & CStr(lBtnCaptionIdx) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBtnCaption) & "',"
        strSQL = strSQL & CStr(lBtnTitleIdx) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBtnTitle) & "',"
        strSQL = strSQL & CStr(lBtnWidth) & ","
        strSQL = strSQL & CStr(lDisableType) & ","
        strSQL = strSQL & CStr(lPrvLockType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBtnNote) & "',"
        strSQL = strSQL & CStr(lOrderIdx) & ","
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & CStr(lPrvBtnValIdx) & ","
        strSQL = strSQL & CStr(lPrvBtnBitIdx) & ","
        strSQL = strSQL & CStr(lPrvShowFlag) & ","
        strSQL = strSQL & CStr(lMatchIdx) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strServerBody) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVisibleBody) & "',"
        ' LatestDate is stamped with the current time at insert, regardless of dtLatestDate, and
        ' the field in memory is not updated to match.
        strSQL = strSQL & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lInnerType) & ","
        strSQL = strSQL & CStr(lInnerIdx) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBtnImg) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBtnMenuType) & "',"
        strSQL = strSQL & CStr(lNewShowFlag) & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every data field to its default and the status to New, leaving strErrorMsg as it is.
    ''' The defaults include width 70, 1 for ValidFlag and PrvShowFlag, and -1 for the ID and for
    ''' every Idx field except OrderIdx.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' With New set, a cleared object is inserted, not updated, by the next SaveToDB.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
        lFormListBtnID = -1
        lFormListIndex = 0
        lListBtnType = 0
        strBtnName = ""
        strFunctionName = ""
        strFunctionBody = ""
        lBtnCaptionIdx = -1
        strBtnCaption = ""
        lBtnTitleIdx = -1
        strBtnTitle = ""
        lBtnWidth = 70
        lDisableType = 0
        lPrvLockType = 0
        strBtnNote = ""
        lOrderIdx = 0
        lValidFlag = 1
        lPrvBtnValIdx = -1
        lPrvBtnBitIdx = -1
        lPrvShowFlag = 1
        lMatchIdx = -1
        strServerBody = ""
        strVisibleBody = ""
        dtLatestDate = CDate("1900-01-01")
        lInnerType = 0
        lInnerIdx = -1
        lNewShowFlag = 0
        strBtnImg = ""
        strBtnMenuType = ""
    End Sub

    Private Sub SetDefaultNew()

        ClearData(False)

    End Sub

    ''' <summary>
    ''' Only the Load state moves, to Chg. New stays New so the record is still inserted, Chg stays
    ''' as it is, and ReadOnly is kept so SaveToDB still refuses it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_New
                ' Do Nothing`
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Chg
                ' Do Nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Load
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Chg
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_ReadOnly
                ' Do Nothing
        End Select

    End Sub
End Class
