' Maps one row of the WMSMTPackage table onto an in-memory object whose status decides what
' SaveToDB does: a new object is inserted, a modified one is updated, and a loaded one is left
' alone. Property setters that really change a value call ChangeObjStatus, which moves a loaded
' object to modified. LoadFromDB reads a row by key through LoadDataFromDB and marks it loaded.
' CopyFromDB loads a row and then drops its ID, so the next save inserts a new row. Every database
' call goes through G_objService, and failures return False with text appended to strErrorMsg
' instead of raising.
Imports System.Data.SqlClient
Imports ADODB
Imports CalvoBex
Imports LanleTec


Public Class WMSMTPackage
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NewInit inserts, Modified updates, Loaded writes nothing, and any other
    ''' value is reported as an error. A fresh object starts as NewInit, so its first save inserts.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.Status_NewInit

    ''' <summary>
    ''' Each failure path appends its message and ErrorToString() to this text rather than replacing
    ''' it, so ErrorMessage can hold text from several failures in a row.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Row key. It is -1 after ClearData, which the keyed methods treat as "no row". SaveToDB sets
    ''' it from DB_GetInsertID after an insert, and GetUpdateSQL uses it in the WHERE clause.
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
    ''' <summary>
    ''' SubCheckUnit raises this and lPalletCount to 1 before every insert or update when they are
    ''' zero or negative.
    ''' </summary>
    Private cMinCount As Decimal
    Private lPalletCount As Integer
    Private dWTCount As Double
    Private dWidCount As Double
    Private dHeiCount As Double
    Private dLenCount As Double
    Private strPackageColor As String
    Private lPickFlag As Integer
    Private strPackageBarCode As String
    ''' <summary>
    ''' SaveToDB overwrites this whenever length, width and height are all positive, so a value set
    ''' here only survives when a dimension is zero or less.
    ''' </summary>
    Private dVOLCount As Double
    Private cUnitPrice As Decimal
    Private cNetWTCount As Decimal


    ''' <summary>
    ''' Assigns the shared service only when it reports a live connection. On False, whatever
    ''' G_objService held before stays in use.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writing the status directly bypasses ChangeObjStatus. For example, setting Loaded after
    ''' editing fields makes SaveToDB return True without writing them.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key does not
    ''' mark the object modified. It does, however, redirect the WHERE clause of the next update or
    ''' delete.
    ''' </summary>
    Public Property WMSPackageID() As Integer
        Get
            Return lWMSPackageID
        End Get
        Set(ByVal Value As Integer)
            lWMSPackageID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every data setter below follows this pattern: only a value that differs from the current one
    ''' is stored and reported to ChangeObjStatus, so assigning the same value leaves a loaded
    ''' object unmodified.
    ''' </summary>
    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MaterialNo() As String
        Get
            Return strMaterialNo
        End Get
        Set(ByVal Value As String)
            If strMaterialNo <> Value Then
                strMaterialNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNameC() As String
        Get
            Return strPackageNameC
        End Get
        Set(ByVal Value As String)
            If strPackageNameC <> Value Then
                strPackageNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PackageNameE() As String
        Get
            Return strPackageNameE
        End Get
        Set(ByVal Value As String)
            If strPackageNameE <> Value Then
                strPackageNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageStyle() As String
        Get
            Return strPackageStyle
        End Get
        Set(ByVal Value As String)
            If strPackageStyle <> Value Then
                strPackageStyle = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WholeFlag() As Integer
        Get
            Return lWholeFlag
        End Get
        Set(ByVal Value As Integer)
            If lWholeFlag <> Value Then
                lWholeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MinCount() As Decimal
        Get
            Return cMinCount
        End Get
        Set(ByVal Value As Decimal)
            If cMinCount <> Value Then
                cMinCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletCount() As Integer
        Get
            Return lPalletCount
        End Get
        Set(ByVal Value As Integer)
            If lPalletCount <> Value Then
                lPalletCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Double setters compare exactly, so any difference in the stored binary value, however
    ''' small, marks a loaded object modified.
    ''' </summary>
    Public Property WTCount() As Double
        Get
            Return dWTCount
        End Get
        Set(ByVal Value As Double)
            If dWTCount <> Value Then
                dWTCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WidCount() As Double
        Get
            Return dWidCount
        End Get
        Set(ByVal Value As Double)
            If dWidCount <> Value Then
                dWidCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HeiCount() As Double
        Get
            Return dHeiCount
        End Get
        Set(ByVal Value As Double)
            If dHeiCount <> Value Then
                dHeiCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LenCount() As Double
        Get
            Return dLenCount
        End Get
        Set(ByVal Value As Double)
            If dLenCount <> Value Then
                dLenCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageColor() As String
        Get
            Return strPackageColor
        End Get
        Set(ByVal Value As String)
            If strPackageColor <> Value Then
                strPackageColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PickFlag() As Integer
        Get
            Return lPickFlag
        End Get
        Set(ByVal Value As Integer)
            If lPickFlag <> Value Then
                lPickFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageBarCode() As String
        Get
            Return strPackageBarCode
        End Get
        Set(ByVal Value As String)
            If strPackageBarCode <> Value Then
                strPackageBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A volume set here is replaced in SaveToDB when all three dimensions are positive.
    ''' </summary>
    Public Property VOLCount() As Double
        Get
            Return dVOLCount
        End Get
        Set(ByVal Value As Double)
            If dVOLCount <> Value Then
                dVOLCount = Value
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

    Public Property NetWTCount() As Decimal
        Get
            Return cNetWTCount
        End Get
        Set(ByVal Value As Decimal)
            If cNetWTCount <> Value Then
                cNetWTCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative or omitted key falls back to the current ID. If that is still negative, it
    ''' returns False without touching the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A cleared object has ID -1, so calling this with no key after ClearData returns False at
        ' the next check.
        If lKey < 0 Then lKey = lWMSPackageID

        If lKey < 0 Then
            Return False
        End If

        ' The result stays False until the row has been read, so every jump to L1 returns False.
        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lWMSPackageID = lKey
                LoadFromDB = True
            Else
                ' Reached when the row does not exist or reading it failed. Both cases clear the
                ' object at L1.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only after the fields are filled. LoadDataFromDB writes the fields directly rather
        ' than through the setters, so the load itself never marks the object modified.
        lObjStatus = SysConst.SysObjStatusConstants.Status_Loaded

        Exit Function

L1:
        ' Wipes every field, resets the ID to -1 and sets the status to NewInit. A failed load
        ' therefore leaves a blank new object rather than the data held before the call.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns an existing row into an unsaved copy. On success the next SaveToDB inserts a new row
    ''' carrying the same field values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lWMSPackageID

        If lKey < 0 Then
            Return False
        End If

        ' Shortcut for a record already loaded under the same key: it is marked new without
        ' reading the database again. As in the path below, the ID is dropped to -1; the insert SQL
        ' leaves WMSPackageID out and SaveToDB then sets the new key.
        If (lKey = lWMSPackageID) And (lObjStatus = SysConst.SysObjStatusConstants.Status_Loaded) Then
            lWMSPackageID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Status_NewInit
            Return True
        End If

        ' Reads the row fresh. On failure LoadFromDB has already cleared the object, so the
        ' previous contents are lost too.
        If LoadFromDB(lKey) Then
            lWMSPackageID = -1
            lObjStatus = SysConst.SysObjStatusConstants.Status_NewInit
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True on success, including when
    ''' nothing needed writing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1


        ' Volume is length × width × height / 1,000,000, rounded to five decimals through Format
        ' and converted back to Double. For example, 120 × 80 × 100 = 960000, which gives
        ' "0.96000" and then 0.96. This writes the field directly, so on a Loaded object the new
        ' volume is not saved, because the Loaded branch writes nothing.
        If dLenCount > 0 And dWidCount > 0 And dHeiCount > 0 Then
            dVOLCount = Format((dLenCount * dWidCount * dHeiCount) / 1000000, "0.00000")  ' 体积
        End If

        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Status_NewInit
                    ' Runs before the SQL is built so the inserted row carries MinCount and
                    ' PalletCount of at least 1.
                    SubCheckUnit()
                    strSQL = GetInsertSQL()

                    ' The returned value becomes the key at once. Zero or below is treated as a
                    ' failed insert, and the field keeps that value.
                    lWMSPackageID = G_objService.DB_GetInsertID(strSQL, False)

                    If lWMSPackageID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Status_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Only reachable after a setter changed a field on a loaded object, or after
                ' ObjStatus was set to Modified directly.
                Case SysConst.SysObjStatusConstants.Status_Modified
                    SubCheckUnit()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Status_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the load or the last save, so the database is not touched.
                Case SysConst.SysObjStatusConstants.Status_Loaded
                    SaveToDB = True
                ' Covers Loading and any other status value.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is given. Success clears the object
    ''' and leaves it in the NewInit state.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lWMSPackageID

        ' Unlike LoadFromDB, a missing key here also sets an error message.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then

            Dim strSQL As String
            ' The key is an Integer, so it can only add a number to the statement.
            strSQL = "Delete From WMSMTPackage Where WMSPackageID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Setting NewInit here is repeated by ClearData below, which also resets the ID to
                ' -1 so a later SaveToDB inserts rather than updates.
                lObjStatus = SysConst.SysObjStatusConstants.Status_NewInit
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

        ' Runs only on success. The error path keeps the fields, so a failed delete leaves the
        ' object as it was.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the fields from one row and returns False when the row is missing. It does not set the
    ''' ID or the status; LoadFromDB does that afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsTemp As ADODB.Recordset
        ' Columns are read by name below, so column order does not matter, but each named column
        ' must exist. A missing column raises an error and jumps to L0, leaving the earlier fields
        ' already overwritten.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From WMSMTPackage Where WMSPackageID = " & lKey, False)
        ' An empty recordset means no row has this key. It is reported as False without an error
        ' message.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        strPackageNo = G_objService.SB_MyTrim(rsTemp("PackageNo").Value)
        strMaterialNo = G_objService.SB_MyTrim(rsTemp("MaterialNo").Value)
        strPackageNameC = G_objService.SB_MyTrim(rsTemp("PackageNameC").Value)
        strPackageNameE = G_objService.SB_MyTrim(rsTemp("PackageNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTemp("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp("StandarCode").Value)
        strPackageStyle = G_objService.SB_MyTrim(rsTemp("PackageStyle").Value)
        lWholeFlag = G_objService.SB_MyVal(rsTemp("WholeFlag").Value)
        cMinCount = G_objService.SB_MyVal(rsTemp("MinCount").Value)
        lPalletCount = G_objService.SB_MyVal(rsTemp("PalletCount").Value)
        dWTCount = G_objService.SB_MyVal(rsTemp("WTCount").Value)
        dWidCount = G_objService.SB_MyVal(rsTemp("WidCount").Value)
        dHeiCount = G_objService.SB_MyVal(rsTemp("HeiCount").Value)
        dLenCount = G_objService.SB_MyVal(rsTemp("LenCount").Value)
        strPackageColor = G_objService.SB_MyTrim(rsTemp("PackageColor").Value)
        lPickFlag = G_objService.SB_MyVal(rsTemp("PickFlag").Value)
        strPackageBarCode = G_objService.SB_MyTrim(rsTemp("PackageBarCode").Value)
        dVOLCount = G_objService.SB_MyVal(rsTemp("VOLCount").Value)
        cUnitPrice = G_objService.SB_MyVal(rsTemp("UnitPrice").Value)
        cNetWTCount = G_objService.SB_MyVal(rsTemp("NetWTCount").Value)

        rsTemp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsTemp is Nothing if the select itself raised the error, and it may already be closed,
        ' so it is closed only when it is still open.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets every column except WMSPackageID, matched by the current ID.
    ''' Strings are quoted after passing through SB_FormatSQLString, and numbers are concatenated as
    ''' Visual Basic formats them. The column list must stay in step with GetInsertSQL and
    ''' LoadDataFromDB.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSMTPackage Set "

        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "PackageNameC='" & G_objService.SB_FormatSQLString(strPackageNameC) & "',"
        strSQL = strSQL & "PackageNameE='" & G_objService.SB_FormatSQLString(strPackageNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "PackageStyle='" & G_objService.SB_FormatSQLString(strPackageStyle) & "',"
        strSQL = strSQL & "WholeFlag=" & lWholeFlag & ","
        strSQL = strSQL & "MinCount=" & cMinCount & ","
        strSQL = strSQL & "PalletCount=" & lPalletCount & ","
        strSQL = strSQL & "WTCount=" & dWTCount & ","
        strSQL = strSQL & "WidCount=" & dWidCount & ","
        strSQL = strSQL & "HeiCount=" & dHeiCount & ","
        strSQL = strSQL & "LenCount=" & dLenCount & ","
        strSQL = strSQL & "PackageColor='" & G_objService.SB_FormatSQLString(strPackageColor) & "',"
        strSQL = strSQL & "PickFlag=" & lPickFlag & ","
        strSQL = strSQL & "PackageBarCode='" & G_objService.SB_FormatSQLString(strPackageBarCode) & "',"
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "VOLCount=" & dVOLCount & ","
        strSQL = strSQL & "NetWTCount=" & cNetWTCount & ""

        ' An object that was never saved has ID -1, so its UPDATE matches no row.
        strSQL = strSQL & " Where WMSPackageID=" & lWMSPackageID

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT with the column list and the value list written in the same order. Adding a
    ''' column means adding it at the same position in both, plus in GetUpdateSQL and
    ''' LoadDataFromDB.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strField, strValue As String
        Dim strSQL As String

        strSQL = "Insert Into WMSMTPackage ("

        ' WMSPackageID is left out so the database assigns the key, which SaveToDB reads back
        ' through DB_GetInsertID.
        strField = ""
        strField = strField & "PackageNo,"
        strField = strField & "MaterialNo,"
        strField = strField & "PackageNameC,"
        strField = strField & "PackageNameE,"
        strField = strField & "RemberCode,"
        strField = strField & "ValidFlag,"
        strField = strField & "DeleteFlag,"
        strField = strField & "Note,"
        strField = strField & "SubLevel,"
        strField = strField & "FatherNo,"
        strField = strField & "StandarCode,"
        strField = strField & "PackageStyle,"
        strField = strField & "WholeFlag,"
        strField = strField & "MinCount,"
        strField = strField & "PalletCount,"
        strField = strField & "WTCount,"
        strField = strField & "WidCount,"
        strField = strField & "HeiCount,"
        strField = strField & "LenCount,"
        strField = strField & "PackageColor,"
        strField = strField & "PickFlag,"
        strField = strField & "PackageBarCode,"
        strField = strField & "UnitPrice,"
        strField = strField & "VOLCount,"
        strField = strField & "NetWTCount"

        strField = strField & ") Values("

        ' Values follow the column order above one for one. After ClearData, for example,
        ' ValidFlag goes in as 1 and DeleteFlag as 0.
        strValue = ""
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strPackageNameC) & "',"
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strPackageNameE) & "',"
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strValue = strValue & lValidFlag & ","
        strValue = strValue & lDeleteFlag & ","
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strValue = strValue & lSubLevel & ","
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strPackageStyle) & "',"
        strValue = strValue & lWholeFlag & ","
        strValue = strValue & cMinCount & ","
        strValue = strValue & lPalletCount & ","
        strValue = strValue & dWTCount & ","
        strValue = strValue & dWidCount & ","
        strValue = strValue & dHeiCount & ","
        strValue = strValue & dLenCount & ","
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strPackageColor) & "',"
        strValue = strValue & lPickFlag & ","
        strValue = strValue & "'" & G_objService.SB_FormatSQLString(strPackageBarCode) & "',"
        strValue = strValue & cUnitPrice & ","
        strValue = strValue & dVOLCount & ","
        strValue = strValue & cNetWTCount & ""

        strValue = strValue & ")"

        ' Both halves are joined into one statement: the table name, the column list ending in ")
        ' Values(", and the value list closed with ")".
        strSQL = strSQL & strField & strValue

        Return strSQL
    End Function


    ''' <summary>
    ''' Resets the object to a new, unsaved record: the ID becomes -1, ValidFlag becomes 1, and
    ''' every other number is 0 and every string empty. The constructor and a failed load use this.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Reset first so the fields below count as new data. The fields are also written directly
        ' rather than through the setters, so no status change is triggered.
        lObjStatus = SysConst.SysObjStatusConstants.Status_NewInit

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
        cMinCount = 0
        lPalletCount = 0
        dWTCount = 0
        dWidCount = 0
        dHeiCount = 0
        dLenCount = 0
        strPackageColor = ""
        lPickFlag = 0
        strPackageBarCode = ""
        cUnitPrice = 0
        dVOLCount = 0
        cNetWTCount = 0

    End Sub

    ''' <summary>
    ''' Defaults for a new object are exactly the ClearData values.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Modified. NewInit stays as it is, so an unsaved object edited many
    ''' times still inserts once, and Loading is left alone.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Status_NewInit
            Case SysConst.SysObjStatusConstants.Status_Modified
            Case SysConst.SysObjStatusConstants.Status_Loaded
                lObjStatus = SysConst.SysObjStatusConstants.Status_Modified
            Case SysConst.SysObjStatusConstants.Status_Loading
        End Select
    End Sub

    ''' <summary>
    ''' Example: MinCount 0 or -3 becomes 1, while 0.5 is kept because it is positive. PalletCount 0
    ''' becomes 1. These fields are changed directly, so the status does not change.
    ''' </summary>
    Private Sub SubCheckUnit()
        If cMinCount <= 0 Then cMinCount = 1
        If lPalletCount <= 0 Then lPalletCount = 1
    End Sub


    ''' <summary>
    ''' A new object starts cleared, with ID -1 and status NewInit, so its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
End Class
