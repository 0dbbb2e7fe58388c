' Loads a spreadsheet or uploaded stream according to an EDI import rule kept in the database,
' checks it, and hands the rows to objects or a save script. SetService must come first, because
' every method uses G_objService. MakeLoadFile turns a rule index into an EDIObjectID, loads the
' field definitions into m_FieldTable, builds the typed columns of m_oDataEnd, lets
' SubMakeDataTableInit fill m_oDataInit, and converts each raw row into a typed row.
' MakeCheckValid then writes per-row messages into the ErrorMsg column of m_oDataInit.
' MakeDataToObject and MakeSaveToDB consume the result. Row N of m_FieldTable always describes
' column N of m_oDataEnd, and failures return False with the text left in ErrorMessage.
Imports System.IO
Imports System.Data
Imports CalvoBex
Imports Fennoza.SysScript
Imports Fennoza.AWSysPrevlige

Partial Public Class ExcelImp
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Holds the text of the last failure, read through ErrorMessage; only MakeCheckValid clears
    ''' it, so other methods leave an older message in place when they succeed.
    ''' </summary>
    Private strErrorMsg As String = ""
    Public m_oDataHeader As New DataTable
    ''' <summary>
    ''' Raw cells are addressed by each field's MatchColIdx; validation also writes into a column
    ''' named ErrorMsg, so the table must contain one.
    ''' </summary>
    Public m_oDataInit As New DataTable '初始，原始数据
    ''' <summary>
    ''' Columns are rebuilt by SubLoadEDIField, one per field definition and in the same order, so
    ''' every loop uses the field index lCol as the column index here.
    ''' </summary>
    Public m_oDataEnd As New DataTable '改变数据类型之后
    ''' <summary>
    ''' Field definitions for the current rule; every column is String, which is why numeric
    ''' settings are always read back through SB_MyVal.
    ''' </summary>
    Public m_FieldTable As New DataTable
    ''' <summary>
    ''' Also passed to each SysScript and decides whether script references are looked up under
    ''' "bin\".
    ''' </summary>
    Public m_bWeb As Boolean = True '在Web上运行，还是在WinForm调试
    ''' <summary>
    ''' Only added to the row number in MakeCheckValid's error text.
    ''' </summary>
    Private lRowStart As Integer = 0 '开始行，也是标题行数，去掉的
    Private lSheetIdx As Integer = 0
    Private m_ArrPara(9) As String

    ''' <summary>
    ''' Rule header loaded by LoadFromDB, supplying RowStart, AllOverScript, ObjectName and
    ''' ObjectClass.
    ''' </summary>
    Private oEDIObject As New SysEDIObject
    ''' <summary>
    ''' Rejects a service that is not connected and leaves the previous one in place; on success the
    ''' same service is also given to oEDIObject.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            oEDIObject.SetService(G_objService)
            Return True
        Else
            Return False
        End If
    End Function
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Default Public Property EDIPara(ByVal lIndex As Integer) As String
        Get
            Return m_ArrPara(lIndex)
        End Get
        Set(ByVal value As String)
            m_ArrPara(lIndex) = value
        End Set
    End Property
    ''' <summary>
    ''' The inverse of m_bWeb: setting IsTest to True makes scripts run with the non-web setting and
    ''' drops "bin\" from reference paths.
    ''' </summary>
    Public Property IsTest() As Boolean
        Get
            Return Not m_bWeb
        End Get
        Set(ByVal value As Boolean)
            m_bWeb = Not value
        End Set
    End Property
    ''' <summary>
    ''' Returns the field index, which is also the m_oDataEnd column, whose FieldName (match type 0)
    ''' or ObjPropertyName (any other type) equals strField ignoring case; -1 means no match, and 0
    ''' is returned both for a load failure and for a match on the first field.
    ''' </summary>
    Public Function MakeCvtColNameToIdx(ByVal lEDIRuleIdx As Integer, ByVal lMathcType As Integer, ByVal strField As String) As Integer
        Dim lID As Integer
        ' Definitions are loaded only when the table is empty, so once a rule is loaded,
        ' lEDIRuleIdx is ignored.
        If m_FieldTable.Rows.Count < 1 Then
            lID = SubCvtRuleIdxToID(lEDIRuleIdx)
            If lID < 1 Then
                strErrorMsg = "未找到对应的导入EDI模板，请检查!"
                Return 0
            End If
            If SubLoadEDIField(lID) = False Then
                Return 0
            End If
        End If
        Dim lRow As Integer
        If lMathcType = 0 Then
            For lRow = 0 To m_FieldTable.Rows.Count - 1
                If LCase(m_FieldTable.Rows(lRow)("FieldName")) = LCase(strField) Then Return lRow
            Next
        Else
            For lRow = 0 To m_FieldTable.Rows.Count - 1
                If LCase(m_FieldTable.Rows(lRow)("ObjPropertyName")) = LCase(strField) Then Return lRow
            Next
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Path overload: the file is opened read-only and closed as soon as m_oDataInit is filled,
    ''' since the conversion that follows only reads the in-memory tables; unlike the stream
    ''' overload it has no Try, so exceptions reach the caller.
    ''' </summary>
    Public Function MakeLoadFile(ByVal lFileType As Integer, ByVal lEDIRuleIdx As Integer, ByVal strFileName As String) As Boolean
        Dim lID As Integer
        lID = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            Return False
        End If
        oEDIObject.LoadFromDB(lID)
        If SubLoadEDIField(lID) = False Then Return False
        Using oFileStream As New IO.FileStream(strFileName, IO.FileMode.Open, IO.FileAccess.Read)
            ' Reading starts at the rule's RowStart, which is passed to SubMakeDataTableInit.
            If SubMakeDataTableInit(oFileStream, 0, oEDIObject.RowStart) = False Then Return False
        End Using
        ' Conversion needs both m_FieldTable and a filled m_oDataInit, so it must come after the
        ' two steps above.
        If SubCvtDataInit2End() = False Then Return False
        Return True
    End Function
    Public Function MakeLoadFile(ByVal lFileType As Integer, ByVal lEDIRuleIdx As Integer, ByVal oStream As IO.Stream) As Boolean
        Dim lID As Integer
        lID = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            Return False
        End If
        ' An empty upload is rejected before the rule's definitions are loaded, so earlier
        ' definitions stay as they were.
        If oStream.Length <= 0 Then
            strErrorMsg = "必须先选择文件进行上传，请检查!"
            Return False
        End If
        Try
            ' Binds oEDIObject to the current G_objService again before loading the rule header.
            oEDIObject.SetService(G_objService)
            oEDIObject.LoadFromDB(lID)
            If SubLoadEDIField(lID) = False Then
                Return False
            End If
            If SubMakeDataTableInit(oStream, 0, oEDIObject.RowStart) = False Then Return False
            If SubCvtDataInit2End() = False Then Return False
            Return True
        Catch ex As Exception
            strErrorMsg = "导入Excel错误!" & ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Runs in two passes. The first works on raw data: required non-lookup fields must not be
    ''' blank, and DuplicateType 1/21 or 2/22 looks for repeats inside the file. The second runs
    ''' only if the first passed: required lookup fields (DataType 1) must have resolved, and
    ''' DuplicateType 11/21 or 12/22 checks the database. For example, type 21 is checked both in
    ''' the file and in the database, counting blanks. Each row's ErrorMsg keeps only the last
    ''' message written to it, and "列" numbers the field (index + 1), not the sheet column.
    ''' </summary>
    Public Function MakeCheckValid() As Boolean
        Dim bAllOK As Boolean = True
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lDataType As Integer
        Dim lMustFlag As Integer
        Dim strDefValue As String
        Dim strFieldName As String
        strErrorMsg = ""
        Try
            For lCol = 0 To m_FieldTable.Rows.Count - 1 '检查初始EDI数据的重复有效性
                ' A field's raw column in m_oDataInit comes from its MatchColIdx, not from its
                ' position in m_FieldTable.
                Dim lMatchColIdx As Integer = CInt(G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MatchColIdx")))
                If G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MustFlag")) > 0 And G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType")) <> 1 Then
                    lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
                    strFieldName = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldName"))
                    strDefValue = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldDefValue"))
                    For lRow = 0 To m_oDataInit.Rows.Count - 1
                        ' A cell counts as missing when SB_MyTrim gives an empty string.
                        If G_objService.SB_MyTrim(m_oDataInit.Rows(lRow)(lMatchColIdx)).Length = 0 Then
                            m_oDataInit.Rows(lRow)("ErrorMsg") = "列" & lCol + 1 & "值不能为空！"
                            bAllOK = False
                        End If
                    Next

                End If
                If G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DuplicateType")) > 0 Then
                    Select Case G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DuplicateType"))
                        Case 1, 21 '源数据重复检查
                            ' The in-file check uses the raw column; the "ignore empty" variants
                            ' skip pairs of blank values.
                            If SubMakeChkDuplicateDT(m_oDataInit, lMatchColIdx, False) Then
                                bAllOK = False

                            End If
                        Case 2, 22 '检查源数据重复:忽略空值
                            If SubMakeChkDuplicateDT(m_oDataInit, lMatchColIdx, True) Then
                                bAllOK = False
                            End If
                    End Select
                End If
            Next
            ' Returning here means lookup and database problems are reported only after the
            ' in-file problems are gone.
            If bAllOK = False Then
                strErrorMsg = "初始数据检查错误!"
                Return False
            End If
            For lCol = 0 To m_FieldTable.Rows.Count - 1 '检查初始EDI数据的重复有效性
                If G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MustFlag")) > 0 And G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType")) = 1 Then
                    For lRow = 0 To m_oDataEnd.Rows.Count - 1
                        ' SubMakeCvtMT writes "" when a lookup finds no key, so an empty converted
                        ' value here means the raw text was not found.
                        If G_objService.SB_MyTrim(m_oDataEnd.Rows(lRow)(lCol)).Length = 0 Then
                            ' The message goes to the matching raw row; rows line up one to one
                            ' because SubCvtDataInit2End builds m_oDataEnd rows in m_oDataInit
                            ' order.
                            m_oDataInit.Rows(lRow)("ErrorMsg") = "列" & lCol + 1 & "值在数据库中未找到！"
                            bAllOK = False
                        End If
                    Next

                End If
                If G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DuplicateType")) > 0 Then
                    Select Case G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DuplicateType"))
                        Case 11, 21 '源数据重复检查
                            ' The database check is given the field index lCol as the column to
                            ' read.
                            If SubMakeChkDuplicateDB(m_oDataInit, lCol, False) Then
                                bAllOK = False
                            End If
                        Case 12, 22 '检查源数据重复:忽略空值
                            If SubMakeChkDuplicateDB(m_oDataInit, lCol, True) Then
                                bAllOK = False
                            End If
                    End Select
                End If
            Next
            If bAllOK = False Then
                strErrorMsg = "目标数据检查错误!"
            End If
            Return bAllOK
        Catch ex As Exception
            ' The row and field reached when the exception occurred are included in the message
            ' and written to the debug log.
            strErrorMsg = "检查数据有效性：" & lRow + lRowStart & " 列：" & lCol & "的时候发生错误!" & ex.Message
            G_objService.Sys_WriteDebug("EDIImport-CheckDataValid", strErrorMsg & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies row lRow of oData onto oObject. Definitions load only if none are loaded yet, and
    ''' only then is the rule required to name an object class and name; after MakeLoadFile the rule
    ''' index is ignored and that check is skipped.
    ''' </summary>
    Public Function MakeDataToObject(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal oObject As Object, ByVal lRow As Integer) As Boolean
        If m_FieldTable.Rows.Count < 1 Then
            Dim lID As Integer
            lID = SubCvtRuleIdxToID(lEDIRuleIdx)
            If lID < 1 Then
                strErrorMsg = "未找到对应的导入EDI模板，请检查!"
                Return False
            End If
            If oEDIObject.LoadFromDB(lID) = False Then
                strErrorMsg = "装载SysEDIObject错误!" & oEDIObject.ErrorMessage
                Return False
            End If
            If SubLoadEDIField(lID) = False Then Return False
            If oEDIObject.ObjectName.Length = 0 Or oEDIObject.ObjectClass.Length = 0 Then
                strErrorMsg = "请设置EDIObject里面的对象类型和名称!"
                G_objService.Sys_WriteDebug("EDIImport-MakeObjectArray", strErrorMsg & " EDIObjectID=" & oEDIObject.EDIObjectID)
                Return False
            End If
        End If
        Return SubSaveRowToObject(oObject, oData, lRow)
    End Function

    ''' <summary>
    ''' Sorts in place, so callers holding this DataTable see the new order: a sorted copy is taken
    ''' from the view, then the rows are cleared and re-imported. For example, lSortCol 2 with bASC
    ''' False sorts by "&lt;name of column 2&gt; DESC". The view keeps its Sort setting afterwards.
    ''' </summary>
    Public Function MakeDataSort(ByVal oData As DataTable, ByVal lSortCol As Integer, ByVal bASC As Boolean) As Boolean
        If bASC Then
            oData.DefaultView.Sort = oData.Columns(lSortCol).ColumnName & " ASC"
        Else
            oData.DefaultView.Sort = oData.Columns(lSortCol).ColumnName & " DESC"
        End If
        Dim oSorted As DataTable = oData.DefaultView.ToTable
        oData.Rows.Clear()
        For Each drRow As DataRow In oSorted.Rows
            oData.ImportRow(drRow)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Saving needs no loaded field definitions; the whole table, the rule index and the parameter
    ''' array go to the rule's AllOverScript, and a rule without that script fails.
    ''' </summary>
    Public Function MakeSaveToDB(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable) As Boolean
        Dim lID As Integer
        lID = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            Return False
        End If
        oEDIObject.LoadFromDB(lID)
        If oEDIObject.AllOverScript.Length > 0 Then
            Return SubExecScriptSave(oEDIObject.AllOverScript, lEDIRuleIdx, oData)
        Else
            strErrorMsg = "保存Script为空!"
            Return False
        End If
    End Function

    '==========================================================================
    Private Function SubSaveRowToObject(ByVal oObject As Object, ByVal oData As DataTable, ByVal lRow As Integer) As Boolean
        ' Sets one object property per field with a non-empty ObjPropertyName. OverWriteFlag 0
        ' always assigns the value, even blank or zero; otherwise a DataType 3 value is assigned
        ' only when non-zero, and other types only when the trimmed text is non-empty, passed as
        ' String. For example, flag 1, type 3 and value 0 leave the property unchanged.
        Dim strPropertyName As String = ""
        Dim lCol As Integer
        Dim lDataType As Integer
        Dim lOverWrite As Integer
        Dim oValue As Object
        Try
            For lCol = 0 To m_FieldTable.Rows.Count - 1
                lOverWrite = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("OverWriteFlag"))
                lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
                strPropertyName = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("ObjPropertyName"))
                ' The value is read before the property name is checked, so oData needs a column
                ' for every FieldName, even for fields that set no property; a missing column ends
                ' in the Catch below.
                oValue = oData.Rows(lRow).Item(m_FieldTable.Rows(lCol)("FieldName"))
                If strPropertyName.Length > 0 Then
                    If lOverWrite = 0 Then  '强制覆盖
                        ' SubSetObjProperty swallows its own errors, so this Catch mainly reports
                        ' a bad row index or missing column.
                        SubSetObjProperty(oObject, strPropertyName, oValue)
                    ElseIf lDataType = 3 Then
                        Dim dcTemp As Decimal = G_objService.SB_MyVal(oValue)
                        If dcTemp <> 0 Then SubSetObjProperty(oObject, strPropertyName, dcTemp)
                    Else
                        Dim strTemp As String = G_objService.SB_MyTrim(oValue)
                        If strTemp.Length > 0 Then SubSetObjProperty(oObject, strPropertyName, strTemp)
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            strErrorMsg = "设置部件属性" & strPropertyName & "的时候发生错误!" & ex.Message
            G_objService.Sys_WriteDebug("EDIImport-LoadToObject", strErrorMsg & " Row=" & lRow)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds m_FieldTable from the rule's valid field rows, ordered by MatchColIdx, then
    ''' rebuilds m_oDataEnd with one typed column per field in that same order. Types 0 and 5 become
    ''' Int32, 3 Decimal, 4 DateTime, and 1, 2 and all others String. m_oDataInit is not touched.
    ''' </summary>
    Private Function SubLoadEDIField(ByVal lEDIObjectID As Integer) As Boolean
        Try
            ' Rows and columns are both cleared, so a second load replaces the definitions instead
            ' of adding to them.
            m_FieldTable.Rows.Clear()
            m_FieldTable.Columns.Clear()
            m_FieldTable.Columns.Add("EDIFieldType", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("MatchColIdx", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("DataType", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("MTMatchSQL", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("FieldCvtScript", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("FieldDefValue", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("MustFlag", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("ObjPropertyName", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("FieldName", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("DuplicateType", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("DuplicateChkSQL", Type.GetType("System.String"))
            m_FieldTable.Columns.Add("OverWriteFlag", Type.GetType("System.String"))
            ' The ID is an Integer, so only a number is concatenated into the SQL.
            Dim strSQL As String = "Select * From SysEDIObjField Where ValidFlag=1 And SysEDIObjField.EDIObjectID=" & lEDIObjectID & " Order By MatchColIdx"
            Dim pRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL)
            Dim drNew As DataRow
            While pRs.EOF = False
                drNew = m_FieldTable.NewRow
                ' Numeric results are stored as text in these String columns; DataType 3, for
                ' example, is kept as "3".
                drNew("EDIFieldType") = G_objService.SB_MyVal(pRs.Fields("EDIFieldType").Value)
                drNew("MatchColIdx") = G_objService.SB_MyTrim(pRs.Fields("MatchColIdx").Value)
                drNew("DataType") = G_objService.SB_MyVal(pRs.Fields("DataType").Value)
                drNew("MTMatchSQL") = G_objService.SB_MyTrim(pRs.Fields("MTMatchSQL").Value)
                drNew("FieldCvtScript") = G_objService.SB_MyTrim(pRs.Fields("FieldCvtScript").Value)
                drNew("FieldDefValue") = G_objService.SB_MyTrim(pRs.Fields("FieldDefValue").Value)
                drNew("MustFlag") = G_objService.SB_MyVal(pRs.Fields("MustFlag").Value)
                drNew("ObjPropertyName") = G_objService.SB_MyTrim(pRs.Fields("ObjPropertyName").Value)
                drNew("FieldName") = G_objService.SB_MyTrim(pRs.Fields("FieldName").Value)
                drNew("DuplicateType") = G_objService.SB_MyTrim(pRs.Fields("DuplicateType").Value)
                drNew("DuplicateChkSQL") = G_objService.SB_MyTrim(pRs.Fields("DuplicateChkSQL").Value)
                drNew("OverWriteFlag") = G_objService.SB_MyTrim(pRs.Fields("OverWriteFlag").Value)
                m_FieldTable.Rows.Add(drNew)
                pRs.MoveNext()
            End While
            '建立目标DataTable
            Dim strName As String
            m_oDataEnd.Rows.Clear()
            m_oDataEnd.Columns.Clear()
            For lRow = 0 To m_FieldTable.Rows.Count - 1
                strName = G_objService.SB_MyTrim(m_FieldTable.Rows(lRow)("FieldName"))
                Select Case G_objService.SB_MyVal(m_FieldTable.Rows(lRow)("DataType"))
                    Case 0
                        ' Two fields with the same FieldName make Columns.Add throw a
                        ' duplicate-name error, which the Catch turns into a False return.
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.Int32"))
                    Case 1
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.String"))
                    Case 2
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.String"))
                    Case 3
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.Decimal"))
                    Case 4
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.DateTime"))
                    Case 5
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.Int32"))
                    Case Else
                        m_oDataEnd.Columns.Add(strName, Type.GetType("System.String"))
                End Select
            Next
            Return True
        Catch ex As Exception
            strErrorMsg = "EDI 根据数据建立目标DataTable错误：" & ex.Message
            Return False
        End Try
    End Function
    '转换,根据 EDI的定义，将中间表DataTable的原始信息，转换为符合数据类型要求的信息
    Private Function SubCvtDataInit2End() As Boolean
        Dim bAllOK As Boolean = True
        Dim lRow As Integer
        Dim lCol As Integer
        Dim oValue As Object
        Dim drNew As DataRow
        Dim lDataType As Integer
        Dim strScript As String
        Dim lMatchColIdx As Integer
        For lRow = 0 To m_oDataInit.Rows.Count - 1
            drNew = m_oDataEnd.NewRow()
            For lCol = 0 To m_FieldTable.Rows.Count - 1
                lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
                strScript = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
                If strScript.Length = 0 Then
                    If lDataType <> 1 Then
                        oValue = SubCvtFieldValue(lRow, lCol, drNew)
                        If oValue IsNot Nothing Then
                            drNew(lCol) = oValue
                        End If
                    Else
                        ' SubCvtFieldValue gives lookup fields only their default (FieldDefValue
                        ' or ""), which stays until SubMakeCvtMT overwrites it.
                        oValue = SubCvtFieldValue(lRow, lCol, drNew)
                        If oValue IsNot Nothing Then
                            drNew(lCol) = oValue
                        Else
                            drNew(lCol) = ""
                        End If
                    End If
                End If
            Next
            m_oDataEnd.Rows.Add(drNew)
        Next
        For lCol = 0 To m_FieldTable.Rows.Count - 1
            strScript = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
            lMatchColIdx = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MatchColIdx"))
            If strScript.Length > 0 Then
                For lRow = 0 To m_oDataInit.Rows.Count - 1
                    If SubExecScriptRow(strScript, lRow, lCol, lMatchColIdx) = False Then bAllOK = False
                Next
            Else
                lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
                Dim strSQL As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("MTMatchSQL"))
                ' @ParaN@ placeholders are replaced before the spec is split.
                strSQL = SubConvertPara(strSQL)
                If lDataType = 1 Then
                    ' The comma-separated spec is read as table, key column, match column and
                    ' extra condition; "T,K,M,X" gives Select K,M From T with X added through
                    ' SB_AddSQLString.
                    Dim strTable As String = G_objService.SB_SeperateGetItem(strSQL, 1, ",")
                    Dim strMainKey As String = G_objService.SB_SeperateGetItem(strSQL, 2, ",")
                    Dim strMatchKey As String = G_objService.SB_SeperateGetItem(strSQL, 3, ",")
                    Dim strAttSQL As String = G_objService.SB_SeperateGetItem(strSQL, 4, ",")
                    SubMakeCvtMT(lCol, strTable, strMainKey, strMatchKey, strAttSQL)
                End If
            End If
        Next
        Return bAllOK
    End Function
    ''' <summary>
    ''' First picks a fallback value for the field's type: FieldDefValue when set, or else 0, "",
    ''' 1900-01-01, or -1 for type 5. The fallback is returned when MatchColIdx lies outside
    ''' m_oDataInit's columns; MatchColIdx 7 with five raw columns, for example, logs and returns
    ''' the fallback. For a column in range, the cell itself is converted, so FieldDefValue then
    ''' matters only for lookup fields. A date that fails to convert becomes 1900-01-01, not
    ''' FieldDefValue.
    ''' </summary>
    Private Function SubCvtFieldValue(ByVal lRow As Integer, ByVal lCol As Integer, ByVal oRow As DataRow) As Object
        Dim lDataType As Integer = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
        Dim strScript As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
        Dim lMatchColIdx As Integer = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MatchColIdx"))
        Dim strDefValue As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldDefValue"))
        Dim strFieldName As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldName"))
        Dim oNullValue As Object
        Select Case lDataType
            Case 0
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.SB_MyVal(strDefValue)
                Else
                    oNullValue = 0
                End If
            Case 1
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.SB_MyTrim(strDefValue)
                Else
                    oNullValue = ""
                End If
            Case 2
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.SB_MyTrim(strDefValue)
                Else
                    oNullValue = ""
                End If
            Case 3
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.SB_MyVal(strDefValue)
                Else
                    oNullValue = 0
                End If
            Case 4
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.DB_MyDate(strDefValue)
                Else
                    oNullValue = CDate("1900-01-01")
                End If
            Case 5 '序号
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.SB_MyVal(strDefValue)
                Else
                    oNullValue = -1
                End If
            Case Else
                If strDefValue.Length > 0 Then
                    oNullValue = G_objService.SB_MyTrim(strDefValue)
                Else
                    oNullValue = ""
                End If
        End Select
        If lMatchColIdx >= m_oDataInit.Columns.Count Or lMatchColIdx < 0 Then
            G_objService.Sys_WriteDebug("EDI Field", "MatchColIdx匹配错误！MatchColIdx=" & lMatchColIdx)
            Return oNullValue
        End If
        Select Case lDataType
            Case 0 '整数
                oNullValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow)(lMatchColIdx))
            ' No assignment here, so a lookup field keeps the fallback chosen above.
            Case 1 '用其他表的主键匹配，选择"ID,INT编号|CommAreaID|Name Like '@CELL@%'"
            Case 2 '文本
                oNullValue = G_objService.SB_MyTrim(m_oDataInit.Rows(lRow)(lMatchColIdx))
            Case 3 '浮点数
                oNullValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow)(lMatchColIdx))
            Case 4 '日期时间
                Try
                    oNullValue = G_objService.DB_MyDate(m_oDataInit.Rows(lRow)(lMatchColIdx))
                Catch ex As Exception
                    oNullValue = CDate("1900-01-01")
                End Try
            Case 5 '序号
                oNullValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow)(lMatchColIdx))
            Case Else
                oNullValue = G_objService.SB_MyTrim(m_oDataInit.Rows(lRow)(lMatchColIdx))
        End Select
        Return oNullValue
    End Function
    Private Function SubChkDBExist(ByVal strDuplicateSQL As String, ByVal strValue As String) As Boolean
        Try
            If strDuplicateSQL.Length > 0 And strValue.Length > 0 Then
                strDuplicateSQL = strDuplicateSQL.ToUpper
                strDuplicateSQL = strDuplicateSQL.Replace("@CELL@", strValue.Replace("'", "''"))
                Dim pRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strDuplicateSQL)
                If pRs.EOF Then
                    Return False
                Else
                    Return True
                End If
            Else
                If strDuplicateSQL.Length = 0 Then G_objService.Sys_WriteDebug("EDIImport", "DuplicateSQL为空! ")
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("EDIImport", "检查字段重复错误! " & strDuplicateSQL & "  " & ex.Message)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The first matching rule's EDIObjectID, or -1 when no rule has this index; the index is an
    ''' Integer, so only a number enters the SQL.
    ''' </summary>
    Private Function SubCvtRuleIdxToID(ByVal lRuleIdx As Integer) As Integer
        Dim pRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select EDIObjectID From SysEDIObject Where EDIRuleIdx=" & lRuleIdx)
        If pRs.EOF = False Then
            Return G_objService.SB_MyVal(pRs.Fields("EDIObjectID").Value)
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Supports a plain property name or a two-part "A.B" path, which reads A and then sets B on
    ''' it; any error, such as an unknown property, is swallowed, leaving the object unchanged with
    ''' no message.
    ''' </summary>
    Private Sub SubSetObjProperty(ByVal oObject As Object, ByVal strPropertyName As String, ByVal oValue As Object)
        Try
            If InStr(strPropertyName, ".") <= 0 Then
                CallByName(oObject, strPropertyName, CallType.Set, oValue)
            Else
                Dim strFirstPro As String = G_objService.SB_SeperateGetItem(strPropertyName, 1, ".")
                Dim strSecondPro As String = G_objService.SB_SeperateGetItem(strPropertyName, 2, ".")
                Dim oFirstObj As Object = CallByName(oObject, strFirstPro, CallType.Get)
                CallByName(oFirstObj, strSecondPro, CallType.Set, oValue)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Gives the script the rule index, the data table and the parameter array; success is judged
    ''' by the IsOK flag of the SysBaseAjax hook after Running, so the script must report through
    ''' that hook, and its ErrorMessage becomes this class's error.
    ''' </summary>
    Private Function SubExecScriptSave(ByVal strScript As String, ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable) As Boolean
        Dim oPara(2) As Object
        oPara(0) = lEDIRuleIdx
        oPara(1) = oData
        oPara(2) = m_ArrPara
        Dim objSpt As New Fennoza.SysScript.SysBaseAjax
        Dim oHook(0) As Object
        oHook(0) = objSpt
        Dim oScript As New Fennoza.SysScript.SysScript(m_bWeb)
        SubCreateScript(oScript, strScript)
        Try
            oScript.Running(G_objService, oPara, oHook)
            If objSpt.IsOK Then
                Return True
            Else
                strErrorMsg = objSpt.ErrorMessage
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = "SubExecScriptSave Error! --" & ex.Message
            G_objService.Sys_WriteDebug("EDI ExecScriptSave", strErrorMsg)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Gives the script the row, the field index, the raw column index, the live raw, converted and
    ''' field tables, and the parameters. A new SysScript is built, with source and references set,
    ''' on every call, which happens once per row of each scripted field.
    ''' </summary>
    Private Function SubExecScriptRow(ByVal strScript As String, ByVal lRow As Integer, ByVal lCol As Integer, ByVal lMatchColIdx As Integer) As Boolean
        Dim oPara(6) As Object
        oPara(0) = lRow
        oPara(1) = lCol
        oPara(2) = lMatchColIdx
        oPara(3) = m_oDataInit
        oPara(4) = m_oDataEnd
        oPara(5) = m_FieldTable
        oPara(6) = m_ArrPara
        Dim objSpt As New Fennoza.SysScript.SysBaseAjax
        Dim oHook(0) As Object
        oHook(0) = objSpt
        Dim oScript As New Fennoza.SysScript.SysScript(m_bWeb)
        SubCreateScript(oScript, strScript)
        Try
            oScript.Running(G_objService, oPara, oHook)
            If objSpt.IsOK Then
                Return True
            Else
                strErrorMsg = objSpt.ErrorMessage
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = "SubExecScriptRow Error! --" & ex.Message
            G_objService.Sys_WriteDebug("EDI SubExecScriptRow", strErrorMsg)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when two rows share a value in column lCol. Fewer than two rows never give a
    ''' duplicate. The table is copied, each copy row gets Grid_Idx (its original position), the
    ''' copy is sorted on the column, and neighbours are compared. Values B, A, B in rows 0 to 2,
    ''' for example, sort to A(1), B(0), B(2), so raw rows 0 and 2 are marked; three equal values
    ''' mark all three. Marks always go to m_oDataInit, whatever table is passed in.
    ''' </summary>
    Private Function SubMakeChkDuplicateDT(ByVal oDataTable As DataTable, ByVal lCol As Integer, ByVal bIgnoreEmpty As Boolean) As Boolean
        If oDataTable.Rows.Count < 2 Then Return False
        Dim bResult As Boolean = False
        Dim lRow As Integer
        Dim dtTemp As DataTable = oDataTable.Copy
        dtTemp.Columns.Add("Grid_Idx")
        For lRow = 0 To dtTemp.Rows.Count - 1
            dtTemp.Rows(lRow)("Grid_Idx") = lRow
        Next
        Dim strValue1 As String
        Dim strValue2 As String
        dtTemp.DefaultView.Sort = dtTemp.Columns(lCol).ColumnName
        dtTemp = dtTemp.DefaultView.ToTable
        For lRow = 0 To dtTemp.Rows.Count - 2
            strValue1 = dtTemp.Rows(lRow).Item(lCol)
            strValue2 = dtTemp.Rows(lRow + 1).Item(lCol)
            If strValue1 = strValue2 Then
                ' With bIgnoreEmpty, a pair of empty strings is not counted as a duplicate.
                If strValue1.Length = 0 And bIgnoreEmpty Then
                Else
                    m_oDataInit.Rows(G_objService.SB_MyVal(dtTemp.Rows(lRow)("Grid_Idx"))).Item("ErrorMsg") = "列" & lCol + 1 & "值" & strValue1 & "数据重复!"
                    m_oDataInit.Rows(G_objService.SB_MyVal(dtTemp.Rows(lRow + 1)("Grid_Idx"))).Item("ErrorMsg") = "列" & lCol + 1 & "值" & strValue1 & "数据重复!"
                    bResult = True
                End If
            End If
        Next
        Return bResult
    End Function
    Private Function SubMakeChkDuplicateDB(ByVal oDataTable As DataTable, ByVal lCol As Integer, ByVal bIgnoreEmpty As Boolean) As Boolean
        Dim bResult As Boolean = False
        Dim lRow As Integer
        Dim strValue As String

        Dim strTName As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldName"))
        Dim strDuplicateSQL As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("DuplicateChkSQL"))
        strDuplicateSQL = SubConvertPara(strDuplicateSQL)
        If strDuplicateSQL.Length = 0 Then '默认的重复检查语句
        End If
        For lRow = 0 To oDataTable.Rows.Count - 1
            strValue = oDataTable.Rows(lRow)(lCol)
            If strValue.Length > 0 Then
                If SubChkDBExist(strDuplicateSQL, strValue) Then
                    m_oDataInit.Rows(lRow).Item("ErrorMsg") = "列" & lCol + 1 & "值" & strValue & "在数据库里已存在!"
                    bResult = True
                End If
            Else
                If bIgnoreEmpty Then
                Else
                    m_oDataInit.Rows(lRow)("ErrorMsg") = "列" & lCol + 1 & "值为空!"
                    bResult = True
                End If
            End If
        Next
        Return bResult
    End Function

    ''' <summary>
    ''' System value 10140, when not empty, is read as a comma-separated list of file names, each
    ''' added as a reference under the application base directory, plus "bin\" when m_bWeb is set;
    ''' in web mode "a.dll,b.dll" gives &lt;base&gt;bin\a.dll and &lt;base&gt;bin\b.dll.
    ''' </summary>
    Private Sub SubCreateScript(ByVal oScript As Fennoza.SysScript.SysScript, ByVal strScript As String)
        oScript.SourceCode = strScript
        If G_objService.DB_GetSystemValue(10140).Length > 0 Then
            Dim lPos As Integer

            Dim strBaseDirectory As String
            strBaseDirectory = AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString
            If m_bWeb Then
                strBaseDirectory = strBaseDirectory & "bin\"
            End If
            For lPos = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(10140), ",")
                oScript.AddReference(strBaseDirectory & G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(10140), lPos, ","))
            Next
        End If
    End Sub
    Private Function SubConvertPara(ByVal strPara As String) As String
        For lPos As Integer = 0 To 9
            Dim strPara1 As String = G_objService.SB_MyTrim(m_ArrPara(lPos))
            strPara = strPara.Replace("@Para" & lPos + 1 & "@", strPara1.Replace("'", "''"))
        Next
        Return strPara
    End Function
    ''' <summary>
    ''' Loads every key/match pair of the lookup table as trimmed text, then joins m_oDataInit's raw
    ''' column for field lMatchCol to the match column through a DataRelation without constraints,
    ''' so values that are missing or repeated in the lookup table do not throw. Each raw row's
    ''' first child key goes into the same row of m_oDataEnd, column lMatchCol, or "" when nothing
    ''' matches. The raw column must have the same type as the String lookup columns, as
    ''' DataRelation requires.
    ''' </summary>
    Private Sub SubMakeCvtMT(ByVal lMatchCol As Integer, ByVal strTable As String, ByVal strMainKey As String, ByVal strMatchKey As String, ByVal strAttSQL As String)
        Dim odt As DataTable = New DataTable()
        odt.Columns.Clear()
        odt.Columns.Add(strMainKey)
        odt.Columns.Add(strMatchKey)
        Dim strSQL As String = "Select " & strMainKey & "," & strMatchKey & " From " & strTable
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        Dim pRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL)
        Dim drTemp As DataRow
        While pRs.EOF = False
            drTemp = odt.NewRow
            drTemp(strMainKey) = G_objService.SB_MyTrim(pRs(strMainKey).Value)
            drTemp(strMatchKey) = G_objService.SB_MyTrim(pRs(strMatchKey).Value)
            odt.Rows.Add(drTemp)
            pRs.MoveNext()
        End While
        Dim od As New DataSet()
        ' A DataTable can belong to only one DataSet, so m_oDataInit must not already be in one;
        ' this is why the tables are removed again at the end.
        od.Tables.Add(m_oDataInit)
        od.Tables.Add(odt)
        od.Relations.Add("MyLeftJoin", m_oDataInit.Columns(CInt(G_objService.SB_MyVal(m_FieldTable.Rows(lMatchCol)("MatchColIdx")))), odt.Columns(strMatchKey), False)
        Dim drParents As DataRow
        Dim drChilds() As DataRow
        Dim lRow As Integer
        For lRow = 0 To od.Relations("MyLeftJoin").ParentTable.Rows.Count - 1
            drParents = od.Relations("MyLeftJoin").ParentTable.Rows(lRow)
            drChilds = drParents.GetChildRows(od.Relations("MyLeftJoin"))
            If drChilds.Length > 0 Then
                m_oDataEnd.Rows(lRow)(lMatchCol) = drChilds(0).Item(strMainKey)
            Else
                m_oDataEnd.Rows(lRow)(lMatchCol) = ""
            End If
        Next
        od.Relations.Clear()
        ' Removing the tables releases m_oDataInit, so the next lookup field can add it to a new
        ' DataSet without an error.
        od.Tables.Clear()
        od.Dispose()
    End Sub
End Class
