' Maps one row of the WMSMTPackage table onto a package object with typed properties. It loads,
' inserts, updates and deletes that row through the shared service object G_objService, using SQL
' text built by string concatenation. A status field drives saving: ClearData starts an object at
' sysObjStatusNull with ID -1, and LoadFromDB marks it Loaded. Any setter that really changes a
' value turns Loaded into Updated through ChangeObjStatus. SaveToDB then inserts for Null, updates
' for Updated and does nothing for Loaded. SetService must supply a connected service before any
' database call, and failures come back as False plus text in ErrorMessage.
Option Strict Off
Option Explicit On

Public Class WMSMTPackage
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle status that SaveToDB dispatches on; it changes only through ClearData, LoadFromDB,
    ''' CopyFromDB, SaveToDB, Delete, ChangeObjStatus and the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull
    ''' <summary>
    ''' Failure paths append to this text and nothing here ever resets it, not even ClearData, so
    ''' messages from earlier failed calls stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Row key; -1 means no row and is set by ClearData and CopyFromDB. LoadFromDB, CopyFromDB and
    ''' Delete fall back to this value when called without a key.
    ''' </summary>
    Private lWMSPackageID As Integer
    Private strPackageNo As String
    Private strMaterialNo As String
    Private strPackageNameC As String
    Private strPackageNameE As String
    Private strRemberCode As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strStandarCode As String
    Private strPackageStyle As String
    Private lWholeFlag As Integer
    Private lMinCount As Integer
    Private lPalletCount As Integer
    Private dWTCount As Double
    Private dWidCount As Double
    Private dHeiCount As Double
    Private dLenCount As Double
    Private strPackageColor As String
    Private lPickFlag As Integer
    Private strPackageBarCode As String
    ''' <summary>
    ''' Derived by SaveToDB when length, width and height are all above zero; otherwise the loaded
    ''' or assigned value is kept and written as is.
    ''' </summary>
    Private dVOLCount As Double
    Private cUnitPrice As Decimal
    Private cNetWTCount As Decimal

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object starts with ID -1, Null status and
    ''' ValidFlag 1.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a live connection; on False the previous
    ''' G_objService is kept. Every database method here reads G_objService, so this call must
    ''' succeed before loading, saving or deleting.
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
    ''' Lets callers force the status, for example to Null so SaveToDB inserts or to Updated so it
    ''' updates; assigning it here bypasses ChangeObjStatus.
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
    ''' Unlike every other setter this one does not call ChangeObjStatus, so changing only the key
    ''' leaves a Loaded object Loaded and SaveToDB writes nothing; an UPDATE uses whatever key is
    ''' set at that moment.
    ''' </summary>
    Public Property WMSPackageID() As Integer
        Get
            WMSPackageID = lWMSPackageID
        End Get
        Set(ByVal Value As Integer)
            lWMSPackageID = Value
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            ' Pattern shared by all setters below: assign and call ChangeObjStatus only when the
            ' value really differs, so re-assigning the same value leaves a Loaded object Loaded.
            ' VB string equality treats Nothing and "" as equal, so assigning Nothing over an
            ' empty field is ignored.
            If strPackageNo <> Value Then
                strPackageNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNo() As String
        Get
            MaterialNo = strMaterialNo
        End Get
        Set(ByVal Value As String)
            If strMaterialNo <> Value Then
                strMaterialNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNameC() As String
        Get
            PackageNameC = strPackageNameC
        End Get
        Set(ByVal Value As String)
            If strPackageNameC <> Value Then
                strPackageNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNameE() As String
        Get
            PackageNameE = strPackageNameE
        End Get
        Set(ByVal Value As String)
            If strPackageNameE <> Value Then
                strPackageNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData defaults this flag to 1, while every other flag and number defaults to 0.
    ''' </summary>
    Public Property ValidFlag() As Integer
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

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageStyle() As String
        Get
            PackageStyle = strPackageStyle
        End Get
        Set(ByVal Value As String)
            If strPackageStyle <> Value Then
                strPackageStyle = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WholeFlag() As Integer
        Get
            WholeFlag = lWholeFlag
        End Get
        Set(ByVal Value As Integer)
            If lWholeFlag <> Value Then
                lWholeFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Values of 0 or less are replaced with 1 by SubCheckUnit just before an insert or update.
    ''' </summary>
    Public Property MinCount() As Integer
        Get
            MinCount = lMinCount
        End Get
        Set(ByVal Value As Integer)
            If lMinCount <> Value Then
                lMinCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rule as MinCount: SubCheckUnit raises 0 or less to 1 before it is written.
    ''' </summary>
    Public Property PalletCount() As Integer
        Get
            PalletCount = lPalletCount
        End Get
        Set(ByVal Value As Integer)
            If lPalletCount <> Value Then
                lPalletCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WTCount() As Double
        Get
            WTCount = dWTCount
        End Get
        Set(ByVal Value As Double)
            ' Exact Double comparison, so any nonzero difference, however small, counts as a
            ' change and marks a Loaded object Updated.
            If dWTCount <> Value Then
                dWTCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WidCount() As Double
        Get
            WidCount = dWidCount
        End Get
        Set(ByVal Value As Double)
            If dWidCount <> Value Then
                dWidCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HeiCount() As Double
        Get
            HeiCount = dHeiCount
        End Get
        Set(ByVal Value As Double)
            If dHeiCount <> Value Then
                dHeiCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LenCount() As Double
        Get
            LenCount = dLenCount
        End Get
        Set(ByVal Value As Double)
            If dLenCount <> Value Then
                dLenCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageColor() As String
        Get
            PackageColor = strPackageColor
        End Get
        Set(ByVal Value As String)
            If strPackageColor <> Value Then
                strPackageColor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PickFlag() As Integer
        Get
            PickFlag = lPickFlag
        End Get
        Set(ByVal Value As Integer)
            If lPickFlag <> Value Then
                lPickFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageBarCode() As String
        Get
            PackageBarCode = strPackageBarCode
        End Get
        Set(ByVal Value As String)
            If strPackageBarCode <> Value Then
                strPackageBarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Anything set here is overwritten at the next SaveToDB if length, width and height are all
    ''' above zero.
    ''' </summary>
    Public Property VOLCount() As Double
        Get
            VOLCount = dVOLCount
        End Get
        Set(ByVal Value As Double)
            If dVOLCount <> Value Then
                dVOLCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NetWTCount() As Decimal
        Get
            NetWTCount = cNetWTCount
        End Get
        Set(ByVal Value As Decimal)
            If cNetWTCount <> Value Then
                cNetWTCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current ID when lKey is negative, into the fields. On
    ''' success the ID becomes lKey and the status Loaded, discarding any unsaved edits. On any
    ''' failure ClearData wipes the object to a blank Null record, so a failed load never leaves old
    ''' and new values mixed.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' *********************************************************
        ' 对应表单中的分页中的查询动作
        ' 作用为根据KEY读数据,将数据写至类成员变量
        ' *********************************************************

        On Error GoTo ErrorHandle

        Dim bResult As Boolean

        If lKey < 0 Then lKey = lWMSPackageID
        ' When both the argument and the current ID are negative there is nothing to load: it
        ' returns the default False with no message and leaves the fields alone.
        If lKey < 0 Then Exit Function

        ' 读数据库
        bResult = False
        If G_objService.DB_IsConnect = True Then
            bResult = LoadDataFromDB(lKey)
            ' LoadDataFromDB returns False when no row matches or a column read fails; either way
            ' the handler below clears the object.
            If bResult = False Then GoTo ErrorHandle

            ' Set only after the read succeeded, so the ID always matches the values just loaded.
            lWMSPackageID = lKey
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusLoaded
        LoadFromDB = bResult
        Exit Function

ErrorHandle:
        ' Clearing resets the ID to -1 and the status to Null, so a later SaveToDB would insert
        ' this object as a new row.
        Call ClearData()
        ' ErrorToString adds the current runtime error text, if any, after whatever message was
        ' set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Loads a row and then detaches it by setting the ID to -1 and the status to Null, so the next
    ''' SaveToDB inserts the values as a new row duplicating the source. Returns False when no key
    ''' is available or the load fails; in the latter case LoadFromDB has already cleared the
    ''' object.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' *********************************************************
        ' 加载数据,并申明该数据不是从数据库读出来的
        ' *********************************************************

        If lKey < 0 Then lKey = lWMSPackageID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lWMSPackageID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusLoaded Then
            ' Reached when the object already holds this row as Loaded. Setters turn Loaded into
            ' Updated, so unless ObjStatus was forced, these are unmodified loaded values and are
            ' reused without a second read.
            lWMSPackageID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                lWMSPackageID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status. Null inserts and stores the new key, and Updated
    ''' runs an UPDATE by WMSPackageID. Loaded succeeds without touching the database, while any
    ''' other status fails with a message. After a successful write the status is Loaded.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' *********************************************************
        ' 对应表单中的修改动作
        ' 作用为将数据存入数据库中
        ' *********************************************************

        On Error GoTo ErrorHandle

        Dim strSQL As String
        Dim lRtn As Integer
        Dim bResult As Boolean

        '体积算体积
        If dLenCount > 0 And dWidCount > 0 And dHeiCount > 0 Then
            ' Runs before the status check, for every status. Example: 123.4 x 56.7 x 8.9 =
            ' 62271.342, divided by 1,000,000 gives 0.062271342.
            dVOLCount = dLenCount * dWidCount * dHeiCount / 1000000
            ' Format rounds to five decimals as text ("0.06227"), which Option Strict Off converts
            ' back to the Double 0.06227. The field is assigned directly rather than through
            ' VOLCount, so the status does not change here.
            dVOLCount = Format(dVOLCount, "0.00000")
        End If

        ' 存数据库
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull
                    ' SubCheckUnit runs only on the insert and update paths, so MinCount and
                    ' PalletCount of 0 or less are stored as 1 and the object's fields change to
                    ' match.
                    Call SubCheckUnit()
                    strSQL = GetInsertSQL()
                    ' The returned value is taken as the new row's key; 0 or less is treated as a
                    ' failed insert and the object stays Null.
                    lRtn = G_objService.DB_GetInsertID(strSQL, False)
                    If lRtn > 0 Then
                        lWMSPackageID = lRtn
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusLoaded
                        bResult = True
                        GoTo ExitPath
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusUpdated
                    Call SubCheckUnit()
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays Updated, so the caller can retry the same save.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusLoaded
                        bResult = True
                        GoTo ExitPath
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Loaded means nothing was changed through the setters since the last load or
                ' save, so it reports success without a database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusLoaded
                    bResult = True
                    GoTo ExitPath
                ' Covers sysObjStatusNew and any other value. ChangeObjStatus leaves New
                ' unchanged, so such an object cannot be saved until its status is set to Null or
                ' Updated.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

ExitPath:
        SaveToDB = bResult
        Exit Function

' Unlike LoadFromDB's handler, this one keeps the fields and status, so the caller can correct the
' data and call SaveToDB again.
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with lKey, or with the current ID when lKey is negative. On success
    ''' ClearData blanks this object even when lKey named a different row than the one it holds. On
    ''' failure the fields and status are left as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' *********************************************************
        ' 对应表单中的删除动作
        ' 作用为从数据库中删除数据
        ' *********************************************************

        On Error GoTo ErrorHandle

        Dim strSQL As String
        Dim lRtn As Integer
        Dim bResult As Boolean

        If lKey < 0 Then lKey = lWMSPackageID
        If lKey < 0 Then
            ' A negative key is reported with a message and never sent to the database.
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If

        bResult = False

        ' 存数据库
        If G_objService.DB_IsConnect = True Then
            strSQL = "Delete From WMSMTPackage Where WMSPackageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' Success depends only on DB_ExecUpdateSQL returning True; this method itself does
                ' not check whether a matching row existed.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Call ClearData()
        Delete = bResult
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Runs the SELECT and copies each column into its field, returning True only when a row was
    ''' found and every column was read. String columns go through SB_MyTrim and numeric ones
    ''' through SB_MyVal before being assigned to the typed fields.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As ADODB.Recordset
        Dim bResult As Boolean

        On Error GoTo ErrorHandle

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSMTPackage Where WMSPackageID = " & lKey, False)

        ' No matching row: the recordset is closed and the function leaves with its default False,
        ' fields untouched.
        If rsTemp.EOF Then
            bResult = False
            rsTemp.Close()
            Exit Function
        Else
            bResult = True
        End If

        ' Fields are overwritten one by one, so an error partway through leaves some new and some
        ' old values; LoadFromDB then clears them all.
        strPackageNo = G_objService.SB_MyTrim(rsTemp.Fields("PackageNo").Value)
        strMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("MaterialNo").Value)
        strPackageNameC = G_objService.SB_MyTrim(rsTemp.Fields("PackageNameC").Value)
        strPackageNameE = G_objService.SB_MyTrim(rsTemp.Fields("PackageNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
        strPackageStyle = G_objService.SB_MyTrim(rsTemp.Fields("PackageStyle").Value)
        lWholeFlag = G_objService.SB_MyVal(rsTemp.Fields("WholeFlag").Value)
        lMinCount = G_objService.SB_MyVal(rsTemp.Fields("MinCount").Value)
        lPalletCount = G_objService.SB_MyVal(rsTemp.Fields("PalletCount").Value)
        dWTCount = G_objService.SB_MyVal(rsTemp.Fields("WTCount").Value)
        dWidCount = G_objService.SB_MyVal(rsTemp.Fields("WidCount").Value)
        dHeiCount = G_objService.SB_MyVal(rsTemp.Fields("HeiCount").Value)
        dLenCount = G_objService.SB_MyVal(rsTemp.Fields("LenCount").Value)
        strPackageColor = G_objService.SB_MyTrim(rsTemp.Fields("PackageColor").Value)
        lPickFlag = G_objService.SB_MyVal(rsTemp.Fields("PickFlag").Value)
        strPackageBarCode = G_objService.SB_MyTrim(rsTemp.Fields("PackageBarCode").Value)
        dVOLCount = G_objService.SB_MyVal(rsTemp.Fields("VOLCount").Value)
        cUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice").Value)
        cNetWTCount = G_objService.SB_MyVal(rsTemp.Fields("NetWTCount").Value)
        rsTemp.Close()
        LoadDataFromDB = bResult
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsTemp is still Nothing if the SELECT itself raised, hence the check before closing.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column except the key from the current fields,
    ''' filtered by lWMSPackageID. String values are wrapped in single quotes after
    ''' SB_FormatSQLString, and numbers are concatenated with VB's default conversion to text. A new
    ''' column has to be added here and in GetInsertSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTemp As String

        strTemp = "Update WMSMTPackage Set "
        strTemp = strTemp & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strTemp = strTemp & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strTemp = strTemp & "PackageNameC='" & G_objService.SB_FormatSQLString(strPackageNameC) & "',"
        strTemp = strTemp & "PackageNameE='" & G_objService.SB_FormatSQLString(strPackageNameE) & "',"
        strTemp = strTemp & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strTemp = strTemp & "ValidFlag=" & lValidFlag & ","
        strTemp = strTemp & "DeleteFlag=" & lDeleteFlag & ","
        strTemp = strTemp & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strTemp = strTemp & "SubLevel=" & lSubLevel & ","
        strTemp = strTemp & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strTemp = strTemp & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strTemp = strTemp & "PackageStyle='" & G_objService.SB_FormatSQLString(strPackageStyle) & "',"
        strTemp = strTemp & "WholeFlag=" & lWholeFlag & ","
        strTemp = strTemp & "MinCount=" & lMinCount & ","
        strTemp = strTemp & "PalletCount=" & lPalletCount & ","
        strTemp = strTemp & "WTCount=" & dWTCount & ","
        strTemp = strTemp & "WidCount=" & dWidCount & ","
        strTemp = strTemp & "HeiCount=" & dHeiCount & ","
        strTemp = strTemp & "LenCount=" & dLenCount & ","
        strTemp = strTemp & "PackageColor='" & G_objService.SB_FormatSQLString(strPackageColor) & "',"
        strTemp = strTemp & "PickFlag=" & lPickFlag & ","
        strTemp = strTemp & "PackageBarCode='" & G_objService.SB_FormatSQLString(strPackageBarCode) & "',"
        strTemp = strTemp & "UnitPrice=" & cUnitPrice & ","
        strTemp = strTemp & "VOLCount=" & dVOLCount & ","
        ' The last assignment carries no trailing comma, so a column appended after it needs a
        ' comma added on this line.
        strTemp = strTemp & "NetWTCount=" & cNetWTCount & ""
        strTemp = strTemp & " Where WMSPackageID=" & lWMSPackageID
        GetUpdateSQL = strTemp
    End Function

    ''' <summary>
    ''' Builds the INSERT with the column list first and the values after it in the same order.
    ''' WMSPackageID is not listed because SaveToDB takes the key from DB_GetInsertID. Both lists
    ''' must stay aligned position by position, or values land in the wrong columns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTemp As String

        strTemp = "Insert Into WMSMTPackage ("
        strTemp = strTemp & "PackageNo,"
        strTemp = strTemp & "MaterialNo,"
        strTemp = strTemp & "PackageNameC,"
        strTemp = strTemp & "PackageNameE,"
        strTemp = strTemp & "RemberCode,"
        strTemp = strTemp & "ValidFlag,"
        strTemp = strTemp & "DeleteFlag,"
        strTemp = strTemp & "Note,"
        strTemp = strTemp & "SubLevel,"
        strTemp = strTemp & "FatherNo,"
        strTemp = strTemp & "StandarCode,"
        strTemp = strTemp & "PackageStyle,"
        strTemp = strTemp & "WholeFlag,"
        strTemp = strTemp & "MinCount,"
        strTemp = strTemp & "PalletCount,"
        strTemp = strTemp & "WTCount,"
        strTemp = strTemp & "WidCount,"
        strTemp = strTemp & "HeiCount,"
        strTemp = strTemp & "LenCount,"
        strTemp = strTemp & "PackageColor,"
        strTemp = strTemp & "PickFlag,"
        strTemp = strTemp & "PackageBarCode,"
        strTemp = strTemp & "UnitPrice,"
        strTemp = strTemp & "VOLCount,"
        ' The final column has no comma, and neither does the final value below.
        strTemp = strTemp & "NetWTCount"
        strTemp = strTemp & ") Values("
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPackageNameC) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPackageNameE) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strTemp = strTemp & lValidFlag & ","
        strTemp = strTemp & lDeleteFlag & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strTemp = strTemp & lSubLevel & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPackageStyle) & "',"
        strTemp = strTemp & lWholeFlag & ","
        strTemp = strTemp & lMinCount & ","
        strTemp = strTemp & lPalletCount & ","
        strTemp = strTemp & dWTCount & ","
        strTemp = strTemp & dWidCount & ","
        strTemp = strTemp & dHeiCount & ","
        strTemp = strTemp & dLenCount & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPackageColor) & "',"
        strTemp = strTemp & lPickFlag & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strPackageBarCode) & "',"
        strTemp = strTemp & cUnitPrice & ","
        strTemp = strTemp & dVOLCount & ","
        strTemp = strTemp & cNetWTCount & ""
        strTemp = strTemp & ")"
        GetInsertSQL = strTemp
    End Function


    ''' <summary>
    ''' Resets the object to a blank, unsaved record: status Null, ID -1, strings empty, numbers 0
    ''' and ValidFlag 1. Used by the constructor, by LoadFromDB on failure and by Delete on success;
    ''' it leaves the error text alone.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull


        lWMSPackageID = -1
        strPackageNo = ""
        strMaterialNo = ""
        strPackageNameC = ""
        strPackageNameE = ""
        strRemberCode = ""
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strPackageStyle = ""
        lWholeFlag = 0
        lMinCount = 0
        lPalletCount = 0
        dWTCount = 0.0#
        dWidCount = 0.0#
        dHeiCount = 0.0#
        dLenCount = 0.0#
        strPackageColor = ""
        lPickFlag = 0
        strPackageBarCode = ""
        cUnitPrice = 0
        dVOLCount = 0.0#
        cNetWTCount = 0
    End Sub

    Private Sub SetDefaultNew()
        ' *********************************************************
        ' 创建时设置缺省值
        ' *********************************************************

        ' 清数据
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by every setter except WMSPackageID after a real change. Only Loaded moves, to
    ''' Updated. Null stays Null so an unsaved object is still inserted, Updated stays Updated, and
    ''' New is left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNull
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusUpdated
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusUpdated
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
        End Select
    End Sub

    ''' <summary>
    ''' Guarantees both counts are at least 1 in what gets written; for example MinCount -3 becomes
    ''' 1 while PalletCount 12 stays 12. The fields are assigned directly, so the status is not
    ''' changed.
    ''' </summary>
    Private Sub SubCheckUnit()
        If lMinCount <= 0 Then lMinCount = 1
        If lPalletCount <= 0 Then lPalletCount = 1
    End Sub

End Class
