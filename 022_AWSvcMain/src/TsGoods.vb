Imports CalvoBex.SysConst
Imports ADODB

Public Class TsGoods
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Record state drives SaveToDB: 0 inserts, 2 updates, 1 saves nothing, and any other value
    ''' fails. ChangeObjStatus moves 1 to 2 when a data property changes.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text for the last failing call. Failures append runtime error text to it and nothing
    ''' here clears it, so text from earlier calls can remain in front.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Key of the record, used in every WHERE clause and in the insert.
    ''' </summary>
    Dim strGoodsIndex As String        '货物编号
    Dim strGoodsNameC As String    '货物名称（中文）
    Dim strGoodsNameE As String    '货物英文名称
    ''' <summary>
    ''' The three tax rates are read with SB_MyVal and written into SQL as unquoted numbers.
    ''' </summary>
    Private cTaxRateNor As Decimal
    Private cTaxRateSpe As Decimal
    Private cTaxRateAdd As Decimal
    Dim strChkCondition As String   '检验检疫条件
    Dim strGoodsNote As String     '货物说明

    ''' <summary>
    ''' A new object starts empty with state 0, so its first SaveToDB inserts.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when it already reports a connection. Otherwise the previous
    ''' G_objService is kept and False is returned.
    ''' </summary>
    Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal vNewValue As SysObjStatusConstants)
            If lObjStatus <> vNewValue Then lObjStatus = vNewValue
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other data properties, setting the key does not call ChangeObjStatus, so a key
    ''' change alone leaves the state as it was.
    ''' </summary>
    Public Property GoodsIndex() As String
        Get
            GoodsIndex = strGoodsIndex
        End Get
        Set(ByVal vNewValue As String)
            strGoodsIndex = vNewValue
        End Set
    End Property
    Public Property GoodsNameC() As String
        Get
            GoodsNameC = strGoodsNameC
        End Get
        Set(ByVal Value As String)
            ' Setting an equal value does nothing, so reassigning loaded values keeps state 1 and
            ' sends no update on save.
            If strGoodsNameC <> Value Then
                strGoodsNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property GoodsNameE() As String
        Get
            GoodsNameE = strGoodsNameE
        End Get
        Set(ByVal Value As String)
            If strGoodsNameE <> Value Then
                strGoodsNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TaxRateNor() As Decimal
        Get
            TaxRateNor = cTaxRateNor
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRateNor <> Value Then
                cTaxRateNor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxRateSpe() As Decimal
        Get
            TaxRateSpe = cTaxRateSpe
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRateSpe <> Value Then
                cTaxRateSpe = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxRateAdd() As Decimal
        Get
            TaxRateAdd = cTaxRateAdd
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRateAdd <> Value Then
                cTaxRateAdd = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ChkCondition() As String
        Get
            ChkCondition = strChkCondition
        End Get
        Set(ByVal Value As String)
            If strChkCondition <> Value Then
                strChkCondition = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GoodsNote() As String
        Get
            GoodsNote = strGoodsNote
        End Get
        Set(ByVal Value As String)
            If strGoodsNote <> Value Then
                strGoodsNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads a record by key, defaulting to the current GoodsIndex; with both empty it returns
    ''' False without touching any field. On success the state becomes 1. On any failure (no
    ''' connection, no matching row, read error) ClearData wipes all fields and the state drops to
    ''' 0.
    ''' </summary>
    Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim bolRtn As Boolean

        If strKey = "" Then strKey = strGoodsIndex
        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If
        bolRtn = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                strGoodsIndex = strKey
                bolRtn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"

            GoTo L1
        End If

        ' Set last, because LoadDataFromDB writes fields directly rather than through the
        ' properties; the state ends as 1 whatever it was before.
        lObjStatus = 1
        LoadFromDB = bolRtn
        Exit Function
L1:
        ' Clears even after a partial read, so no mix of old and new values is left behind.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns the object into a new record holding another record's data: state 0 means the next
    ''' SaveToDB inserts a row with the current GoodsIndex. For example, loaded with "A01" in state
    ''' 1, CopyFromDB("A01") only sets state 0 with no database read; in state 2 it reloads "A01",
    ''' dropping unsaved edits, and then sets 0.
    ''' </summary>
    Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strGoodsIndex

        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strGoodsIndex And lObjStatus = 1 Then
            lObjStatus = 0
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) Then
            lObjStatus = 0
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes according to the state, and success in state 0 or 2 sets state 1. A failed write
    ''' keeps the state and fields, so the call can be repeated.
    ''' </summary>
    Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bolRtn As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        bolRtn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case 2
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        bolRtn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the load or the last save, so no SQL is sent and True
                ' is returned.
                Case 1
                    bolRtn = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bolRtn
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function


    ''' <summary>
    ''' Deletes by the given key or by the current GoodsIndex. On success the object is cleared even
    ''' if strKey named a different record. On failure the fields are kept.
    ''' </summary>
    Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        Dim bolRtn As Boolean
        Dim strSQL As String

        If strKey = "" Then strKey = strGoodsIndex
        If strKey = "" Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If
        bolRtn = False

        If G_objService.DB_IsConnect Then
            ' The key passes through SB_FormatSQLString before it is placed between quotes.
            strSQL = "Delete TsGoods Where GoodsIndex='" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = 0
                bolRtn = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bolRtn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Empties all fields and leaves state 0, so a later SaveToDB inserts whatever the caller
        ' sets next.
        ClearData()
        Delete = bolRtn
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields. It returns False with no message of its own when no
    ''' row matches. Any field read error jumps to L0 and also returns False, with some fields
    ''' possibly already overwritten.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim rsMyData As Recordset

        rsMyData = G_objService.DB_ExecSelectSQL("Select * From TsGoods Where GoodsIndex = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If rsMyData.EOF Then
            rsMyData.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        ' Set before the reads; the L0 path replaces it with False if a read fails.
        LoadDataFromDB = True
        ' Fields are assigned directly, not through the properties, so reading does not change the
        ' state.
        strGoodsNameC = G_objService.SB_MyTrim(rsMyData.Fields("GoodsNameC").Value)
        strGoodsNameE = G_objService.SB_MyTrim(rsMyData.Fields("GoodsNameE").Value)
        cTaxRateNor = G_objService.SB_MyVal(rsMyData.Fields("TaxRateNor").Value)
        cTaxRateSpe = G_objService.SB_MyVal(rsMyData.Fields("TaxRateSpe").Value)
        cTaxRateAdd = G_objService.SB_MyVal(rsMyData.Fields("TaxRateAdd").Value)
        strChkCondition = G_objService.SB_MyTrim(rsMyData.Fields("ChkCondition").Value)
        strGoodsNote = G_objService.SB_MyTrim(rsMyData.Fields("GoodsNote").Value)
        rsMyData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsMyData Is Nothing AndAlso rsMyData.State <> ObjectStateEnum.adStateClosed Then rsMyData.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an UPDATE of every data column for the row whose key is strGoodsIndex. Text values go
    ''' through SB_FormatSQLString and are quoted, while rates are appended as numbers. If the key
    ''' was changed after loading, the row with the new key is the one targeted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsGoods Set "
        strSQL = strSQL & "GoodsNameC='" & G_objService.SB_FormatSQLString(strGoodsNameC) & "',"
        strSQL = strSQL & "GoodsNameE='" & G_objService.SB_FormatSQLString(strGoodsNameE) & "',"
        strSQL = strSQL & "TaxRateNor=" & cTaxRateNor & ","
        strSQL = strSQL & "TaxRateSpe=" & cTaxRateSpe & ","
        strSQL = strSQL & "TaxRateAdd=" & cTaxRateAdd & ","
        strSQL = strSQL & "ChkCondition='" & G_objService.SB_FormatSQLString(strChkCondition) & "',"
        strSQL = strSQL & "GoodsNote='" & G_objService.SB_FormatSQLString(strGoodsNote) & "'"
        strSQL = strSQL & " Where GoodsIndex='" & G_objService.SB_FormatSQLString(strGoodsIndex) & "'"

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT with the same columns as GetUpdateSQL plus GoodsIndex, with column and
    ''' value lists in matching order. Keep both lists aligned when adding a column.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsGoods ("
        strSQL = strSQL & "GoodsIndex,"
        strSQL = strSQL & "GoodsNameC,"
        strSQL = strSQL & "GoodsNameE,"
        strSQL = strSQL & "TaxRateNor,"
        strSQL = strSQL & "TaxRateSpe,"
        strSQL = strSQL & "TaxRateAdd,"
        strSQL = strSQL & "ChkCondition,"
        strSQL = strSQL & "GoodsNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsIndex) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsNameE) & "',"
        strSQL = strSQL & cTaxRateNor & ","
        strSQL = strSQL & cTaxRateSpe & ","
        strSQL = strSQL & cTaxRateAdd & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strChkCondition) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsNote) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Public reset that empties every field and sets state 0, so the object behaves as if newly
    ''' created.
    ''' </summary>
    Sub ClearData()
        lObjStatus = 0
        strGoodsIndex = ""
        strGoodsNameC = ""
        strGoodsNameE = ""
        cTaxRateNor = 0
        cTaxRateSpe = 0
        cTaxRateAdd = 0
        strChkCondition = ""
        strGoodsNote = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only state 1 changes. An edited new record (state 0) must still be inserted, and states 2
    ''' and 3 are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0
            Case 1
                lObjStatus = 2
            Case 2
            Case 3
        End Select
    End Sub

End Class
