' Imports a spreadsheet stream into data tables, driven by a field template stored in the
' SysEDIObject and SysEDIObjField tables, then validates the data, maps rows onto objects, and
' saves them through a configured script. A caller first gives SetService a connected server, then
' calls MakeLoadFile, which resolves the rule index to a template ID, loads the field definitions
' into m_FieldTable, reads the raw rows into m_oDataInit and converts them into typed rows in
' m_oDataEnd. MakeCheckValid then checks both tables and writes each problem into the ErrorMsg
' column of m_oDataInit. MakeDataToObject and MakeSaveToDB hand the rows on to objects or to the
' save script. The shared tables m_FieldTable, m_oDataInit and m_oDataEnd stay aligned by index:
' field row i describes end column i, and row j of the end table comes from row j of the raw
' table.
Option Explicit On 

Imports CalvoBex
Imports System.IO

Partial Public Class ExcelImp
    Inherits SysBaseCargo

    ''' <summary>
    ''' Template header (row start, object class and name, save script), reloaded from the database
    ''' by each public entry point that needs it.
    ''' </summary>
    Private oEDIObject As New Fennoza.AWSysPrevlige.SysEDIObject

    ''' <summary>
    ''' Both the class and the template object get the server only when it reports a live
    ''' connection; on False nothing is stored, and later calls would run without a usable service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            oEDIObject.SetService(G_objService)
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Default Public Property EDIPara(ByVal lIndex As Integer) As String
        Get
            EDIPara = m_ArrPara(lIndex)
        End Get
        Set(ByVal Value As String)
            m_ArrPara(lIndex) = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored inverted in m_bWeb, which also chooses the script mode and whether script references
    ''' are looked up under the bin folder.
    ''' </summary>
    Public Property IsTest() As Boolean
        Get
            Return Not m_bWeb
        End Get
        Set(ByVal Value As Boolean)
            m_bWeb = Not Value
        End Set
    End Property

    ''' <summary>
    ''' Gives the field's position in m_FieldTable, which is also its column index in m_oDataEnd,
    ''' loading the template first if no fields are loaded yet. Match type 0 compares against
    ''' FieldName and any other value compares against ObjPropertyName, both ignoring case. It
    ''' returns -1 when nothing matches and 0, with strErrorMsg set, when the template cannot be
    ''' found or loaded.
    ''' </summary>
    Public Function MakeCvtColNameToIdx(ByVal lEDIRuleIdx As Integer, ByVal lMathcType As Integer, ByVal strField As String) As Integer
        Dim lEDIObjectID As Integer
        If m_FieldTable.Rows.Count < 1 Then
            lEDIObjectID = SubCvtRuleIdxToID(lEDIRuleIdx)
            If lEDIObjectID < 1 Then
                strErrorMsg = "未找到对应的导入EDI模板，请检查!"
                Return 0
            End If
            If Not SubLoadEDIField(lEDIObjectID) Then Return 0
        End If
        Dim l As Integer
        Dim oRow As Data.DataRow
        ' The first matching row wins, so of two fields with the same name only the one with the
        ' lower MatchColIdx is found.
        If lMathcType = 0 Then
            For l = 0 To m_FieldTable.Rows.Count - 1
                oRow = m_FieldTable.Rows(l)
                If LCase(oRow("FieldName")) = LCase(strField) Then
                    Return l
                End If
            Next
        Else
            For l = 0 To m_FieldTable.Rows.Count - 1
                oRow = m_FieldTable.Rows(l)
                If LCase(oRow("ObjPropertyName")) = LCase(strField) Then
                    Return l
                End If
            Next
        End If
        Return -1
    End Function

    ''' <summary>
    ''' File path overload: the template is reloaded on every call, so field definitions and end
    ''' columns always reflect the current database rows. Exceptions from opening the file are not
    ''' caught here.
    ''' </summary>
    Public Function MakeLoadFile(ByVal lFileType As Integer, ByVal lEDIRuleIdx As Integer, ByVal strFileName As String) As Boolean
        Dim lEDIObjectID As Integer = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lEDIObjectID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            Return False
        End If
        oEDIObject.LoadFromDB(lEDIObjectID)
        If Not SubLoadEDIField(lEDIObjectID) Then Return False
        ' The stream is only needed while the raw table is built; it is closed before conversion,
        ' which works from m_oDataInit alone.
        Using oStream As New FileStream(strFileName, FileMode.Open, FileAccess.Read)
            If Not SubMakeDataTableInit(oStream, 0, oEDIObject.RowStart) Then Return False
        End Using
        If Not SubCvtDataInit2End() Then Return False
        Return True
    End Function

    Public Function MakeLoadFile(ByVal lFileType As Integer, ByVal lEDIRuleIdx As Integer, ByVal oStream As Stream) As Boolean
        Dim lEDIObjectID As Integer = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lEDIObjectID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            Return False
        End If
        ' An empty upload is rejected before any template or table work, so m_FieldTable and
        ' m_oDataEnd keep their earlier contents in that case.
        If oStream.Length <= 0 Then
            strErrorMsg = "必须先选择文件进行上传，请检查!"
            Return False
        End If
        Try
            ' The template object is given the service again because this overload may run without
            ' the file path overload having prepared it.
            oEDIObject.SetService(G_objService)
            oEDIObject.LoadFromDB(lEDIObjectID)
            If Not SubLoadEDIField(lEDIObjectID) Then Return False
            If Not SubMakeDataTableInit(oStream, 0, oEDIObject.RowStart) Then Return False
            If Not SubCvtDataInit2End() Then Return False
            Return True
        Catch ex As Exception
            strErrorMsg = "导入Excel错误!" + ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs in two phases. The first works on raw cells: required fields that are not lookups
    ''' (DataType other than 1) must be non-empty, and DuplicateType 1 or 21 flags repeated values
    ''' within the file, counting empty values as repeats, while 2 or 22 skips empty values. Only if
    ''' that phase passes does the second run: required lookup fields must have produced a non-empty
    ''' end value, and DuplicateType 11 or 21 checks the database with empty values counted as
    ''' errors, while 12 or 22 ignores them. So 21 and 22 run both checks.
    ''' </summary>
    Public Function MakeCheckValid() As Boolean
        Dim i, j As Integer
        Dim lDataType As Integer
        Dim strFieldDefValue, strFieldName As String
        Dim dcN As Double
        Dim bIsDataOK As Boolean = True
        strErrorMsg = ""
        Try
            For i = 0 To m_FieldTable.Rows.Count - 1
                ' Raw cells are addressed by MatchColIdx, while end cells and error text use the
                ' field position i; messages therefore say column i+1, not the spreadsheet column.
                Dim lMatchColIdx As Integer = CInt(G_objService.SB_MyVal(m_FieldTable.Rows(i)("MatchColIdx")))
                If G_objService.SB_MyVal(m_FieldTable.Rows(i)("MustFlag")) > 0 And (G_objService.SB_MyVal(m_FieldTable.Rows(i)("DataType")) <> 1) Then
                    lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(i)("DataType"))
                    strFieldName = G_objService.SB_MyTrim(m_FieldTable.Rows(i)("FieldName"))
                    strFieldDefValue = G_objService.SB_MyTrim(m_FieldTable.Rows(i)("FieldDefValue"))
                    For j = 0 To m_oDataInit.Rows.Count - 1
                        ' Every failing row is marked rather than stopping at the first, so the
                        ' caller can show all problems; a later message on the same row replaces
                        ' an earlier one.
                        If G_objService.SB_MyTrim(m_oDataInit.Rows(j)(lMatchColIdx)).Length = 0 Then
                            m_oDataInit.Rows(j)("ErrorMsg") = "列" + CType(i + 1, String) + "值不能为空！"
                            bIsDataOK = False
                        End If
                    Next
                End If
                If G_objService.SB_MyVal(m_FieldTable.Rows(i)("DuplicateType")) > 0 Then
                    dcN = G_objService.SB_MyVal(m_FieldTable.Rows(i)("DuplicateType"))
                    If dcN = 1 Or dcN = 21 Then
                        If SubMakeChkDuplicateDT(m_oDataInit, lMatchColIdx, False) Then
                            bIsDataOK = False
                        End If
                    ElseIf dcN = 2 Or dcN = 22 Then
                        If SubMakeChkDuplicateDT(m_oDataInit, lMatchColIdx, True) Then
                            bIsDataOK = False
                        End If
                    End If
                End If
            Next
            ' Lookup and database checks are skipped while raw errors remain, which avoids
            ' database queries for data already known to be bad.
            If bIsDataOK = False Then
                strErrorMsg = "初始数据检查错误!"
                Return False
            End If
            For i = 0 To m_FieldTable.Rows.Count - 1
                If G_objService.SB_MyVal(m_FieldTable.Rows(i)("MustFlag")) > 0 And G_objService.SB_MyVal(m_FieldTable.Rows(i)("DataType")) = 1 Then
                    For j = 0 To m_oDataEnd.Rows.Count - 1
                        ' An empty end value for a DataType 1 field means SubCvtMT found no match
                        ' or the cell was empty, hence the "not found in database" message.
                        If G_objService.SB_MyTrim(m_oDataEnd.Rows(j)(i)).Length = 0 Then
                            m_oDataInit.Rows(j)("ErrorMsg") = "列" + CType(i + 1, String) + "值在数据库中未找到！"
                            bIsDataOK = False
                        End If
                    Next
                End If
                If G_objService.SB_MyVal(m_FieldTable.Rows(i)("DuplicateType")) > 0 Then
                    dcN = G_objService.SB_MyVal(m_FieldTable.Rows(i)("DuplicateType"))
                    If dcN = 11 Or dcN = 21 Then
                        If SubMakeChkDuplicateDB(m_oDataInit, i, False) Then
                            bIsDataOK = False
                        End If
                    ElseIf dcN = 12 Or dcN = 22 Then
                        If SubMakeChkDuplicateDB(m_oDataInit, i, True) Then
                            bIsDataOK = False
                        End If
                    End If
                End If
            Next
            If bIsDataOK = False Then strErrorMsg = "目标数据检查错误!"
            Return bIsDataOK
        Catch ex As Exception
            strErrorMsg = "检查数据有效性：" + CType(j + lRowStart, String) + " 列：" + CType(i, String) + "的时候发生错误!" + ex.Message
            G_objService.Sys_WriteDebug("EDIImport-CheckDataValid", strErrorMsg + ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps one row of the given table onto the object, loading the template only on the first call
    ''' while m_FieldTable is empty; later calls reuse the loaded fields and skip the object class
    ''' and name check.
    ''' </summary>
    Public Function MakeDataToObject(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable, ByVal oObject As Object, ByVal lRow As Integer) As Boolean
        Dim lEDIObjectID As Integer
        If m_FieldTable.Rows.Count < 1 Then
            lEDIObjectID = SubCvtRuleIdxToID(lEDIRuleIdx)
            If lEDIObjectID < 1 Then
                strErrorMsg = "未找到对应的导入EDI模板，请检查!"
                Return False
            End If
            If Not oEDIObject.LoadFromDB(lEDIObjectID) Then
                strErrorMsg = "装载SysEDIObject错误!" + oEDIObject.ErrorMessage
                Return False
            End If
            If Not SubLoadEDIField(lEDIObjectID) Then Return False
            If oEDIObject.ObjectName.Length = 0 Or oEDIObject.ObjectClass.Length = 0 Then
                strErrorMsg = "请设置EDIObject里面的对象类型和名称!"
                G_objService.Sys_WriteDebug("EDIImport-MakeObjectArray", strErrorMsg + " EDIObjectID=" + CType(oEDIObject.EDIObjectID, String))
                Return False
            End If
        End If
        Return SubSaveRowToObject(oObject, oData, lRow)
    End Function

    ''' <summary>
    ''' Sorting happens through the default view, and the sorted copy is imported back, so the
    ''' caller's own table instance ends up physically reordered; the view's Sort setting also stays
    ''' in place afterwards. Always returns True.
    ''' </summary>
    Public Function MakeDataSort(ByVal oData As DataTable, ByVal lSortCol As Integer, ByVal bASC As Boolean) As Boolean
        If bASC Then
            oData.DefaultView.Sort = oData.Columns(lSortCol).ColumnName & " ASC"
        Else
            oData.DefaultView.Sort = oData.Columns(lSortCol).ColumnName & " DESC"
        End If
        ' ToTable is taken before Rows.Clear, since clearing first would leave the view with
        ' nothing to copy.
        Dim oSorted As DataTable = oData.DefaultView.ToTable
        oData.Rows.Clear()
        For Each oSortRow As DataRow In oSorted.Rows
            oData.ImportRow(oSortRow)
        Next
        Return True
    End Function

    ''' <summary>
    ''' All saving is delegated to the template's AllOverScript, which receives the rule index, the
    ''' data table and the parameter array; without a script nothing is saved and False is returned.
    ''' </summary>
    Public Function MakeSaveToDB(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable) As Boolean
        Dim lEDIObjectID As Integer = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lEDIObjectID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            Return False
        End If
        oEDIObject.LoadFromDB(lEDIObjectID)
        If oEDIObject.AllOverScript.Length > 0 Then
            Return SubExecScriptSave(oEDIObject.AllOverScript, lEDIRuleIdx, oData)
        Else
            strErrorMsg = "保存Script为空!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Values are read from the row by each field's FieldName and written to the property named in
    ''' ObjPropertyName; fields with no property name are skipped. With OverWriteFlag 0 every value
    ''' is written. Otherwise a DataType 3 value is written only when non-zero and any other type
    ''' only when its trimmed text is non-empty, so the object keeps its existing value. Example:
    ''' OverWriteFlag 1, DataType 3, cell 0 leaves the property unchanged.
    ''' </summary>
    Private Function SubSaveRowToObject(ByVal oObject As Object, ByVal oData As DataTable, ByVal lRow As Integer) As Boolean
        Dim lCol, lDataType, lOverWrite As Integer
        Dim strPName As String = ""
        Dim oValue As Object
        Dim decN As Decimal
        Dim strT As String
        Try
            For lCol = 0 To m_FieldTable.Rows.Count - 1
                lOverWrite = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("OverWriteFlag"))
                lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
                strPName = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("ObjPropertyName"))
                oValue = oData.Rows(lRow).Item(m_FieldTable.Rows(lCol)("FieldName"))
                If strPName.Length > 0 Then '对象属性
                    If lOverWrite = 0 Then
                        SubSetObjProperty(oObject, strPName, oValue)
                    Else
                        If lDataType = 3 Then
                            decN = G_objService.SB_MyVal(oValue)
                            If decN <> 0 Then
                                SubSetObjProperty(oObject, strPName, decN)
                            End If
                        Else
                            strT = G_objService.SB_MyTrim(oValue)
                            If strT.Length > 0 Then
                                SubSetObjProperty(oObject, strPName, strT)
                            End If
                        End If
                    End If
                End If
            Next
            Return True
        Catch ex As Exception
            strErrorMsg = "设置部件属性" + strPName + "的时候发生错误!" + ex.Message
            G_objService.Sys_WriteDebug("EDIImport-LoadToObject", strErrorMsg + " Row=" + CType(lRow, String))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the field table schema with every column as text, so callers convert with SB_MyVal
    ''' or SB_MyTrim when they read it. Only rows with ValidFlag 1 are loaded, ordered by
    ''' MatchColIdx, and that order fixes each field's index for all other methods.
    ''' </summary>
    Private Function SubLoadEDIField(ByVal lEDIObjectID As Integer) As Boolean
        Try
            m_FieldTable.Rows.Clear()
            m_FieldTable.Columns.Clear()
            m_FieldTable.Columns.Add("EDIFieldType", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("MatchColIdx", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("DataType", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("MTMatchSQL", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("FieldCvtScript", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("FieldDefValue", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("MustFlag", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("ObjPropertyName", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("FieldName", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("DuplicateType", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("DuplicateChkSQL", System.Type.GetType("System.String"))
            m_FieldTable.Columns.Add("OverWriteFlag", System.Type.GetType("System.String"))
            Dim strSQL As String = "Select * From SysEDIObjField Where ValidFlag=1 And SysEDIObjField.EDIObjectID=" + CType(lEDIObjectID, String) + " Order By MatchColIdx"
            Dim rst As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            Dim oRow As DataRow
            While Not rst.EOF
                oRow = m_FieldTable.NewRow
                oRow("EDIFieldType") = G_objService.SB_MyVal(rst.Fields("EDIFieldType").Value)
                oRow("MatchColIdx") = G_objService.SB_MyTrim(rst.Fields("MatchColIdx").Value)
                oRow("DataType") = G_objService.SB_MyVal(rst.Fields("DataType").Value)
                oRow("MTMatchSQL") = G_objService.SB_MyTrim(rst.Fields("MTMatchSQL").Value)
                oRow("FieldCvtScript") = G_objService.SB_MyTrim(rst.Fields("FieldCvtScript").Value)
                oRow("FieldDefValue") = G_objService.SB_MyTrim(rst.Fields("FieldDefValue").Value)
                oRow("MustFlag") = G_objService.SB_MyVal(rst.Fields("MustFlag").Value)
                oRow("ObjPropertyName") = G_objService.SB_MyTrim(rst.Fields("ObjPropertyName").Value)
                oRow("FieldName") = G_objService.SB_MyTrim(rst.Fields("FieldName").Value)
                oRow("DuplicateType") = G_objService.SB_MyTrim(rst.Fields("DuplicateType").Value)
                oRow("DuplicateChkSQL") = G_objService.SB_MyTrim(rst.Fields("DuplicateChkSQL").Value)
                oRow("OverWriteFlag") = G_objService.SB_MyTrim(rst.Fields("OverWriteFlag").Value)
                m_FieldTable.Rows.Add(oRow)
                rst.MoveNext()
            End While
            ' The end table is rebuilt to match: column i is named after field i and typed by
            ' DataType, with 0 and 5 as Int32, 3 as Decimal, 4 as DateTime and 1, 2 and any other
            ' code as String.
            m_oDataEnd.Rows.Clear()
            m_oDataEnd.Columns.Clear()
            Dim i As Integer
            Dim strFieldName As String
            Dim dcN As Double
            For i = 0 To m_FieldTable.Rows.Count - 1
                strFieldName = G_objService.SB_MyTrim(m_FieldTable.Rows(i)("FieldName"))
                dcN = G_objService.SB_MyVal(m_FieldTable.Rows(i)("DataType"))
                If dcN = 0 Then
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.Int32"))
                ElseIf dcN = 1 Then
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.String"))
                ElseIf dcN = 2 Then
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.String"))
                ElseIf dcN = 3 Then
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.Decimal"))
                ElseIf dcN = 4 Then
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.DateTime"))
                ElseIf dcN = 5 Then
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.Int32"))
                Else
                    m_oDataEnd.Columns.Add(strFieldName, System.Type.GetType("System.String"))
                End If
            Next
            Return True
        Catch ex As Exception
            strErrorMsg = "EDI 根据数据建立目标DataTable错误：" & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Works in two passes. The first builds one end row per raw row from every field without a
    ''' FieldCvtScript. The second runs each field's script once per row, only after all end rows
    ''' exist, so a script can read or write any row or column of both tables. A failing script does
    ''' not stop the rest; the method returns False and strErrorMsg holds the last script error.
    ''' </summary>
    Private Function SubCvtDataInit2End() As Boolean
        Dim bIsOK As Boolean = True
        Dim lRow, lCol, lDataType, lMatchIdx As Integer
        Dim oValue As Object
        Dim orw As DataRow
        Dim strCvtScript, strF As String
        For lRow = 0 To m_oDataInit.Rows.Count - 1
            orw = m_oDataEnd.NewRow
            For lCol = 0 To m_FieldTable.Rows.Count - 1
                lDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
                strCvtScript = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
                If strCvtScript.Length = 0 Then
                    ' For non-lookup types a Nothing result leaves the cell DBNull, whereas lookup
                    ' fields (DataType 1) always get at least an empty string, which the required
                    ' check in MakeCheckValid relies on.
                    If lDataType <> 1 Then
                        oValue = SubCvtFieldValue(lRow, lCol, orw)
                        If Not (oValue Is Nothing) Then orw(lCol) = oValue
                    Else
                        oValue = SubCvtFieldValue(lRow, lCol, orw)
                        If Not (oValue Is Nothing) Then
                            orw(lCol) = oValue
                        Else
                            orw(lCol) = ""
                        End If
                    End If
                End If
            Next
            m_oDataEnd.Rows.Add(orw)
        Next
        For lCol = 0 To m_FieldTable.Rows.Count - 1
            strF = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
            lMatchIdx = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MatchColIdx"))
            If strF.Length > 0 Then
                G_objService.Sys_WriteDebug("RowScript", "Col=" + CType(lCol, String) + "--" + strF)
                For lRow = 0 To m_oDataInit.Rows.Count - 1
                    If Not SubExecScriptRow(strF, lRow, lCol, lMatchIdx) Then bIsOK = False
                Next
            End If
        Next
        Return bIsOK
    End Function

    ''' <summary>
    ''' Works out the field's default first from FieldDefValue, or, when that is empty, 0 for types
    ''' 0 and 3, -1 for type 5, 1900-01-01 for type 4 and an empty string otherwise. If MatchColIdx
    ''' is outside the raw columns only the default is returned, which lets a field be fed purely by
    ''' its default. Example: DataType 5, no default, MatchColIdx 12 with 10 raw columns gives -1.
    ''' Otherwise the cell value replaces the default outright, even when the cell is empty.
    ''' </summary>
    Private Function SubCvtFieldValue(ByVal lRow As Integer, ByVal lCol As Integer, ByVal oRow As DataRow) As Object
        Dim lDataType As Integer = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
        Dim oValue As Object
        Dim strMTSQL As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("MTMatchSQL"))
        ' Parameter placeholders are filled before the lookup, and SubCvtMT then upper-cases the
        ' whole statement, including any substituted parameter text.
        strMTSQL = SubConvertPara(strMTSQL)
        Dim strFieldCvtSR As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
        Dim lMatchColIdx As Integer = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MatchColIdx"))
        Dim strDefValue As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldDefValue"))
        Dim strFieldName As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldName"))
        Select Case lDataType
            Case 0
                If strDefValue.Length > 0 Then
                    oValue = G_objService.SB_MyVal(strDefValue)
                Else
                    oValue = 0
                End If
            Case 1
                If strDefValue.Length > 0 Then
                    oValue = G_objService.SB_MyTrim(strDefValue)
                Else
                    oValue = ""
                End If
            Case 2
                If strDefValue.Length > 0 Then
                    oValue = G_objService.SB_MyTrim(strDefValue)
                Else
                    oValue = ""
                End If
            Case 3
                If strDefValue.Length > 0 Then
                    oValue = G_objService.SB_MyVal(strDefValue)
                Else
                    oValue = 0
                End If
            Case 4
                If strDefValue.Length > 0 Then
                    oValue = G_objService.DB_MyDate(strDefValue)
                Else
                    oValue = CDate("1900-01-01")
                End If
            Case 5
                If strDefValue.Length > 0 Then
                    oValue = G_objService.SB_MyVal(strDefValue)
                Else
                    oValue = -1
                End If
            Case Else
                If strDefValue.Length > 0 Then
                    oValue = G_objService.SB_MyTrim(strDefValue)
                Else
                    oValue = ""
                End If
        End Select
        If lMatchColIdx >= m_oDataInit.Columns.Count Or lMatchColIdx < 0 Then
            G_objService.Sys_WriteDebug("EDI Field", "MatchColIdx匹配错误！MatchColIdx=" + CType(lMatchColIdx, String))
            Return oValue
        End If
        Select Case lDataType
            Case 0
                oValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow).Item(lMatchColIdx))
            Case 1
                oValue = SubCvtMT(strMTSQL, G_objService.SB_MyTrim(m_oDataInit.Rows(lRow).Item(lMatchColIdx)))
            Case 2
                oValue = G_objService.SB_MyTrim(m_oDataInit.Rows(lRow).Item(lMatchColIdx))
            Case 3
                oValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow).Item(lMatchColIdx))
            ' A cell that cannot be read as a date falls back to the same 1900-01-01 value used
            ' when no default is set.
            Case 4
                Try
                    oValue = G_objService.DB_MyDate(m_oDataInit.Rows(lRow).Item(lMatchColIdx))
                Catch ex As Exception
                    oValue = CDate("1900-01-01")
                End Try
            Case 5
                oValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow).Item(lMatchColIdx))
            Case Else
                oValue = G_objService.SB_MyTrim(m_oDataInit.Rows(lRow).Item(lMatchColIdx))
        End Select
        Return oValue
    End Function

    Private Function SubCvtMT(ByVal strMTSQL As String, ByVal strValue As String) As String
        Try
            If strMTSQL.Length > 0 And strValue.Length > 0 Then
                ' Upper-casing comes before the replacement, so the placeholder must be written
                ' @CELL@ in any case while the cell value keeps its own case; single quotes are
                ' doubled so the value stays inside a quoted literal.
                strMTSQL = strMTSQL.ToUpper
                strMTSQL = strMTSQL.Replace("@CELL@", strValue.Replace("'", "''"))
                Dim rst As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strMTSQL, False)
                If Not rst.EOF Then
                    Return G_objService.SB_MyTrim(rst.Fields(0).Value)
                End If
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("EDIImport", "数据维护SQL语句错误! " & strMTSQL & "  " & ex.Message)
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Returns True when the duplicate statement finds any row for the value. It also returns True
    ''' when the value or the statement is empty or the query fails, so those cases are reported as
    ''' existing duplicates by SubMakeChkDuplicateDB.
    ''' </summary>
    Private Function SubChkDBExist(ByVal strDuplicateSQL As String, ByVal strValue As String) As Boolean
        Try
            If strDuplicateSQL.Length > 0 And strValue.Length > 0 Then
                strDuplicateSQL = strDuplicateSQL.ToUpper
                strDuplicateSQL = strDuplicateSQL.Replace("@CELL@", strValue.Replace("'", "''"))
                Dim rst As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strDuplicateSQL, False)
                If rst.EOF Then
                    Return False
                Else
                    Return True
                End If
            ElseIf strDuplicateSQL.Length = 0 Then
                G_objService.Sys_WriteDebug("EDIImport", "DuplicateSQL为空! ")
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("EDIImport", "检查字段重复错误! " & strDuplicateSQL & "  " & ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Uses the first SysEDIObject row for the rule index and returns -1 when none exists, which
    ''' every caller treats as a missing template.
    ''' </summary>
    Private Function SubCvtRuleIdxToID(ByVal lRuleIdx As Integer) As Integer
        Dim rst As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select EDIObjectID From SysEDIObject Where EDIRuleIdx=" + CType(lRuleIdx, String), False)
        If Not rst.EOF Then
            Return G_objService.SB_MyVal(rst.Fields("EDIObjectID").Value)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' A name without a dot sets that property directly; a name such as "A.B" reads property A and
    ''' sets B on the returned object. Any exception is swallowed, so a wrong name or type leaves
    ''' the property unchanged without reporting it.
    ''' </summary>
    Private Sub SubSetObjProperty(ByVal oObject As Object, ByVal strPropertyName As String, ByVal oValue As Object)
        Dim oTag As Object
        Dim strName, strSubName As String
        Try
            If InStr(strPropertyName, ".", CompareMethod.Binary) <= 0 Then
                CallByName(oObject, strPropertyName, CallType.Set, oValue)
            Else
                strName = G_objService.SB_SeperateGetItem(strPropertyName, 1, ".")
                strSubName = G_objService.SB_SeperateGetItem(strPropertyName, 2, ".")
                oTag = CallByName(oObject, strName, CallType.Get)
                CallByName(oTag, strSubName, CallType.Set, oValue)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The script receives the rule index, the data and the parameter array, and reports back
    ''' through the SysBaseAjax handle; success depends on the script setting IsOK, and its
    ''' ErrorMessage becomes strErrorMsg otherwise.
    ''' </summary>
    Private Function SubExecScriptSave(ByVal strScript As String, ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable) As Boolean
        Dim arrPara(2) As Object
        arrPara(0) = lEDIRuleIdx
        arrPara(1) = oData
        arrPara(2) = m_ArrPara
        Dim oResult As New Fennoza.SysScript.SysBaseAjax
        Dim objHan(0) As Object
        objHan(0) = oResult
        Dim oScript As New Fennoza.SysScript.SysScript(m_bWeb)
        SubCreateScript(oScript, strScript)

        Try
            oScript.Running(G_objService, arrPara, objHan)
            If oResult.IsOK Then
                Return True
            Else
                strErrorMsg = oResult.ErrorMessage
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = "SubExecScriptSave Error! --" + ex.Message
            G_objService.Sys_WriteDebug("EDI ExecScriptSave", strErrorMsg)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Per-cell script call: the script gets the row, field position, raw column index, both data
    ''' tables, the field table and the parameter array, so it can write the converted value into
    ''' m_oDataEnd itself.
    ''' </summary>
    Private Function SubExecScriptRow(ByVal strScript As String, _
            ByVal lRow As Integer, ByVal lCol As Integer, ByVal lMatchColIdx As Integer) As Boolean
        Dim arrPara(6) As Object
        arrPara(0) = lRow
        arrPara(1) = lCol
        arrPara(2) = lMatchColIdx
        arrPara(3) = m_oDataInit
        arrPara(4) = m_oDataEnd
        arrPara(5) = m_FieldTable
        arrPara(6) = m_ArrPara
        Dim oResult As New Fennoza.SysScript.SysBaseAjax
        Dim objHan(0) As Object
        objHan(0) = oResult
        Dim oScript As New Fennoza.SysScript.SysScript(m_bWeb)
        SubCreateScript(oScript, strScript)

        Try
            oScript.Running(G_objService, arrPara, objHan)
            If oResult.IsOK Then
                Return True
            Else
                strErrorMsg = oResult.ErrorMessage
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = "SubExecScriptRow Error! --" + ex.Message
            G_objService.Sys_WriteDebug("EDI SubExecScriptRow", strErrorMsg)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds repeats within one column by copying the table, tagging each row with its original
    ''' index, sorting on the column and comparing neighbours. Example: values A, B, A sort to A(0),
    ''' A(2), B(1), so raw rows 0 and 2 get the message. Tables with fewer than two rows cannot
    ''' contain repeats and return False at once.
    ''' </summary>
    Private Function SubMakeChkDuplicateDT(ByVal oDataTable As DataTable, ByVal lCol As Integer, ByVal bIgnoreEmpty As Boolean) As Boolean
        If oDataTable.Rows.Count < 2 Then Return False
        Dim bHaveDup As Boolean = False
        Dim i As Integer
        Dim tmpDT As DataTable = oDataTable.Copy
        ' Grid_Idx is needed because sorting reorders the copy; the error must go back onto the
        ' matching row of m_oDataInit.
        tmpDT.Columns.Add("Grid_Idx")
        For i = 0 To tmpDT.Rows.Count - 1
            tmpDT.Rows(i)("Grid_Idx") = i
        Next
        tmpDT.DefaultView.Sort = tmpDT.Columns(lCol).ColumnName
        tmpDT = tmpDT.DefaultView.ToTable
        Dim strV, strVN As String
        For i = 0 To tmpDT.Rows.Count - 2
            strV = tmpDT.Rows(i)(lCol)
            strVN = tmpDT.Rows(i + 1)(lCol)
            If strV = strVN Then
                ' Empty pairs are skipped only when bIgnoreEmpty is set; otherwise two blank cells
                ' count as a duplicate.
                If (strV.Length = 0) And bIgnoreEmpty Then
                Else
                    m_oDataInit.Rows(G_objService.SB_MyVal(tmpDT.Rows(i)("Grid_Idx")))("ErrorMsg") = "列" + CType(lCol + 1, String) + "值" + strV + "数据重复!"
                    m_oDataInit.Rows(G_objService.SB_MyVal(tmpDT.Rows(i + 1)("Grid_Idx")))("ErrorMsg") = "列" + CType(lCol + 1, String) + "值" + strV + "数据重复!"
                    bHaveDup = True
                End If
            End If
        Next
        Return bHaveDup
    End Function

    ''' <summary>
    ''' Checks each row's value in column lCol against the database using the field's
    ''' DuplicateChkSQL with parameters filled in. Non-empty values that SubChkDBExist reports as
    ''' present are flagged; empty values are flagged only when bIgnoreEmpty is False. Error text
    ''' goes to the same row index of m_oDataInit.
    ''' </summary>
    Private Function SubMakeChkDuplicateDB(ByVal oDataTable As DataTable, ByVal lCol As Integer, ByVal bIgnoreEmpty As Boolean) As Boolean
        Dim bHaveDup As Boolean = False
        Dim i As Integer
        Dim strV As String
        Dim strFieldName As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldName"))
        Dim strDuplicateSQL As String = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("DuplicateChkSQL"))
        strDuplicateSQL = SubConvertPara(strDuplicateSQL)
        For i = 0 To oDataTable.Rows.Count - 1
            strV = oDataTable.Rows(i)(lCol)
            If strV.Length > 0 Then
                If SubChkDBExist(strDuplicateSQL, strV) Then
                    m_oDataInit.Rows(i)("ErrorMsg") = "列" + CType(lCol + 1, String) + "值" + strV + "在数据库里已存在!"
                    bHaveDup = True
                End If
            ElseIf Not bIgnoreEmpty Then
                m_oDataInit.Rows(i)("ErrorMsg") = "列" + CType(lCol + 1, String) + "值为空!"
                bHaveDup = True
            End If
        Next
        Return bHaveDup
    End Function

    ''' <summary>
    ''' System value 10140 holds a comma-separated list of file names added as script references;
    ''' they are resolved against the application base folder, with bin\ appended in web mode.
    ''' </summary>
    Private Sub SubCreateScript(ByVal oScript As Fennoza.SysScript.SysScript, ByVal strScript As String)
        oScript.SourceCode = strScript
        If G_objService.DB_GetSystemValue(10140).Length > 0 Then
            Dim strPath As String = AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString
            If m_bWeb = True Then
                strPath = strPath + "bin\"
            End If
            Dim j As Integer
            For j = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(10140), ",")
                oScript.AddReference(strPath + G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(10140), j, ","))
            Next
        End If
    End Sub

    Private Function SubConvertPara(ByVal strPara As String) As String
        Dim i As Integer
        For i = 0 To 9
            Dim s As String = G_objService.SB_MyTrim(m_ArrPara(i))
            strPara = strPara.Replace("@Para" + CType((i + 1), String) + "@", s.Replace("'", "''"))
        Next
        Return strPara
    End Function

End Class
