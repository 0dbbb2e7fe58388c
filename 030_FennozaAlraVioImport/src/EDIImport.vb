' Imports rows from an uploaded spreadsheet into business objects, driven by a template stored in
' the SysEDIObject and SysEDIObjField tables. LoadEDIFile resolves a rule index to a template ID
' and loads its processing settings and field definitions into m_FieldTable. It then reads the
' stream into m_oDataInit and turns each raw row into a typed row of m_oDataEnd, using defaults, a
' lookup SQL or a per-field script. CheckDataValid checks the required fields of m_oDataEnd.
' SaveToDB pushes each row of a given table into a business object loaded by reflection, with
' script hooks before and after each save. SetService must succeed first, since every step goes
' through G_objService.
Option Strict Off
Option Explicit On

Imports System.IO
Imports ADODB
Imports Fennoza.SysScript

Partial Public Class EDIImport
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Holds the last failure text, or the row-by-row report built by CheckDataValid and SaveToDB;
    ''' read through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Names and comments here are not enforced; only the members read below (m_oDataInit,
    ''' m_oDataEnd, m_FieldTable) take part in the shown flow.
    ''' </summary>
    Public m_oDataHeader As New DataTable()     '输入Excel文件
    Public m_oDataInit As New DataTable()       '输入DataTable
    ''' <summary>
    ''' Columns are rebuilt by SubLoadEDIField in the same order as the rows of m_FieldTable, so
    ''' column position lCol always matches field row lCol.
    ''' </summary>
    Public m_oDataEnd As New DataTable()        '处理后的DataTable
    ''' <summary>
    ''' One row per active field definition, with every column stored as a string; numeric settings
    ''' are parsed again with SB_MyVal wherever they are read.
    ''' </summary>
    Public m_FieldTable As New DataTable()      'Excel栏位信息

    ''' <summary>
    ''' Added to the row numbers in CheckDataValid messages so they can point at spreadsheet rows
    ''' rather than table indexes; it stays 0 unless something else sets it.
    ''' </summary>
    Private lRowStart As Integer = 0
    Private lSheetIdx As Integer = 0

    ' 规则需要的变量
    Private m_ArrPara(9) As String
    ''' <summary>
    ''' Template settings (start row, object name and class, hook scripts) loaded by LoadFromDB and
    ''' read throughout the import and save steps.
    ''' </summary>
    Private oEDIObject As New AWSysPrevlige.SysEDIObject

    '================================================================================
    '函 数 名：SetService
    '功能描述：设置DataService
    '参    数：objSvc数据库服务对象
    '返 回 值：Boolean
    '================================================================================
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is accepted; on False, G_objService and oEDIObject keep
        ' whatever they had before.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc

            ' The template object runs its own queries, so it gets the same service as this class.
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

    ''' <summary>
    ''' Default property, so callers can write obj(3) = "x" to fill m_ArrPara(3) before loading or
    ''' saving.
    ''' </summary>
    Default Public Property EDIPara(ByVal lIndex As Integer) As String
        Get
            EDIPara = m_ArrPara(lIndex)
        End Get
        Set(ByVal Value As String)
            m_ArrPara(lIndex) = Value
        End Set
    End Property

    '================================================================================
    'Description: Load EDI File from File when not using Imprise
    'Parameters : lFileType - 1 = EXCEL 2000
    '             lEDIRuleIdx - EDI 规则文件内码
    '             strFileName - 文件名称
    'Return Value: True or False
    '================================================================================
    Public Function LoadEDIFile(ByVal lFileType As Integer, ByVal lEDIRuleIdx As Integer, ByVal strFileName As String) As Boolean
        Dim lEDIObjectID As Integer

        ' An ID below 1 counts as not found, which covers the -1 returned by SubCvtRuleIdxToID and
        ' also an ID of 0.
        lEDIObjectID = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lEDIObjectID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            LoadEDIFile = False
            Exit Function
        End If

        ' Must run before SubMakeDataTable, because the template's RowStart value is read from
        ' oEDIObject on the next call.
        oEDIObject.LoadFromDB(lEDIObjectID)     '装载EDI处理策略
        ' Clears and rebuilds m_FieldTable and an empty m_oDataEnd; without this, conversion would
        ' use the previous template's columns.
        If SubLoadEDIField(lEDIObjectID) = False Then
            LoadEDIFile = False
            Exit Function
        End If

        ' This overload has no Try block, so an open failure or a conversion exception reaches the
        ' caller instead of being put into ErrorMessage.
        Using Stream As New FileStream(strFileName, FileMode.Open, FileAccess.Read)
            ' Sheet index 0 is always used; the start row comes from the template.
            If SubMakeDataTable(Stream, 0, oEDIObject.RowStart) = False Then
                LoadEDIFile = False
                Exit Function
            End If
        End Using

        '处理m_oDataInit到m_oDataEnd
        If SubCvtDataInit2End() = False Then
            LoadEDIFile = False
            Exit Function
        End If

        LoadEDIFile = True
    End Function

    ''' <summary>
    ''' Stream overload for uploads: same steps as the file version, but it refreshes the template's
    ''' service and turns exceptions into ErrorMessage.
    ''' </summary>
    Public Function LoadEDIFile(ByVal lFileType As Integer, ByVal lEDIRuleIdx As Integer, ByVal oStream As Stream) As Boolean
        Dim lEDIObjectID As Integer

        lEDIObjectID = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lEDIObjectID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            LoadEDIFile = False
            Exit Function
        End If

        ' An empty upload is rejected before any template data is loaded.
        If oStream.Length <= 0 Then
            strErrorMsg = "必须先选择文件进行上传，请检查!"
            LoadEDIFile = False
            Exit Function
        End If

        '读入Excel，建立m_oDataInit DataTable
        Try
            ' Called again here so the template object uses the current G_objService even if it
            ' changed after SetService.
            oEDIObject.SetService(G_objService)
            oEDIObject.LoadFromDB(lEDIObjectID)     '装载EDI处理策略
            If SubLoadEDIField(lEDIObjectID) = False Then
                LoadEDIFile = False
                Exit Function
            End If

            If SubMakeDataTable(oStream, 0, oEDIObject.RowStart) = False Then
                LoadEDIFile = False
                Exit Function
            End If
            '处理m_oDataInit到m_oDataEnd
            If SubCvtDataInit2End() = False Then
                LoadEDIFile = False
                Exit Function
            End If
            LoadEDIFile = True
        Catch objError As Exception
            strErrorMsg = "导入Excel错误!" & objError.Message
            LoadEDIFile = False
        End Try
    End Function

    '================================================================================
    'Description: 对转换后的数据进行检查
    'Return Value:
    '  True 检查完没有任何错误
    '  False 数据有错误
    '================================================================================
    Public Function CheckDataValid() As Boolean
        ' Every required field is checked on every row, and the problems found are joined into
        ' strErrorMsg instead of stopping at the first one.
        Dim lRowIdx As Integer
        Dim lIdx As Integer
        Dim iMustFlag As Integer
        Dim iDataType As Integer
        Dim strFieldName As String
        Dim strFieldDefValue As String
        Dim bFlag As Boolean
        Dim lValue As Integer
        Dim strValue As String
        Dim dMNValue As Decimal
        Dim dtmValue As DateTime
        Dim iTmp As Integer, sTmp As String

        ' Starts as valid; it turns False only if at least one message was added or an exception
        ' occurred.
        CheckDataValid = True
        strErrorMsg = ""

        Try
            ' Walks the field definitions; the lIdx-th definition is also the lIdx-th column of
            ' m_oDataEnd.
            For lIdx = 0 To m_FieldTable.Rows.Count - 1     '依次循环各列
                iMustFlag = G_objService.SB_MyVal(m_FieldTable.Rows(lIdx)("MustFlag"))   '必输否
                iDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lIdx)("DataType"))   '数据类型的定义
                strFieldName = G_objService.SB_MyTrim(m_FieldTable.Rows(lIdx)("FieldName"))       '栏位名称

                ' Here FieldDefValue is read as the name of another column of m_oDataEnd to
                ' compare against, while SubCvtFieldValue reads the same setting as a literal
                ' default value.
                strFieldDefValue = G_objService.SB_MyTrim(m_FieldTable.Rows(lIdx)("FieldDefValue")) '如果不为空，则查字段值必须为该值

                ' Fields whose MustFlag is 0 or less are never checked.
                If iMustFlag > 0 Then             '是否必输栏位
                    For lRowIdx = 0 To m_oDataEnd.Rows.Count - 1    '依次查看各行该栏位
                        bFlag = False
                        Select Case iDataType  'EDI Field Data Type 0 Integer 1 String 2 String(UpCase) 3 Currency 4 DateTime 5 KeyNo
                            ' With a comparison column, a row is flagged when both values are
                            ' equal; without one, only negative values are flagged, so the default
                            ' 0 passes.
                            Case 0      '整数
                                lValue = G_objService.SB_MyVal(m_oDataEnd.Rows(lRowIdx)(strFieldName))
                                If strFieldDefValue.Length > 0 Then
                                    If lValue = G_objService.SB_MyVal(m_oDataEnd.Rows(lRowIdx)(strFieldDefValue)) Then
                                        bFlag = True
                                    End If
                                Else  ' lDefValue = ""
                                    If lValue < 0 Then
                                        bFlag = True
                                    End If
                                End If

                            ' Empty after trimming is an error; DataType 2 (upper-case string) has
                            ' no case of its own and falls into Case Else, which applies the same
                            ' test.
                            Case 1        '字符串型
                                strValue = G_objService.SB_MyTrim(m_oDataEnd.Rows(lRowIdx)(strFieldName))
                                If (strValue.Length = 0) Then
                                    bFlag = True
                                End If

                            ' Flagged only when a comparison column is set and this value is less
                            ' than or equal to it, e.g. 5 against 5 fails and 6 against 5 passes;
                            ' without a comparison column, no number fails.
                            Case 3      '数值型
                                dMNValue = G_objService.SB_MyVal(m_oDataEnd.Rows(lRowIdx)(strFieldName))
                                If strFieldDefValue.Length > 0 Then
                                    If dMNValue <= G_objService.SB_MyVal(m_oDataEnd.Rows(lRowIdx)(strFieldDefValue)) Then
                                        bFlag = True
                                    End If
                                End If

                            ' Same rule as numbers: the date must be strictly later than the named
                            ' column's date, and with no comparison column any date passes.
                            Case 4      '日期型
                                dtmValue = G_objService.DB_MyDate(m_oDataEnd.Rows(lRowIdx)(strFieldName))
                                If strFieldDefValue.Length > 0 Then
                                    If dtmValue <= G_objService.DB_MyDate(m_oDataEnd.Rows(lRowIdx)(strFieldDefValue)) Then
                                        bFlag = True
                                    End If
                                End If

                            ' KeyNo defaults to -1 in SubCvtFieldValue, so a KeyNo that was never
                            ' filled from the sheet or a script is caught here.
                            Case 5      'KeyNo 数值型 不能为负数
                                iTmp = G_objService.SB_MyVal(m_oDataEnd.Rows(lRowIdx)(strFieldName))
                                If iTmp < 0 Then
                                    bFlag = True
                                End If

                            Case Else
                                sTmp = G_objService.SB_MyTrim(m_oDataEnd.Rows(lRowIdx)(strFieldName))
                                If sTmp.Length = 0 Then
                                    bFlag = True
                                End If
                        End Select

                        If bFlag Then           'Error
                            ' Row and column are reported 1-based; e.g. lRowIdx 2, lIdx 0 and
                            ' lRowStart 0 give row 3, column 1.
                            strErrorMsg = strErrorMsg & "请检查第" & lRowIdx + 1 + lRowStart & "行 第" & lIdx + 1 & "列的数据！<BR>"
                        End If
                    Next
                End If
            Next

            If strErrorMsg.Length > 0 Then
                CheckDataValid = False
            End If
        Catch objError As Exception
            ' On an exception, the report gathered so far is replaced by this single message built
            ' from the loop indexes at the time of failure.
            strErrorMsg = "检查数据有效性：" & CStr(lRowIdx + lRowStart) & " 列：" & CStr(lIdx) & "的时候发生错误!" & objError.Message
            G_objService.Sys_WriteDebug("EDIImport-CheckDataValid", strErrorMsg & objError.Message)
            CheckDataValid = False
            Exit Function
        End Try
    End Function

    '================================================================================
    'Description: 将oData保存到数据库
    'Parameters: lEDIRuleIdx - 
    '================================================================================
    Public Function SaveToDB(ByVal lEDIRuleIdx As Integer, ByVal oData As DataTable) As Boolean
        ' Late-bound business object; its members are reached by name with CallByName, so it must
        ' expose ClearData, SaveToDB, ErrorMessage and SetService.
        Dim oBizTemp As Object
        Dim lEDIObjectID As Integer
        Dim i As Integer, lRecCnt As Integer
        Dim bOK As Boolean, strTmp As String
        Dim bFlg As Boolean, strPrevErr As String

        lEDIObjectID = SubCvtRuleIdxToID(lEDIRuleIdx)
        If lEDIObjectID < 1 Then
            strErrorMsg = "未找到对应的导入EDI模板，请检查!"
            SaveToDB = False
            Exit Function
        End If

        ' Unlike LoadEDIFile, a failed template load stops here with the template's own message.
        If oEDIObject.LoadFromDB(lEDIObjectID) = False Then  '装载EDI处理策略
            strErrorMsg = "装载SysEDIObject错误!" & oEDIObject.ErrorMessage
            SaveToDB = False
            Exit Function
        End If
        ' Rebuilds m_FieldTable so SubSaveRowToObject maps properties using this template; it also
        ' clears m_oDataEnd, and its result is not checked.
        SubLoadEDIField(lEDIObjectID)
        ' Both the assembly file name and the class name are needed to create the business object.
        If oEDIObject.ObjectName.Length = 0 Or oEDIObject.ObjectClass.Length = 0 Then
            strErrorMsg = "请设置EDIObject里面的对象类型和名称!"
            G_objService.Sys_WriteDebug("EDIImport-SaveToDB", strErrorMsg & " EDIObjectID=" & oEDIObject.EDIObjectID)
            SaveToDB = False
            Exit Function
        End If

        strErrorMsg = ""
        Try
            ' The return value is ignored; success is judged only by whether oBizTemp was
            ' assigned.
            SubCreateObject(oBizTemp, oEDIObject.ObjectName, oEDIObject.ObjectClass)
            If oBizTemp Is Nothing Then
                strErrorMsg = "创建业务对象oEDIObject.ObjectClass错误!"
                SaveToDB = False
                Exit Function
            End If

            lRecCnt = 0
            For i = 0 To oData.Rows.Count - 1
                ' The same object instance is reused for every row, so it is cleared first to keep
                ' values from the previous row out.
                CallByName(oBizTemp, "ClearData", CallType.Method)

                bFlg = True
                strTmp = ""
                ' The CreateObj hook can reject the row; strTmp then holds the script's reason.
                If oEDIObject.CreateObjScript.Length > 0 Then
                    bFlg = SubExecScriptCreateObj(i, oBizTemp, oEDIObject.CreateObjScript, oData, strTmp)
                End If

                ' SubSaveRowToObject writes to strErrorMsg on failure, so the report built so far
                ' is saved and put back, and the property error is moved into strTmp instead.
                strPrevErr = strErrorMsg
                ' And does not short-circuit, so properties are set even when the CreateObj hook
                ' already rejected the row; only then is the script's reason kept over the
                ' property error.
                If SubSaveRowToObject(oBizTemp, oData, i) = False And bFlg Then
                    bFlg = False
                    strTmp = strErrorMsg
                End If
                strErrorMsg = strPrevErr
                ' The SaveBef hook runs only for rows still accepted and can veto the save.
                If bFlg AndAlso oEDIObject.SaveBefScript.Length > 0 Then
                    bFlg = SubExecScriptSaveBef(i, oBizTemp, oEDIObject.SaveBefScript, oData, strTmp)
                End If

                If bFlg Then
                    ' SaveToDB on the object returns a Boolean that decides whether the row counts
                    ' as imported.
                    bOK = CallByName(oBizTemp, "SaveToDB", CallType.Method)
                    ' The SaveAft hook runs after every save attempt, whether it succeeded or not.
                    If oEDIObject.SaveAftScript.Length > 0 Then
                        SubExecScriptSaveAft(i, oBizTemp, oEDIObject.SaveAftScript, oData)
                    End If
                    If Not bOK Then
                        strErrorMsg = strErrorMsg & "第" & i + 1 & "条数据保存错误!" & CallByName(oBizTemp, "ErrorMessage", CallType.Get) & "<BR>"
                    Else
                        lRecCnt = lRecCnt + 1
                    End If
                Else
                    ' Rejected rows are reported 1-based with the reason gathered from the hooks
                    ' or the property mapping.
                    strErrorMsg = strErrorMsg & "第" & i + 1 & "条数据不保存! 原因：" & strTmp & "<BR>"
                End If
            Next
            ' Runs once after all rows, whatever the per-row results were.
            If oEDIObject.AllOverScript.Length > 0 Then
                SubExecScriptAllOver(oEDIObject.AllOverScript, oData)
            End If

            ' An empty report means every row saved; e.g. 10 rows with 2 rejected give "成功导入8条记录!"
            ' followed by the two row messages and a False result.
            If strErrorMsg.Length = 0 Then
                strErrorMsg = "成功导入" & lRecCnt & "条记录!"
                SaveToDB = True
            Else
                strErrorMsg = "成功导入" & lRecCnt & "条记录!" & "<BR>" & strErrorMsg
                SaveToDB = False
            End If
        Catch objError As Exception
            ' The exception is only logged; ErrorMessage keeps whatever report had been built
            ' before the failure.
            G_objService.Sys_WriteDebug("EDIImport-SaveToDB", objError.Message & " EDIObjectID=" & oEDIObject.EDIObjectID)
            SaveToDB = False
        End Try
    End Function

    '================================================================================
    'Description: 将cell值写入到Object当中
    'Parameters: oObject - Object
    '            oData - DataTable
    '            lRow - 行号
    'Return Value:
    '  True 检查完没有任何错误
    '  False 数据有错误
    '================================================================================
    Private Function SubSaveRowToObject(ByVal oObject As Object, ByVal oData As DataTable, ByVal lRow As Integer) As Boolean
        ' Copies one row of oData into the object, following m_FieldTable: each field's FieldName
        ' column goes to its ObjPropertyName.
        Dim lCol As Integer
        Dim strPropertyName As String = ""
        Dim iMustFlag As Integer
        Dim oEDITmp As Object

        Try
            For lCol = 0 To m_FieldTable.Rows.Count - 1
                iMustFlag = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MustFlag"))   '必输否
                strPropertyName = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("ObjPropertyName")) 'Object属性

                ' The value is read by column name, so oData must contain a column for every
                ' defined FieldName, even for fields that have no property.
                oEDITmp = oData.Rows(lRow).Item(m_FieldTable.Rows(lCol)("FieldName"))
                ' Fields with no property name are skipped, so they can be used only for checks or
                ' scripts.
                If strPropertyName.Length > 0 Then
                    SubSetObjProperty(oObject, strPropertyName, oEDITmp)
                End If
            Next

            SubSaveRowToObject = True
        Catch objError As Exception
            ' Names the property being set when the failure happened; SaveToDB moves this text
            ' into the row's reason.
            strErrorMsg = "设置部件属性" & strPropertyName & "的时候发生错误!" & objError.Message
            G_objService.Sys_WriteDebug("EDIImport-LoadToObject", strErrorMsg & " Row=" & lRow)
            SubSaveRowToObject = False
        End Try
    End Function

    '================================================================================
    'Description: 装载EDI Field成为m_FieldTable，并建立m_oDataEnd
    'Parameters: lEDIObjectID - EDI对象内码
    '================================================================================
    Public Function SubLoadEDIField(ByVal lEDIObjectID As Integer) As Boolean
        Dim lIdx As Integer
        Dim oTmp As Recordset, strSQL As String
        Dim oRow As DataRow
        Dim strFieldName As String

        Try
            ' Clears rows and columns so that loading a different template never mixes in old
            ' definitions.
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

            ' Only rows with ValidFlag=1 become fields; their order sets both the order of
            ' m_FieldTable and the column order of m_oDataEnd.
            strSQL = "Select * From SysEDIObjField " & _
                     "Where ValidFlag=1 And SysEDIObjField.EDIObjectID=" & lEDIObjectID & _
                     " Order By MatchColIdx"
            oTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While oTmp.EOF = False
                oRow = m_FieldTable.NewRow()
                ' Numeric settings are parsed with SB_MyVal and then stored as text, because every
                ' column of m_FieldTable is a String.
                oRow("EDIFieldType") = G_objService.SB_MyVal(oTmp.Fields("EDIFieldType").Value)
                oRow("MatchColIdx") = G_objService.SB_MyTrim(oTmp.Fields("MatchColIdx").Value)
                oRow("DataType") = G_objService.SB_MyVal(oTmp.Fields("DataType").Value)
                oRow("MTMatchSQL") = G_objService.SB_MyTrim(oTmp.Fields("MTMatchSQL").Value)
                oRow("FieldCvtScript") = G_objService.SB_MyTrim(oTmp.Fields("FieldCvtScript").Value)
                oRow("FieldDefValue") = G_objService.SB_MyTrim(oTmp.Fields("FieldDefValue").Value)
                oRow("MustFlag") = G_objService.SB_MyVal(oTmp.Fields("MustFlag").Value)
                oRow("ObjPropertyName") = G_objService.SB_MyTrim(oTmp.Fields("ObjPropertyName").Value)
                oRow("FieldName") = G_objService.SB_MyTrim(oTmp.Fields("FieldName").Value)
                m_FieldTable.Rows.Add(oRow)
                oTmp.MoveNext()
            Loop

            '根据EDI Table建立EndDataTable
            m_oDataEnd.Rows.Clear()
            m_oDataEnd.Columns.Clear()

            ' Builds one typed column per field; a repeated FieldName makes Columns.Add throw, and
            ' this function then returns False.
            For lIdx = 0 To m_FieldTable.Rows.Count - 1
                strFieldName = G_objService.SB_MyTrim(m_FieldTable.Rows(lIdx)("FieldName"))
                Select Case G_objService.SB_MyVal(m_FieldTable.Rows(lIdx)("DataType"))
                    ' The column types match the values produced in SubCvtFieldValue, e.g. KeyNo
                    ' and Integer are Int32 and Currency is Decimal.
                    Case 0      '整数
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.Int32"))
                    Case 1      '字符串
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.String"))
                    Case 2      '字符串 UpperCase
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.String"))
                    Case 3      '数值型
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.Decimal"))
                    Case 4      'DateTime
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.DateTime"))
                    Case 5      'KeyNo
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.Int32"))
                    Case Else
                        m_oDataEnd.Columns.Add(strFieldName, Type.GetType("System.String"))
                End Select
            Next

            SubLoadEDIField = True
        Catch objError As Exception
            strErrorMsg = "EDI 根据数据建立目标DataTable错误：" & objError.Message
            SubLoadEDIField = False
        End Try
    End Function

    '================================================================================
    'Description: 根据配置的EDI Field数据转换到EDI目标表
    'Return Value:
    '  True 检查完没有任何错误
    '  False 数据有错误
    '================================================================================
    Private Function SubCvtDataInit2End() As Boolean
        ' Each row of m_oDataInit produces exactly one row of m_oDataEnd at the same index, which
        ' the Preview hook depends on.
        Dim lRow As Integer, lCol As Integer
        Dim oTmp As DataRow
        SubCvtDataInit2End = True

        For lRow = 0 To m_oDataInit.Rows.Count - 1
            oTmp = m_oDataEnd.NewRow
            For lCol = 0 To m_FieldTable.Rows.Count - 1
                ' Assigns by position, which relies on SubLoadEDIField having created the
                ' m_oDataEnd columns in m_FieldTable order.
                oTmp.Item(lCol) = SubCvtFieldValue(lRow, lCol, oTmp)
            Next
            ' The row is added before the Preview hook runs, so the script can read and change
            ' m_oDataEnd row lRow.
            m_oDataEnd.Rows.Add(oTmp)

            ' 对行进行预览和加工，内容为整行预览
            If oEDIObject.PreviewScript.Length > 0 Then
                ' A rejected row does not stop the loop; the remaining rows are still converted,
                ' but the overall result becomes False.
                If SubExecScriptPreview(lRow, oEDIObject.PreviewScript) = False Then
                    SubCvtDataInit2End = False
                End If
            End If
        Next
    End Function

    '====================================================================================================
    'Description: 根据新的定义，将一个Cell转换成数据
    'Parameters:   lRow,lCol 行、列  
    'Returns:  转换后的值，无法匹配时返回默认值
    '====================================================================================================
    Private Function SubCvtFieldValue(ByVal lRow As Integer, ByVal lCol As Integer, ByVal oRow As DataRow) As Object
        ' Starts from a type-specific default, then either runs the field's script or reads the
        ' matched source column directly.
        Dim strMTSQL As String, iDataType As Integer, oTmpData As Object
        Dim strCvtScript As String
        Dim lMatchColIdx As Integer, strDefValue As String, strFieldName As String

        iDataType = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("DataType"))
        strMTSQL = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("MTMatchSQL"))
        strCvtScript = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldCvtScript"))
        lMatchColIdx = G_objService.SB_MyVal(m_FieldTable.Rows(lCol)("MatchColIdx"))
        strDefValue = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldDefValue"))
        strFieldName = G_objService.SB_MyTrim(m_FieldTable.Rows(lCol)("FieldName"))

        'EDI Field Data Type 0 Integer 1 String 2 String(UpCase) 3 Currency 4 DateTime 5 KeyNo
        '开始的默认值
        Select Case iDataType
            ' Empty defaults are 0 for numbers, "" for strings, 1900-01-01 for dates and -1 for
            ' KeyNo, so an unfilled KeyNo stays negative and fails a required check.
            Case 0      '整数
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.SB_MyVal(strDefValue)
                Else
                    oTmpData = 0
                End If
            Case 1      '字符串
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.SB_MyTrim(strDefValue)
                Else
                    oTmpData = ""
                End If
            Case 2      '字符串 UpperCase
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.SB_MyTrim(strDefValue)
                Else
                    oTmpData = ""
                End If
            Case 3      '数值型
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.SB_MyVal(strDefValue)
                Else
                    oTmpData = 0
                End If
            Case 4      'DateTime
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.DB_MyDate(strDefValue)
                Else
                    oTmpData = CDate("1900-01-01")
                End If
            Case 5      'KeyNo
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.SB_MyVal(strDefValue)
                Else
                    oTmpData = -1
                End If
            Case Else
                If strDefValue.Length > 0 Then
                    oTmpData = G_objService.SB_MyTrim(strDefValue)
                Else
                    oTmpData = ""
                End If
        End Select

        '用公式或直接匹配的方式确定对列
        If lMatchColIdx >= m_oDataInit.Columns.Count Or lMatchColIdx < 0 Then
            G_objService.Sys_WriteDebug("EDI Field", "MatchColIdx匹配错误！MatchColIdx=" & lMatchColIdx)
            SubCvtFieldValue = oTmpData
            Exit Function
        End If

        ' A script, when present, takes over from direct matching; the lookup SQL and the
        ' upper-casing then do not apply.
        If strCvtScript.Length > 0 Then     '用公式
            ' Script arguments: row, field index, source column, raw table, target table, field
            ' table and parameters; the result comes back in Status(0).
            Dim argv(6) As Object
            Dim Status(0) As Object
            argv(0) = lRow
            argv(1) = lCol
            argv(2) = lMatchColIdx
            argv(3) = m_oDataInit
            argv(4) = m_oDataEnd
            argv(5) = m_FieldTable
            argv(6) = m_ArrPara

            Dim oState As New SysBaseAjax
            Status(0) = oState
            Dim oScriptEngine As New SysScript.SysScript(True)
            oScriptEngine.SourceCode = strCvtScript
            Try
                oScriptEngine.Running(G_objService, argv, Status)
                ' If the script leaves Status(0) empty, or fails (the error is only logged), the
                ' default value is kept.
                If Not Status(0) Is Nothing Then
                    oTmpData = Status(0)
                End If
            Catch objError As Exception
                G_objService.Sys_WriteDebug("EDI Field", "ExecScript Error! --" & objError.Message)
            End Try
            SubCvtFieldValue = oTmpData
        Else                                '直接匹配
            Select Case iDataType            'EDI Field Data Type 0 Integer 1 String 2 String(UpCase) 3 Currency 4 DateTime 5 KeyNo
                Case 0      '整数                        
                    SubCvtFieldValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow)(lMatchColIdx))
                Case 1      '字符串
                    ' Only plain string fields go through the lookup SQL; with no SQL, or no
                    ' matching row, SubCvtMT returns "" instead of the cell text.
                    SubCvtFieldValue = SubCvtMT(strMTSQL, G_objService.SB_MyTrim(m_oDataInit.Rows(lRow)(lMatchColIdx)))
                Case 2      '字符串 UpperCase
                    SubCvtFieldValue = G_objService.SB_MyTrim(m_oDataInit.Rows(lRow)(lMatchColIdx)).ToUpper
                Case 3      '数值型
                    SubCvtFieldValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow)(lMatchColIdx))
                Case 4      'DateTime
                    ' An unparsable date falls back to 1900-01-01, so it never stops the import.
                    Try
                        SubCvtFieldValue = G_objService.DB_MyDate(m_oDataInit.Rows(lRow)(lMatchColIdx))
                    Catch objError As Exception
                        SubCvtFieldValue = CDate("1900-01-01")
                    End Try
                Case 5      'KeyNo
                    SubCvtFieldValue = G_objService.SB_MyVal(m_oDataInit.Rows(lRow)(lMatchColIdx))
                Case Else
                    SubCvtFieldValue = G_objService.SB_MyTrim(m_oDataInit.Rows(lRow)(lMatchColIdx))
            End Select
        End If
    End Function

    '================================================================================
    'Description: 根据客户的定义，转化数据
    'Parameters: strMTSQL - 映射SQL语句 替换@CELL@，返回一个值
    '             strValue - 输入值，取数或其他运算后的值
    'Return Value: 转换后的值
    '================================================================================
    Private Function SubCvtMT(ByVal strMTSQL As String, ByVal strValue As String) As String
        ' Returns the first column of the first row of the lookup query, trimmed; no SQL, no rows
        ' or a query error all give "".
        Dim Rs As Recordset
        Try
            If strMTSQL.Length > 0 Then
                ' The whole SQL text is upper-cased before the cell is inserted, so the cell value
                ' keeps its case while any quoted literals in the template do not.
                strMTSQL = strMTSQL.ToUpper
                ' Single quotes in the cell are doubled, so a cell value O'Neil goes into the
                ' query as O''Neil.
                strMTSQL = strMTSQL.Replace("@CELL@", Replace(strValue, "'", "''"))

                Rs = G_objService.DB_ExecSelectSQL(strMTSQL, False)
                If Rs.EOF = False Then
                    Return (G_objService.SB_MyTrim(Rs.Fields(0).Value))
                End If
            End If
        Catch objError As Exception
            G_objService.Sys_WriteDebug("EDIImport", "数据维护SQL语句错误! " & strMTSQL & "  " & objError.Message)
        End Try
        Return ("")
    End Function

    '================================================================================
    'Description: 根据规则代码，转换为规则内码
    'Parameters: lRuleIdx - 
    'Return Value: 规则内码，未找到时返回-1
    '================================================================================
    Private Function SubCvtRuleIdxToID(ByVal lRuleIdx As Integer) As Integer
        Dim oTmp As Recordset

        ' Takes the first matching template; when none matches, -1 is returned, and callers treat
        ' that as not found.
        oTmp = G_objService.DB_ExecSelectSQL("Select EDIObjectID From SysEDIObject Where EDIRuleIdx=" & lRuleIdx, False)
        If oTmp.EOF = False Then
            SubCvtRuleIdxToID = G_objService.SB_MyVal(oTmp.Fields("EDIObjectID").Value)
        Else
            SubCvtRuleIdxToID = -1
        End If
    End Function

    '================================================================================
    'Description: 创建部件
    'Parameters: oBiz - 返回部件变量
    'Return Value:
    '  True 检查完没有任何错误
    '  False 数据有错误
    '================================================================================
    Private Function SubCreateObject(ByRef oBiz As Object, ByVal strObjectName As String, ByVal strObjectClass As String) As Boolean
        Dim strTmp As String
        Dim objSysObjFactory As System.Reflection.Assembly
        Try
            ' With an empty name or class, nothing is created, True is returned and oBiz is left
            ' as it was, so callers must test oBiz themselves.
            If strObjectName.Length > 0 And strObjectClass.Length > 0 Then
                ' The assembly is loaded from the bin folder under the application base, e.g.
                ' <base>\bin\<ObjectName>.
                strTmp = IO.Path.Combine(System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString, "bin", strObjectName)
                objSysObjFactory = System.Reflection.Assembly.LoadFrom(strTmp)
                ' The class name is matched ignoring case; a class that is not found gives Nothing
                ' rather than an exception.
                oBiz = objSysObjFactory.CreateInstance(strObjectClass, True)
                If oBiz Is Nothing Then
                    SubCreateObject = False
                    Exit Function
                Else
                    ' The new object gets the same database service before any row is written to
                    ' it.
                    CallByName(oBiz, "SetService", CallType.Method, G_objService)
                End If
            End If

            SubCreateObject = True
        Catch objError As Exception
            strErrorMsg = "创建部件" & strObjectName & "的时候发生错误!" & objError.Message
            G_objService.Sys_WriteDebug("CtlInputForm-CreateObject", strErrorMsg)
            SubCreateObject = False
        End Try
    End Function

    '================================================================================
    'Description: 用Cell中的内容设置Object的属性
    'Parameters: oObject - 对象类对象
    '             strPropertyName - 属性名
    '             oValue - 设置内容
    'Return Value: 
    '================================================================================
    Private Sub SubSetObjProperty(ByVal oObject As Object, ByVal strPropertyName As String, ByVal oValue As Object)
        Dim oObjCol As Object
        Dim strObjName As String, strPropName As String

        ' A name without a dot is set directly on the object; "Sub.Prop" reads property Sub and
        ' then sets Prop on what it returns.
        If InStr(strPropertyName, ".") <= 0 Then        '只是二层属性,不是三层属性
            CallByName(oObject, strPropertyName, CallType.Set, oValue)
        Else
            ' Only parts 1 and 2 of the dotted name, as returned by SB_SeperateGetItem, are used.
            strObjName = G_objService.SB_SeperateGetItem(strPropertyName, 1, ".")
            strPropName = G_objService.SB_SeperateGetItem(strPropertyName, 2, ".")

            oObjCol = CallByName(oObject, strObjName, CallType.Get)
            CallByName(oObjCol, strPropName, CallType.Set, oValue)
        End If
    End Sub

    '====================================================================================================
    'Description: KeyNo的建立
    'Parameters:   strFieldCvtScript 转换语句
    'Returns:  如果发生错误，返回空
    '====================================================================================================
    Private Function SubMakeKeyNo(ByVal strFieldCvtScript As String) As String
        ' Same argument layout as field scripts, but with row 0, field 0 and source column -1,
        ' since the key is not tied to a cell.
        Dim argv(6) As Object, Status() As Object
        argv(0) = 0
        argv(1) = 0
        argv(2) = -1
        argv(3) = m_oDataInit
        argv(4) = m_oDataEnd
        argv(5) = m_FieldTable
        argv(6) = m_ArrPara

        Dim oState As New SysBaseAjax
        ReDim Status(0)
        Status(0) = oState
        Dim oScriptEngine As New SysScript.SysScript(True)
        oScriptEngine.SourceCode = strFieldCvtScript
        Try
            oScriptEngine.Running(G_objService, argv, Status)
            If Not Status(0) Is Nothing Then
                ' The script's result in Status(0) is returned as the key; an empty result or a
                ' script error gives "".
                SubMakeKeyNo = Status(0)
            Else
                SubMakeKeyNo = ""
            End If
        Catch objError As Exception
            G_objService.Sys_WriteDebug("EDI Field", "ExecScript Error! --" & objError.Message)
            SubMakeKeyNo = ""
        End Try
    End Function

    '================================================================================
    'Description: 执行SaveBef的脚本
    '================================================================================
    Private Function SubExecScriptSaveBef(ByVal lRow As Integer, ByVal oObject As Object, ByVal strScript As String, ByVal oData As DataTable, ByRef strErrMsg As String) As Boolean
        ' Hook arguments: row index, business object, data table and parameters; the script
        ' rejects a row by setting IsOK to False on the state object.
        Dim argv(3) As Object, Status() As Object
        Dim bFlg As Boolean = True
        argv(0) = lRow
        argv(1) = oObject
        argv(2) = oData
        argv(3) = m_ArrPara

        Dim oState As New SysBaseAjax
        ReDim Status(0)
        Status(0) = oState
        Dim oScriptEngine As New SysScript.SysScript(True)
        oScriptEngine.SourceCode = strScript
        Try
            oScriptEngine.Running(G_objService, argv, Status)
            ' A veto fills the caller's reason through the ByRef strErrMsg, which SaveToDB then
            ' puts into the report.
            If oState.IsOK = False Then
                bFlg = False
                strErrMsg = oState.ErrorMessage
                Exit Function
            Else
                strErrMsg = ""
            End If
        Catch objError As Exception
            ' A script exception is only logged, and bFlg stays True, so the row is still saved.
            G_objService.Sys_WriteDebug("EDI ExecScriptSaveBef", "Row=" & lRow & " ExecScript Error! --" & objError.Message)
        End Try
        Return (bFlg)
    End Function

    '================================================================================
    'Description: 执行SaveAft的脚本
    '================================================================================
    Private Sub SubExecScriptSaveAft(ByVal lRow As Integer, ByVal oObjec As Object, ByVal strScript As String, ByVal oData As DataTable)
        ' Same arguments as SaveBef; any result the script leaves in the state object is ignored.
        Dim argv(3) As Object, Status() As Object
        argv(0) = lRow
        argv(1) = oObjec
        argv(2) = oData
        argv(3) = m_ArrPara

        Dim oState As New SysBaseAjax
        ReDim Status(0)
        Status(0) = oState
        Dim oScriptEngine As New SysScript.SysScript(True)
        oScriptEngine.SourceCode = strScript
        Try
            oScriptEngine.Running(G_objService, argv, Status)
        Catch objError As Exception
            G_objService.Sys_WriteDebug("EDI ExecScriptSaveAft", "Row=" & lRow & " ExecScript Error! --" & objError.Message)
        End Try
    End Sub

    '================================================================================
    'Description: 执行AllOver的脚本
    '================================================================================
    Private Sub SubExecScriptAllOver(ByVal strScript As String, ByVal oData As DataTable)
        ' Gets only the whole table and the parameters, since it runs once after the row loop.
        Dim argv(1) As Object, Status() As Object
        argv(0) = oData
        argv(1) = m_ArrPara

        Dim oState As New SysBaseAjax
        ReDim Status(0)
        Status(0) = oState
        Dim oScriptEngine As New SysScript.SysScript(True)
        oScriptEngine.SourceCode = strScript
        Try
            oScriptEngine.Running(G_objService, argv, Status)
        Catch objError As Exception
            G_objService.Sys_WriteDebug("EDI ExecScriptAllOver", " ExecScript Error! --" & objError.Message)
        End Try
    End Sub

    '================================================================================
    'Description: 执行CreateObj的脚本
    '================================================================================
    Private Function SubExecScriptCreateObj(ByVal lRow As Integer, ByVal oObject As Object, ByVal strScript As String, ByVal oData As DataTable, ByRef strErrMsg As String) As Boolean
        ' Same contract as SubExecScriptSaveBef, but it runs right after ClearData, before the
        ' row's properties are set.
        Dim argv(3) As Object, Status() As Object
        Dim bFlg As Boolean = True
        argv(0) = lRow
        argv(1) = oObject
        argv(2) = oData
        argv(3) = m_ArrPara

        Dim oState As New SysBaseAjax
        ReDim Status(0)
        Status(0) = oState
        Dim oScriptEngine As New SysScript.SysScript(True)
        oScriptEngine.SourceCode = strScript
        Try
            oScriptEngine.Running(G_objService, argv, Status)
            If oState.IsOK = False Then
                bFlg = False
                strErrMsg = oState.ErrorMessage
                Exit Function
            Else
                strErrMsg = ""
            End If
        Catch objError As Exception
            G_objService.Sys_WriteDebug("EDI SubExecScriptCreateObj", "Row=" & lRow & " ExecScript Error! --" & objError.Message)
        End Try
        Return (bFlg)
    End Function

    '================================================================================
    'Description: 执行Preview的脚本
    '================================================================================
    Private Function SubExecScriptPreview(ByVal lRow As Integer, ByVal strScript As String) As Boolean
        ' Preview arguments are the row index, the raw and target tables, the field table and the
        ' parameters; argv(5) is left unassigned.
        Dim argv(5) As Object, Status() As Object

        argv(0) = lRow              '目标行
        argv(1) = m_oDataInit       '原始DataTable
        argv(2) = m_oDataEnd        '目标DataTable
        argv(3) = m_FieldTable      '列信息的DataTable
        argv(4) = m_ArrPara         '参数值数组

        Dim oState As New SysBaseAjax
        ReDim Status(0)
        Status(0) = oState
        Dim oScriptEngine As New SysScript.SysScript(True)
        oScriptEngine.SourceCode = strScript
        Try
            oScriptEngine.Running(G_objService, argv, Status)
            If oState.IsOK = False Then
                ' Writes the script's reason back into the raw row, so m_oDataInit must have an
                ' ErrorMsg column or this line throws and the catch below returns False.
                m_oDataInit.Rows(lRow)("ErrorMsg") = oState.ErrorMessage
                SubExecScriptPreview = False
                Exit Function
            End If

            SubExecScriptPreview = True
        Catch objError As Exception
            ' A script exception also counts as a rejected row, unlike in the SaveBef and
            ' CreateObj hooks.
            G_objService.Sys_WriteDebug("EDI ExecScriptPreview", " ExecScript Error! --" & objError.Message)
            SubExecScriptPreview = False
        End Try
    End Function
End Class
