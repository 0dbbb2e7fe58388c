' Loads a list or grid definition from the SysFormList, SysListDetail/SysListUser and SysDBField
' tables into an ordered list of SysFormField objects. It then uses that list both to build a
' SELECT statement and to render the query results. SetService must be called first: it stores the
' SysServer used for every query and fills the per-user data (language, user number, privilege ID)
' that the loaders, SQL builders and value converters read. A typical path is LoadFormList, then
' GetSQLList, then GetXMLList or GetDataTableList, which run the SQL and convert each column
' through MyConvertValue using the field at the same index. Shape (master/detail) output goes
' through GetSQLShape, which swaps in the sub form's fields and leaves total-column settings in
' shared fields for GetXMLShape, while the GetParaString family turns the same field list into
' CSS, script and caption strings for the browser grid.
Imports ADODB
Imports CalsaRio.RedisConvertClass
Imports System.Xml
Imports System.IO
Imports System.Text
Imports System.Data.SqlClient


''' <summary>
''' Holds one form's header settings in the m_str and m_l fields and its columns in m_ArrFields;
''' every loader overwrites these, so an instance describes only the form loaded most recently.
''' </summary>
Public Class SysFormList
    ''' <summary>
    ''' Stores the service and immediately refreshes oUserData from it. Call this before any method
    ''' that queries the database, because those use G_objService without checking for Nothing.
    ''' Always returns True.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        G_objService = objSvc
        SetService = True
        CheckUserData()
    End Function
    ''' <summary>
    ''' Set only through SetService; while it is Nothing, CheckUserData leaves oUserData unchanged.
    ''' </summary>
    Private G_objService As SysServer = Nothing

    ''' <summary>
    ''' An index of -1 marks that no form is loaded; GetSQLList and FC_GetListSQLString return an
    ''' empty string while the index is not positive.
    ''' </summary>
    Public Sub New()
        m_lFormListIndex = -1
        m_lFormType = 0
        m_strAllTable = ""
        m_strTableRelation = ""
        m_strWhere = ""
        m_strOrderBy = ""
        m_strGroupBy = ""
    End Sub

    ''' <summary>
    ''' Index of the loaded form or print grid, set by the loaders on success and reset to -1 when
    ''' FC_LoadFormList finds no header row or FC_LoadFormQuery finds no fields.
    ''' </summary>
    Private m_lFormListIndex As Integer
    ''' <summary>
    ''' FormType from the header row; in FC_LoadFormList a non-zero value keeps DataType 1 fields on
    ''' their plain Table.Field name.
    ''' </summary>
    Private m_lFormType As Integer
    ''' <summary>
    ''' Column definitions in result-column order: entry N describes column N of the SQL built by
    ''' FC_GetListSQLString, and MyConvertValue, GetDataTableList and the GetParaString helpers all
    ''' index it that way.
    ''' </summary>
    Public m_ArrFields As New ArrayList()
    ''' <summary>
    ''' FROM-clause tables; system setting 10107 selects the source column, AllTable when 0 and
    ''' SQLTable otherwise, with the same switch for the relation and WHERE parts below.
    ''' </summary>
    Private m_strAllTable As String
    Private m_strTableRelation As String
    Private m_strWhere As String
    Private m_strOrderBy As String
    Private m_strGroupBy As String
    ''' <summary>
    ''' Comma-separated column indexes to total. GetParaStringFooter reads it for list footers and
    ''' GetXMLShape passes it to MakeToXML; GetSQLShape and GetMasterSelectSQL fill it from the
    ''' SysShpForm row.
    ''' </summary>
    Private m_strTotalCols As String = ""
    Private m_lNewUpdate As Integer = 0
    Private m_lTempletIndex As Integer = 0
    Private m_strFormScript As String = ""
    ''' <summary>
    ''' TotalCols of the last form header read by a loader, kept even when m_strTotalCols is not
    ''' overwritten; GetXMLShape uses it as the subtotal columns for each detail block.
    ''' </summary>
    Private m_strSubTemp As String = ""
    ''' <summary>
    ''' ShpFormType of the last shape read by GetSQLShape, passed on by GetXMLShape.
    ''' </summary>
    Private m_lShpType As Integer = 0
    ''' <summary>
    ''' Row count of the last GetXMLList or GetXMLSQL run, exposed through RowCount.
    ''' </summary>
    Private m_lRowCount As Integer = 0
    ''' <summary>
    ''' Per-user settings refreshed by CheckUserData; read here for language, privilege ID and base
    ''' currency.
    ''' </summary>
    Private oUserData As New SysUserData
    ''' <summary>
    ''' Quoted, comma-separated column totals in square brackets built by GetParaStringFooter and
    ''' returned by GetParaString(102).
    ''' </summary>
    Private m_strFooter As String = ""
    ''' <summary>
    ''' Selected-row total script built by GetParaStringFooter and returned by GetParaString(104).
    ''' </summary>
    Private m_strFooterTotalSel As String = ""

    ''' <summary>
    ''' Privilege-based SQL condition for the loaded form and the user's privilege ID. With system
    ''' setting 10025 at 0 it comes from FC_GetPrvAttachSQL over a new SqlConnection. Otherwise it
    ''' comes from the Redis code lookup keyed by form index, underscore and privilege ID, then
    ''' passes through ConvertAppSetSQL; form 12 with privilege 3 gives key 12_3.
    ''' </summary>
    Public ReadOnly Property ListPrvAttSQL() As String
        Get
            CheckUserData()
            If DBCvt_MyVal(DBSys_GetSystemSetMemory(10025)) = 0 Then
                ' Exit Property returns from inside Try, so Finally still closes and disposes the
                ' connection and the Redis path below is skipped.
                Using conn As SqlConnection = SubGetConnNet("")
                    Try
                        ListPrvAttSQL = FC_GetPrvAttachSQL(oUserData, conn, m_lFormListIndex, oUserData.G_lPreviligeID)
                        Exit Property
                    Catch ex As Exception
                        Throw ex
                    Finally
                        conn.Close()
                        conn.Dispose()
                    End Try
                End Using
            End If


            ListPrvAttSQL = ConvertAppSetSQL(oUserData, G_objService.Redis_CvtCode2No("SysPreviligeQrySQL", m_lFormListIndex & "_" & oUserData.G_lPreviligeID))

        End Get
    End Property
    Property FormIndex() As Integer
        Get
            FormIndex = m_lFormListIndex
        End Get
        Set(ByVal value As Integer)
            m_lFormListIndex = value
        End Set
    End Property

    Property TempletIndex() As Integer
        Get
            TempletIndex = m_lTempletIndex
        End Get
        Set(ByVal value As Integer)
            m_lTempletIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Always the current m_ArrFields count; the setter discards its value.
    ''' </summary>
    Property FieldCount() As Integer
        Get
            FieldCount = m_ArrFields.Count
        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' Default indexer into m_ArrFields; an index outside 0 to Count-1 raises the ArrayList range
    ''' exception, and assignments through it are ignored.
    ''' </summary>
    Default Property Fields(ByVal lIndex As Integer) As SysFormField
        Get
            Fields = m_ArrFields.Item(lIndex)
        End Get

        Set(ByVal Value As SysFormField)

        End Set
    End Property
    Public ReadOnly Property RowCount() As String
        Get
            RowCount = m_lRowCount
        End Get
    End Property

    ''' <summary>
    ''' FormScript column of the last header read by FC_LoadFormList or FC_LoadFormQuery with bGrid.
    ''' </summary>
    Public ReadOnly Property FormScript() As String
        Get
            FormScript = m_strFormScript
        End Get
    End Property

    ''' <summary>
    ''' DoNewUpdate column of the last header read; 0 until a loader reads it.
    ''' </summary>
    Public ReadOnly Property DoNewUpdate() As Integer
        Get
            DoNewUpdate = m_lNewUpdate
        End Get
    End Property


    ''' <summary>
    ''' Loads header and columns for list display; the False flag lets the header's TotalCols
    ''' replace m_strTotalCols.
    ''' </summary>
    Public Function LoadFormList(ByVal lListIndex As Integer) As Boolean
        LoadFormList = FC_LoadFormList(lListIndex, False)
    End Function

    ''' <summary>
    ''' Indexes of 0 or less return False without touching the loaded state; bGrid also reloads
    ''' header settings from SysFormList.
    ''' </summary>
    Public Function LoadQueryList(ByVal lListIndex As Integer, Optional ByVal bGrid As Boolean = False) As Boolean
        If lListIndex > 0 Then
            CheckUserData()
            LoadQueryList = FC_LoadFormQuery(lListIndex, bGrid)
        Else
            LoadQueryList = False
        End If
    End Function

    ''' <summary>
    ''' Loads a print grid's columns from PrtGridColumn joined with SysDBField and PrtGrid, ordered
    ''' by OrderIndex. An empty result returns False and keeps the previous field list. A runtime
    ''' error is logged and the function returns False.
    ''' </summary>
    Public Function LoadPrintList(ByVal lGridIndex As Integer) As Boolean
        Dim rs As Recordset = New Recordset
        On Error GoTo L0

        CheckUserData()

        Dim strSql As String
        Dim ListFields As SysFormField
        Dim lRow As Integer
        strSql = "Select PrtGrid.*,SysDBField.*, " &
                 "PrtGridColumn.GridColumnID, " &
                 "PrtGridColumn.Width " &
                 "From PrtGridColumn,SysDBField,PrtGrid Where PrtGridColumn.DBFieldIndex = SysDBField.DBFieldIndex " &
                 "And PrtGrid.GridIndex=PrtGridColumn.GridIndex And PrtGridColumn.GridIndex=" & lGridIndex & " Order By OrderIndex"
        rs.CursorLocation = CursorLocationEnum.adUseServer
        rs.Open(strSql, G_objService.DBConnection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        ' Header values come from the first row, since every joined row repeats the PrtGrid
        ' columns.
        If rs.EOF Then
            rs.Close()
            Return False
        Else
            ' System setting 10107 picks which header column set supplies the FROM, relation and
            ' WHERE parts, matching the switch in both form loaders.
            If G_objService.SB_MyVal(DBSys_GetSystemSetMemory(10107)) = 0 Then
                m_strAllTable = DBCvt_MyTrim(rs.Fields("AllTable").Value)
                m_strTableRelation = DBCvt_MyTrim(rs.Fields("TableRelation").Value)
                m_strWhere = DBCvt_MyTrim(rs.Fields("WhereString").Value)
            Else
                m_strAllTable = DBCvt_MyTrim(rs.Fields("SQLTable").Value)
                m_strTableRelation = DBCvt_MyTrim(rs.Fields("SQLAttach").Value)
                m_strWhere = DBCvt_MyTrim(rs.Fields("SQLWhere").Value)
            End If
            m_strOrderBy = DBCvt_MyTrim(rs.Fields("OrderByString").Value)
            m_strGroupBy = DBCvt_MyTrim(rs.Fields("GroupByString").Value)

            m_lFormListIndex = lGridIndex
        End If

        ' Cleared only after a non-empty result, so a grid with no columns leaves the old fields
        ' in place.
        m_ArrFields.Clear()

        While Not rs.EOF
            ListFields = New SysFormField
            ' FieldType 0 means a table column named Table.Field; any other value uses FieldName
            ' alone as the select expression.
            If DBCvt_MyVal(rs.Fields("FieldType").Value) = 0 Then
                ListFields.BaseTable = DBCvt_MyTrim(rs.Fields("TableName").Value)
                ListFields.BaseField = DBCvt_MyTrim(rs.Fields("FieldName").Value)
                ListFields.FieldName = ListFields.BaseTable & "." & ListFields.BaseField
            Else
                ListFields.BaseField = DBCvt_MyTrim(rs.Fields("FieldName").Value)
                ListFields.FieldName = ListFields.BaseField
            End If

            ListFields.FieldNameAS = DBCvt_MyTrim(rs.Fields("FieldNameAS").Value)
            ListFields.DataType = DBCvt_MyVal(rs.Fields("DataType").Value)
            ListFields.MstTypeIndex = DBCvt_MyVal(rs.Fields("MstTypeIndex").Value)
            ListFields.DBFieldIndex = DBCvt_MyVal(rs.Fields("DBFieldIndex").Value)
            ListFields.ListDetailID = DBCvt_MyVal(rs.Fields("GridColumnID").Value)
            ListFields.FormatText = DBCvt_MyTrim(rs.Fields("FormatText").Value)

            ' Captions always use the user's language, looked up by the field's DBFieldIndex.
            ListFields.CurrentCaption = DBSys_GetFieldCaption(oUserData.G_lLanguage, ListFields.DBFieldIndex)

            ListFields.SubTypeIndex = DBCvt_MyVal(rs.Fields("SubTypeIndex").Value)
            ListFields.BaseRename = DBCvt_MyTrim(rs.Fields("RenameTable").Value)
            m_ArrFields.Add(ListFields)
            rs.MoveNext()
        End While
        rs.Close()

        ' Second pass fixes FieldName once all rows are read. The For end value is evaluated once,
        ' so extra fields appended inside the loop are not revisited.
        For lRow = 0 To m_ArrFields.Count - 1
            ListFields = m_ArrFields.Item(lRow)

            If Not ListFields.BaseTable = "" Then
                ' Maintain-type fields select the maintain name column (subtype 3) from
                ' RenameTable when it is set, otherwise from the base table.
                If ListFields.DataType = SysFieldTypeConstants.FieldMaintain Then
                    Dim strTable As String
                    If Not ListFields.BaseRename = "" Then
                        strTable = ListFields.BaseRename
                    Else
                        strTable = ListFields.BaseTable
                    End If

                    ListFields.FieldName = strTable & "." & MTSvc_GetMaintainFieldName(ListFields.MstTypeIndex, 3, 0)

                    ' MstTypeIndex 5 and 9 each get one extra column when system settings 10202
                    ' and 10203 respectively are 0. It reads subtype 4 of the maintain name,
                    ' copies the original field's identity values and adds (E) to the caption.
                    If ListFields.MstTypeIndex = 5 Then
                        If Val(DBSys_GetSystemSetMemory(10202)) = 0 Then
                            Dim aField As New SysFormField
                            aField.FieldName = strTable & "." & MTSvc_GetMaintainFieldName(ListFields.MstTypeIndex, 4, 0)
                            aField.DataType = ListFields.DataType
                            aField.MstTypeIndex = ListFields.MstTypeIndex
                            aField.DBFieldIndex = ListFields.DBFieldIndex
                            aField.ListDetailID = ListFields.ListDetailID
                            aField.CurrentCaption = ListFields.CurrentCaption & "(E)"

                            m_ArrFields.Add(aField)
                        End If
                    End If

                    If ListFields.MstTypeIndex = 9 Then
                        If Val(DBSys_GetSystemSetMemory(10203)) = 0 Then
                            Dim aField As New SysFormField
                            aField.FieldName = strTable & "." & MTSvc_GetMaintainFieldName(ListFields.MstTypeIndex, 4, 0)
                            aField.DataType = ListFields.DataType
                            aField.MstTypeIndex = ListFields.MstTypeIndex
                            aField.DBFieldIndex = ListFields.DBFieldIndex
                            aField.ListDetailID = ListFields.ListDetailID
                            aField.CurrentCaption = ListFields.CurrentCaption & "(E)"

                            m_ArrFields.Add(aField)
                        End If
                    End If
                Else
                    ListFields.FieldName = ListFields.BaseTable & "." & ListFields.BaseField
                End If
            Else
                ListFields.FieldName = ListFields.BaseField
            End If
        Next lRow

        LoadPrintList = True
        Exit Function
' Errors jump here, are logged, and the function returns its default False.
L0:
        G_WriteDebug("LoadPrintList", Err.Description)
    End Function

    ''' <summary>
    ''' Builds an ADO SHAPE command from a SysShpForm row: the master SELECT from MstSelectSQL and
    ''' the detail SELECT from the sub form's list definition, joined by RelateSQL. A missing shape
    ''' row returns an empty string. As side effects it sets m_strTotalCols and m_lShpType and
    ''' replaces the loaded form with the sub form, so m_ArrFields then describes the detail
    ''' columns.
    ''' </summary>
    Private Function GetSQLShape(ByVal lShapeFormIndex As Integer, ByVal strAttachSQL As String) As String
        CheckUserData()
        Dim strSql As String
        Dim nType As Integer
        Dim lMstFormIndex As Integer
        Dim lSubFormIndex As Integer
        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From SysShpForm Where ShapeFormIndex = " & lShapeFormIndex, False)
        If rs.EOF Then
            Return ""
        Else
            lMstFormIndex = DBCvt_MyVal(rs.Fields("MstFormIndex").Value)
            lSubFormIndex = DBCvt_MyVal(rs.Fields("SubFormIndex").Value)

            Dim strRelate As String
            Dim strMstSelectSQL As String

            strRelate = DBCvt_MyTrim(rs.Fields("RelateSQL").Value)
            nType = DBCvt_MyVal(rs.Fields("AttachType").Value)
            strMstSelectSQL = DBCvt_MyTrim(rs.Fields("MstSelectSQL").Value)
            ' Read before the sub form is loaded with bSharpForm True, which keeps this value
            ' instead of the sub form's own TotalCols.
            m_strTotalCols = DBCvt_MyTrim(rs.Fields("TotalCols").Value)
            m_lShpType = DBCvt_MyVal(rs.Fields("ShpFormType").Value)

            FC_LoadFormList(lSubFormIndex, True)
            Dim strSubSQL As String

            ' GetSQLList now works on the sub form loaded just above, privilege condition
            ' included.
            strSubSQL = GetSQLList()
            If Not strAttachSQL = "" Then
                strMstSelectSQL = FC_AddSQLString(strMstSelectSQL, strAttachSQL)
            End If

            ' AttachType 0 also applies the caller's condition to the detail query; other types
            ' filter only the master.
            If nType = 0 Then
                If Not strAttachSQL = "" Then
                    strSubSQL = FC_AddSQLString(strSubSQL, strAttachSQL)
                End If
            End If

            ' With master Select * From M, detail Select a From D and relation (Id TO MId), the
            ' result is SHAPE  {Select * From M } APPEND ({Select a From D} AS chapter RELATE (Id
            ' TO MId)); the WritToXMLShape methods read the child rows through the chapter field.
            strSql = "SHAPE  {" & strMstSelectSQL & " } "
            strSql += "APPEND ({" & strSubSQL & "} AS chapter RELATE " & strRelate & ")"
            GetSQLShape = strSql
        End If
    End Function


    ''' <summary>
    ''' Returns an empty string until a form is loaded; passing False leaves out the privilege
    ''' condition.
    ''' </summary>
    Public Function GetSQLList(Optional ByVal bWithQryPrv As Boolean = True) As String
        CheckUserData()
        If m_lFormListIndex > 0 Then
            GetSQLList = FC_GetListSQLString(oUserData.G_lPreviligeID, bWithQryPrv)
        Else
            GetSQLList = ""
        End If
    End Function

    ''' <summary>
    ''' Dispatch by code: 0 grid CSS, 1 captions, 2 field names, 3 view layout, 4 table-qualified
    ''' field names, 100 aw-grid CSS, 101 cell formats, 102 footer totals, 103 alignment script, 104
    ''' selection-total script. Other codes give an empty string. Codes 102 and 104 return what the
    ''' last GetXMLList call built.
    ''' </summary>
    Public Function GetParaString(ByVal lParaIdx As Integer, Optional ByVal strPara As String = "") As String
        GetParaString = ""
        Select Case lParaIdx
            Case 0
                GetParaString = GetParaStringAlign(strPara)
            Case 1
                GetParaString = GetParaStringCaption()
            Case 2
                GetParaString = GetParaStringField(False)
            Case 3
                GetParaString = GetParaStringMyView()
            Case 4
                GetParaString = GetParaStringField(True)
            Case 100
                GetParaString = GetParaStringAlignNew(strPara)
            Case 101
                GetParaString = GetParaStringFormatNew(strPara)
            Case 102
                Return m_strFooter
            Case 103
                GetParaString = GetParaStringAlignCol(strPara)
            Case 104
                Return m_strFooterTotalSel
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Public entry so MakeRsToTableAndCvtConst and outside callers convert column lCol with the
    ''' loaded field list.
    ''' </summary>
    Public Function ConvertValue(ByRef rs As Object, ByVal lCol As Integer) As String
        ConvertValue = MyConvertValue(rs, lCol)
    End Function
    ''' <summary>
    ''' Loads columns for a query or condition form. Unlike FC_LoadFormList it keeps each table
    ''' field's plain Table.Field name and also reads default values, brackets, condition type and
    ''' attached SQL. Errors are logged and leave the result False.
    ''' </summary>
    Private Function FC_LoadFormQuery(ByVal lListIndex As Integer, ByVal bGrid As Boolean) As Boolean
        On Error GoTo L0

        CheckUserData()
        Dim strSql As String
        Dim rs As Recordset
        Dim bGridOnly As Boolean
        Dim lLang As Integer
        Dim ListFields As SysFormField

        ' With bGrid the header row is read as well; a missing header row leaves the previous
        ' header values.
        If bGrid Then
            strSql = "Select * from SysFormList Where FormListIndex=" & lListIndex
            rs = G_objService.DB_ExecSelectSQL(strSql, False)
            If Not rs.EOF Then
                If DBCvt_MyVal(DBSys_GetSystemSetMemory(10107)) = 0 Then
                    m_strAllTable = DBCvt_MyTrim(rs.Fields("AllTable").Value)
                    m_strTableRelation = DBCvt_MyTrim(rs.Fields("TableRelation").Value)
                    m_strWhere = DBCvt_MyTrim(rs.Fields("WhereString").Value)
                Else
                    m_strAllTable = DBCvt_MyTrim(rs.Fields("SQLTable").Value)
                    m_strTableRelation = DBCvt_MyTrim(rs.Fields("SQLAttach").Value)
                    m_strWhere = DBCvt_MyTrim(rs.Fields("SQLWhere").Value)
                End If
                m_strOrderBy = DBCvt_MyTrim(rs.Fields("OrderByString").Value)
                m_strGroupBy = DBCvt_MyTrim(rs.Fields("GroupByString").Value)
                m_lFormType = DBCvt_MyVal(DBCvt_MyTrim(rs.Fields("FormType").Value))
                m_strTotalCols = DBCvt_MyTrim(rs.Fields("TotalCols").Value)
                m_strSubTemp = DBCvt_MyTrim(rs.Fields("TotalCols").Value)
                m_lNewUpdate = DBCvt_MyVal(rs.Fields("DoNewUpdate").Value)
                m_lTempletIndex = DBCvt_MyVal(rs.Fields("TempletIndex").Value)
                m_strFormScript = DBCvt_MyTrim(rs.Fields("FormScript").Value)
            End If
            rs.Close()
        End If

        lLang = oUserData.G_lLanguage

        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10023)) = 1 Then
            lLang = 0
        End If

        bGridOnly = True

        ' The user's own layout, SysListUser rows for the current user number with ShowFlag 1, is
        ' tried first; single quotes in the user number are doubled so the literal stays closed.
        strSql = "Select SysDBField.*,SysListDetail.SubComponent,SysListUser.ListUserID, SysListUser.Width," &
                    "SysListUser.SQLOperator,SysListUser.DefaultSet,BracketLeft,BracketRight,ConditionType,ColorType,ColorScript,AttachSQL " &
                    "From SysListUser,SysListDetail,SysDBField Where "

        strSql = strSql & " SysListUser.ListDetailID=SysListDetail.ListDetailID And SysListDetail.DBFieldIndex = SysDBField.DBFieldIndex"
        strSql = strSql & " And (SysListDetail.FormListIndex=" & lListIndex & " And EmployeeNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "') And ShowFlag=1" &
                " Order By SysListUser.OrderIndex"

        rs = G_objService.DB_ExecSelectSQL(strSql, False)

        ' With no personal layout the form's default SysListDetail columns are used, and bGridOnly
        ' records that so ListDetailID is read from the matching column.
        If rs.EOF Then
            strSql = "Select SysDBField.*,SysListDetail.SubComponent,SysListDetail.ListDetailID, SysListDetail.Width," &
                        "SysListDetail.SQLOperator,SysListDetail.DefaultSet,SysListDetail.BracketLeft,SysListDetail.BracketRight," &
                        "SysListDetail.ConditionType,ColorType,ColorScript,SysListDetail.AttachSQL " &
                        "From SysListDetail,SysDBField Where SysListDetail.DBFieldIndex = SysDBField.DBFieldIndex" &
                        " And FormListIndex=" & lListIndex & " Order By OrderIndex"
            rs = G_objService.DB_ExecSelectSQL(strSql, False)
            bGridOnly = False
        End If

        m_ArrFields.Clear()

        While Not rs.EOF
            ListFields = New SysFormField
            ListFields.BaseTable = DBCvt_MyTrim(rs.Fields("TableName").Value)
            ListFields.BaseField = DBCvt_MyTrim(rs.Fields("FieldName").Value)
            ListFields.FieldNameAS = DBCvt_MyTrim(rs.Fields("FieldNameAS").Value)
            If DBCvt_MyVal(rs.Fields("FieldType").Value) = 0 Then
                ListFields.FieldName = ListFields.BaseTable & "." & ListFields.BaseField
            Else
                ListFields.FieldName = ListFields.BaseField
            End If
            ListFields.DataType = DBCvt_MyVal(rs.Fields("DataType").Value)
            ListFields.MstTypeIndex = DBCvt_MyVal(rs.Fields("MstTypeIndex").Value)
            ListFields.SubTypeIndex = DBCvt_MyVal(rs.Fields("SubTypeIndex").Value)
            ListFields.DBFieldIndex = DBCvt_MyVal(rs.Fields("DBFieldIndex").Value)
            If bGridOnly Then
                ListFields.ListDetailID = DBCvt_MyVal(rs.Fields("ListUserID").Value)
            Else
                ListFields.ListDetailID = DBCvt_MyVal(rs.Fields("ListDetailID").Value)
            End If

            ListFields.FormatText = DBCvt_MyTrim(rs.Fields("FormatText").Value)
            ListFields.Width = DBCvt_MyVal(rs.Fields("Width").Value)
            ListFields.SQLOperator = DBCvt_MyVal(rs.Fields("SQLOperator").Value)
            ListFields.SubComponent = DBCvt_MyTrim(rs.Fields("SubComponent").Value)
            ListFields.CurrentCaption = DBSys_GetFieldCaption(oUserData.G_lLanguage, ListFields.DBFieldIndex)
            ' Defaults are upper-cased before ConvertAppSetSQL expands them for the current user.
            ListFields.DefaultVal = ConvertAppSetSQL(oUserData, UCase(DBCvt_MyTrim(rs.Fields("DefaultSet").Value)))
            ListFields.BracketLeft = DBCvt_MyVal(rs.Fields("BracketLeft").Value)
            ListFields.BracketRight = DBCvt_MyVal(rs.Fields("BracketRight").Value)
            ListFields.ConditionType = DBCvt_MyVal(rs.Fields("ConditionType").Value)
            ListFields.AttSQL = DBCvt_MyTrim(rs.Fields("AttSQL").Value) & " " & DBCvt_MyTrim(rs.Fields("AttachSQL").Value)
            ListFields.ColorType = DBCvt_MyVal(rs.Fields("ColorType").Value)
            ListFields.ColorScript = DBCvt_MyTrim(rs.Fields("ColorScript").Value)

            m_ArrFields.Add(ListFields)
            rs.MoveNext()
        End While

        ' With no fields the index becomes -1, which makes GetSQLList return an empty string
        ' afterwards.
        If m_ArrFields.Count > 0 Then
            m_lFormListIndex = lListIndex
            FC_LoadFormQuery = True
        Else
            m_lFormListIndex = -1
            FC_LoadFormQuery = True
        End If

        Exit Function
L0:
        G_WriteDebug("FC_LoadFormQuery", Err.Description)
    End Function

    ''' <summary>
    ''' Reads the SysFormList header and the column list for lListIndex. A missing header clears the
    ''' fields, sets the index to -1 and returns False. bSharpForm is True only from GetSQLShape: it
    ''' keeps m_strTotalCols as set from the shape row, and it restores the last maintain-type field
    ''' to its plain Table.Field name.
    ''' </summary>
    Private Function FC_LoadFormList(ByVal lListIndex As Integer, ByVal bSharpForm As Boolean) As Boolean
        On Error GoTo L0

        CheckUserData()

        Dim strSql As String
        Dim rs As Recordset
        strSql = "Select * from SysFormList Where FormListIndex=" & lListIndex
        rs = G_objService.DB_ExecSelectSQL(strSql, False)

        If Not rs.EOF Then
            If DBCvt_MyVal(DBSys_GetSystemSetMemory(10107)) = 0 Then
                m_strAllTable = DBCvt_MyTrim(rs.Fields("AllTable").Value)
                m_strTableRelation = DBCvt_MyTrim(rs.Fields("TableRelation").Value)
                m_strWhere = DBCvt_MyTrim(rs.Fields("WhereString").Value)
            Else
                m_strAllTable = DBCvt_MyTrim(rs.Fields("SQLTable").Value)
                m_strTableRelation = DBCvt_MyTrim(rs.Fields("SQLAttach").Value)
                m_strWhere = DBCvt_MyTrim(rs.Fields("SQLWhere").Value)
            End If
            m_strOrderBy = DBCvt_MyTrim(rs.Fields("OrderByString").Value)
            m_strGroupBy = DBCvt_MyTrim(rs.Fields("GroupByString").Value)
            ' FormType must be stored before the column loop, which tests it.
            m_lFormType = DBCvt_MyVal(rs.Fields("FormType").Value)
            m_lNewUpdate = DBCvt_MyVal(rs.Fields("DoNewUpdate").Value)
            m_lTempletIndex = DBCvt_MyVal(rs.Fields("TempletIndex").Value)
            m_strFormScript = DBCvt_MyTrim(rs.Fields("FormScript").Value)
            If Not bSharpForm Then
                m_strTotalCols = DBCvt_MyTrim(rs.Fields("TotalCols").Value)
            End If
            ' m_strSubTemp always gets TotalCols, even when bSharpForm keeps m_strTotalCols.
            m_strSubTemp = DBCvt_MyTrim(rs.Fields("TotalCols").Value)
        Else
            FC_LoadFormList = False
            m_ArrFields.Clear()
            m_lFormListIndex = -1
            Exit Function
        End If

        rs.Close()
        Dim bGridOnly As Boolean

        bGridOnly = True

        ' Same user-layout-then-default lookup as FC_LoadFormQuery; the default query here reads
        ' fewer SysListDetail columns.
        strSql = "Select SysDBField.*,SysListDetail.SubComponent,SysListUser.ListUserID, SysListUser.Width," & "SysListUser.SQLOperator,SysListUser.DefaultSet,BracketLeft,BracketRight,ConditionType,ColorType,ColorScript,AttachSQL " &
                "From SysListUser,SysListDetail,SysDBField Where "
        strSql = strSql & " SysListUser.ListDetailID=SysListDetail.ListDetailID And SysListDetail.DBFieldIndex = SysDBField.DBFieldIndex"
        strSql = strSql & " And (SysListDetail.FormListIndex=" & lListIndex & " And EmployeeNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "') And ShowFlag=1" &
                " Order By SysListUser.OrderIndex"

        rs = G_objService.DB_ExecSelectSQL(strSql, False)

        If rs.EOF Then
            strSql = "Select SysDBField.*,SysListDetail.SubComponent,SysListDetail.ListDetailID, SysListDetail.Width," & "SysListDetail.SQLOperator,ColorType,ColorScript " &
            "From SysListDetail,SysDBField Where SysListDetail.DBFieldIndex = SysDBField.DBFieldIndex" &
                " And FormListIndex=" & lListIndex & " Order By OrderIndex"
            rs = G_objService.DB_ExecSelectSQL(strSql, False)
            bGridOnly = False
        End If

        Dim lLang As Integer

        lLang = oUserData.G_lLanguage

        ' Setting 10023 at 1 forces language 0 for the maintain name column, while captions still
        ' use the user's language.
        If DBCvt_MyVal(DBSys_GetSystemSetMemory(10023)) = 1 Then
            lLang = 0
        End If

        Dim ListFields As SysFormField
        m_ArrFields.Clear()

        While Not rs.EOF
            ListFields = New SysFormField

            If DBCvt_MyVal(rs.Fields("FieldType").Value) = 0 Then
                ' A table-type field with an empty TableName uses FieldName alone, like an
                ' expression.
                If DBCvt_MyTrim(rs.Fields("TableName").Value).Length > 0 Then
                    ListFields.BaseTable = DBCvt_MyTrim(rs.Fields("TableName").Value)
                    ListFields.BaseField = ConvertAppSetSQL(oUserData, DBCvt_MyTrim(rs.Fields("FieldName").Value))

                    ' Fields with DataType 1 on a form with FormType 0 select the maintain name
                    ' column instead of the stored field: RenameTable C1 gives C1 plus the
                    ' subtype-3 name, and without a rename the maintain table name is used as
                    ' prefix. Every other table field keeps Table.Field, with the field name
                    ' passed through ConvertAppSetSQL.
                    If DBCvt_MyVal(rs.Fields("DataType").Value) <> 1 Or m_lFormType <> 0 Then
                        ListFields.BaseRename = ""
                        ListFields.FieldName = ListFields.BaseTable & "." & ListFields.BaseField
                    Else
                        ListFields.BaseRename = DBCvt_MyTrim(rs.Fields("RenameTable").Value)
                        If ListFields.BaseRename.Length > 0 Then
                            ListFields.FieldName = ListFields.BaseRename & "." & MTSvc_GetMaintainFieldName(DBCvt_MyVal(rs.Fields("MstTypeIndex").Value), 3, lLang)
                        Else
                            ListFields.FieldName = MTSvc_GetMaintainFieldName(DBCvt_MyVal(rs.Fields("MstTypeIndex").Value), 0, oUserData.G_lLanguage) & "." & MTSvc_GetMaintainFieldName(DBCvt_MyVal(rs.Fields("MstTypeIndex").Value), 3, lLang)
                        End If
                    End If
                Else
                    ListFields.BaseField = DBCvt_MyTrim(rs.Fields("FieldName").Value)
                    ListFields.FieldName = ListFields.BaseField
                End If
            Else
                ListFields.BaseField = DBCvt_MyTrim(rs.Fields("FieldName").Value)
                ListFields.FieldName = ListFields.BaseField
            End If
            ListFields.FieldNameAS = DBCvt_MyTrim(rs.Fields("FieldNameAS").Value)
            ListFields.DataType = DBCvt_MyVal(rs.Fields("DataType").Value)
            ListFields.MstTypeIndex = DBCvt_MyVal(rs.Fields("MstTypeIndex").Value)
            ListFields.SubTypeIndex = DBCvt_MyVal(rs.Fields("SubTypeIndex").Value)
            ListFields.DBFieldIndex = DBCvt_MyVal(rs.Fields("DBFieldIndex").Value)
            If bGridOnly Then
                ListFields.ListDetailID = DBCvt_MyVal(rs.Fields("ListUserID").Value)
            Else
                ListFields.ListDetailID = DBCvt_MyVal(rs.Fields("ListDetailID").Value)
            End If
            ListFields.FormatText = DBCvt_MyTrim(rs.Fields("FormatText").Value)
            ListFields.Width = DBCvt_MyVal(rs.Fields("Width").Value)
            ListFields.SQLOperator = DBCvt_MyVal(rs.Fields("SQLOperator").Value)
            ListFields.SubComponent = DBCvt_MyTrim(rs.Fields("SubComponent").Value)
            ListFields.ColorType = DBCvt_MyVal(rs.Fields("ColorType").Value)
            ListFields.ColorScript = DBCvt_MyTrim(rs.Fields("ColorScript").Value)
            ListFields.CurrentCaption = DBSys_GetFieldCaption(oUserData.G_lLanguage, ListFields.DBFieldIndex)
            m_ArrFields.Add(ListFields)
            rs.MoveNext()
        End While

        ' Only the last field is adjusted, and only for shape sub forms.
        If m_ArrFields.Count > 0 Then
            Dim lFields As New SysFormField
            lFields = m_ArrFields.Item(m_ArrFields.Count - 1)
            If bSharpForm And lFields.DataType = SysFieldTypeConstants.FieldMaintain Then
                lFields.FieldName = lFields.BaseTable & "." & lFields.BaseField
            End If
        End If

        m_lFormListIndex = lListIndex
        FC_LoadFormList = True
        Exit Function
L0:
        G_WriteDebug("FC_LoadFormList", Err.Description)
    End Function

    ''' <summary>
    ''' Builds the list SELECT: one item per field in order, then FROM m_strAllTable, the relation
    ''' and WHERE parts, the optional privilege condition, then GROUP BY and ORDER BY. Returns an
    ''' empty string when no form or no fields are loaded. lPrvID selects the privilege condition.
    ''' </summary>
    Private Function FC_GetListSQLString(ByVal lPrvID As Integer, ByVal bWithQryPrv As Boolean) As String
        Dim strRet As String
        FC_GetListSQLString = ""
        If m_lFormListIndex <= 0 Then Exit Function
        If m_ArrFields.Count = 0 Then Exit Function

        Dim lCol As Integer
        strRet = ""
        Dim ListFields As New SysFormField
        For lCol = 0 To m_ArrFields.Count - 1
            ListFields = m_ArrFields(lCol)

            ' Subtypes 120 and 121 are wrapped in dbo.Fun_FormatTime and 122 in
            ' dbo.Fun_FormatTimeShort, which is why MyConvertValue passes those date columns
            ' through as text. B.y with alias z and subtype 122 gives dbo.Fun_FormatTimeShort(B.y)
            ' AS z followed by a comma.
            Select Case ListFields.SubTypeIndex
                Case 120, 121
                    If ListFields.FieldNameAS.Length = 0 Then
                        strRet = strRet & "dbo.Fun_FormatTime(" & ListFields.FieldName & "),"
                    Else
                        strRet = strRet & "dbo.Fun_FormatTime(" & ListFields.FieldName & ") AS " & ListFields.FieldNameAS & ","
                    End If
                Case 122
                    If ListFields.FieldNameAS.Length = 0 Then
                        strRet = strRet & "dbo.Fun_FormatTimeShort(" & ListFields.FieldName & "),"
                    Else
                        strRet = strRet & "dbo.Fun_FormatTimeShort(" & ListFields.FieldName & ") AS " & ListFields.FieldNameAS & ","
                    End If

                Case Else
                    If ListFields.FieldNameAS.Length = 0 Then
                        strRet = strRet & ListFields.FieldName & ","
                    Else
                        strRet = strRet & ListFields.FieldName & " AS " & ListFields.FieldNameAS & ","
                    End If
            End Select
        Next lCol

        Dim strSelTop As String
        ' System value 10109, when not empty, is inserted right after Select and before the column
        ' list.
        strSelTop = G_objService.SB_MyTrim(G_objService.DB_GetSystemValue(10109))

        ' Drops the trailing comma left by the loop; the field count was checked above, so the
        ' string is never empty here.
        strRet = Left(strRet, Len(strRet) - 1)
        If strSelTop.Length = 0 Then
            strRet = "Select " & strRet & " From " & m_strAllTable
        Else
            strRet = "Select " & strSelTop & " " & strRet & " From " & m_strAllTable
        End If

        ' The relation, the WHERE part and the privilege condition are all joined through
        ' FC_AddSQLString, the same helper callers use for their extra conditions.
        strRet = FC_AddSQLString(strRet, m_strTableRelation)
        strRet = FC_AddSQLString(strRet, m_strWhere)

        If bWithQryPrv Then

            ' Same privilege source switch as ListPrvAttSQL; GoTo L0 leaves the Try after the
            ' database path, running Finally and skipping the Redis lookup.
            If DBCvt_MyVal(DBSys_GetSystemSetMemory(10025)) = 0 Then
                Using conn As SqlConnection = SubGetConnNet("")
                    Try
                        strRet = FC_AddSQLString(strRet, FC_GetPrvAttachSQL(oUserData, conn, m_lFormListIndex, lPrvID))
                        GoTo L0
                    Catch ex As Exception
                        Throw ex
                    Finally
                        conn.Close()
                        conn.Dispose()
                    End Try
                End Using
            End If

            strRet = FC_AddSQLString(strRet, ConvertAppSetSQL(oUserData, G_objService.Redis_CvtCode2No("SysPreviligeQrySQL", m_lFormListIndex & "_" & lPrvID)))
        End If
L0:
        ' GROUP BY and ORDER BY are appended after all built-in conditions.
        If Not m_strGroupBy = "" Then
            strRet = strRet & " Group By " & m_strGroupBy
        End If

        If Not m_strOrderBy = "" Then
            strRet = strRet & " Order By " & m_strOrderBy
        End If

        FC_GetListSQLString = strRet
    End Function

    ''' <summary>
    ''' CSS per column keyed #grid .active-column-N. Width divided by 15 gives pixels, so 1500
    ''' becomes width: 100px; a result of 3 or less, such as Width 50 giving 3, hides the column.
    ''' Numbers are right-aligned and IDs, dates and constants centered, while text and maintain
    ''' fields are only sized; other data types produce no rule.
    ''' </summary>
    Private Function GetParaStringAlign(ByVal strGridName As String) As String
        GetParaStringAlign = ""

        Dim lcol As Integer
        Dim li As String
        Dim i As Integer
        Dim str As String
        Dim wid As String
        li = "#" & strGridName & " .active-column-"
        str = ""
        For i = 0 To m_ArrFields.Count - 1
            lcol = Me.Fields(i).Width / 15
            If lcol > 3 Then
                wid = "width: " & Convert.ToString(lcol) & "px;"
            Else
                wid = "display: none!important;"
            End If

            Select Case Me.Fields(i).DataType
                Case SysFieldTypeConstants.FieldNumber
                    str = str & li & Trim$(i) & "{text-align: right;" & wid & "}"
                Case SysFieldTypeConstants.FieldChar, SysFieldTypeConstants.FieldMaintain
                    str = str & li & Trim$(i) & "{" & wid & "}"
                Case SysFieldTypeConstants.FieldID, SysFieldTypeConstants.FieldDate, SysFieldTypeConstants.FieldConst
                    str = str & li & Trim$(i) & "{text-align: center;" & wid & "}"
                Case Else
            End Select
        Next i
        GetParaStringAlign = str
        Exit Function
    End Function
    ''' <summary>
    ''' Same sizing for the aw grid, plus a centered header rule for every column. ColorType 5
    ''' centers the cell regardless of data type. Numbers get no right alignment here;
    ''' GetParaStringAlignCol emits that as script.
    ''' </summary>
    Private Function GetParaStringAlignNew(ByVal strGridName As String) As String
        Dim lcol As Integer
        Dim li As String
        Dim i As Integer
        Dim str As String
        Dim wid As String
        li = "#" & strGridName & " .aw-column-"
        str = ""
        For i = 0 To m_ArrFields.Count - 1
            str += ".aw-grid-headers .aw-column-" + i.ToString + "{text-align: center;}"
            lcol = Me.Fields(i).Width / 15
            If lcol > 3 Then
                wid = "width: " & Convert.ToString(lcol) & "px;"
            Else
                wid = "display: none!important;"
            End If
            If Fields(i).ColorType <> 5 Then
                Select Case Me.Fields(i).DataType
                    Case SysFieldTypeConstants.FieldNumber
                        str = str & li & Trim$(i) & "{" & wid & "}"
                    Case SysFieldTypeConstants.FieldChar, SysFieldTypeConstants.FieldMaintain
                        str = str & li & Trim$(i) & "{" & wid & "}"
                    Case SysFieldTypeConstants.FieldID, SysFieldTypeConstants.FieldDate, SysFieldTypeConstants.FieldConst
                        str = str & li & Trim$(i) & "{text-align: center;" & wid & "}"
                    Case Else
                End Select
            Else
                str = str & li & Trim$(i) & "{text-align: center;" & wid & "}"
            End If
        Next i
        GetParaStringAlignNew = str
        Exit Function
    End Function

    ''' <summary>
    ''' Script that right-aligns numeric columns through getCellTemplate(N).setStyle on the named
    ''' grid object; other types add nothing. Errors are logged and the partial string is returned.
    ''' </summary>
    Private Function GetParaStringAlignCol(ByVal strGridName As String) As String
        Dim idx As Integer
        Dim ls As String = ""

        Try
            For idx = 0 To m_ArrFields.Count - 1
                Select Case Me.Fields(idx).DataType
                    Case SysFieldTypeConstants.FieldNumber
                        ls = ls & strGridName & ".getCellTemplate(" & Trim$(idx) & ").setStyle('text-align', 'right');"
                    Case SysFieldTypeConstants.FieldChar, SysFieldTypeConstants.FieldMaintain
                    Case SysFieldTypeConstants.FieldID, SysFieldTypeConstants.FieldDate, SysFieldTypeConstants.FieldConst
                    Case Else
                End Select
            Next idx
        Catch ex As Exception
            G_WriteDebug("GetParaStringAlignCol", ex.Message)
        End Try

        GetParaStringAlignCol = ls
    End Function

    ''' <summary>
    ''' Declares one string and one number formatter and assigns one per column, using num for
    ''' number and ID fields; number, char and ID fields give grid.setCellFormat([num,str,num]);.
    ''' </summary>
    Private Function GetParaStringFormatNew(ByVal strGridName As String) As String
        Dim i As Integer
        Dim str As String = ""
        Dim str1 As String = ""
        str = "var str = new AW.Formats.String;"
        str += "var num = new AW.Formats.Number;"
        For i = 0 To m_ArrFields.Count - 1
            Select Case Me.Fields(i).DataType
                Case SysFieldTypeConstants.FieldNumber, SysFieldTypeConstants.FieldID
                    str1 += "num,"
                Case Else
                    str1 += "str,"
            End Select
        Next i
        If str1.Length > 0 Then
            str1 = Left(str1, str1.Length - 1)
        End If
        str += strGridName + ".setCellFormat([" + str1 + "]);"
        GetParaStringFormatNew = str
    End Function

    ''' <summary>
    ''' Computes column totals from the recordset into m_strFooter and m_strFooterTotalSel. Columns
    ''' listed in m_strTotalCols are first marked with SQLOperator SQLLike. Every field whose
    ''' SQLOperator is 1 or more is summed over all rows, and those above 1 also get selected-row
    ''' totals in script. An empty recordset only clears m_strFooter; errors are logged with the
    ''' form index.
    ''' </summary>
    Private Sub GetParaStringFooter(ByVal rs As ADODB.Recordset)
        Dim idx As Integer
        Dim bfooter As Boolean
        Dim bHaveSel As Boolean
        Dim iColCount As Integer
        Dim strCmd As String
        Dim strSel As String
        Dim strFun As String

        Try
            m_strFooter = ""

            If rs.RecordCount = 0 Then Exit Sub
            Dim dValue As Double
            Dim str As String

            strCmd = ""
            strSel = ""
            strFun = ""

            iColCount = 0

            bfooter = False
            bHaveSel = False

            Dim lCol As Integer
            ' Indexes outside the field list are ignored, so 2,9 with five fields marks only
            ' column 2. This changes the loaded field objects, so later calls see the new
            ' operator.
            For idx = 0 To FC_SeperateGetCount(m_strTotalCols, ",") - 1
                lCol = Convert.ToInt32(FC_SeperateGetItem(m_strTotalCols, idx + 1, ","))
                If lCol >= 0 And lCol < m_ArrFields.Count Then
                    Fields(lCol).SQLOperator = SysSQLOperatorConstants.SQLLike
                    bfooter = True
                End If
            Next

            For idx = 0 To m_ArrFields.Count - 1
                If Fields(idx).SQLOperator >= 1 Then
                    bfooter = True
                    If Fields(idx).SQLOperator > 1 Then
                        bHaveSel = True
                    End If
                End If
            Next

            If bfooter Then
                For idx = 0 To m_ArrFields.Count - 1
                    If Fields(idx).SQLOperator >= 1 Then
                        dValue = 0
                        ' MoveFirst rewinds the recordset that the XML writer has already walked;
                        ' each totalled column costs one full pass.
                        rs.MoveFirst()

                        While Not rs.EOF
                            dValue = dValue + DBCvt_MyVal(rs.Fields(idx).Value)
                            rs.MoveNext()
                        End While

                        ' A field without a format gets 0.00 stored on it, so a sum of 12.5 shows
                        ' as 12.50.
                        If Fields(idx).FormatText.Length = 0 Then
                            Fields(idx).FormatText = "0.00"
                        End If

                        str = Format(dValue, Fields(idx).FormatText)

                        ' Each column adds one quoted entry and untotalled columns add an empty
                        ' one, so three columns with only the middle summed give ["","12.50",""].
                        m_strFooter = m_strFooter & """" & str & ""","
                        If Fields(idx).SQLOperator > 1 Then
                            iColCount = iColCount + 1
                            ' For selection totals the grand total is embedded as text and commas
                            ' are stripped before parseFloat; dTtlN accumulates the selected rows,
                            ' and the footer shows that sum rounded to three decimals above the
                            ' grand total.
                            strCmd = strCmd & "strTotal=""" & New String(str.ToCharArray()) & """;"

                            strCmd = strCmd & "var dTAll" & iColCount.ToString() & "=parseFloat(strTotal.replace(new RegExp( ',' , ""g"" ),""""));"
                            strCmd = strCmd & "var dTtl" & iColCount.ToString() & "=0;"
                            strSel = strSel & "var strVal= new String(GetCellValue(SeperateGetItem(strIdxs, i)," & idx.ToString() & "));" & "if(strVal.length>0){" & "dTtl" & iColCount.ToString() & "=dTtl" & iColCount.ToString() & "+parseFloat(strVal.replace(new RegExp( ',' , ""g"" ),""""));}"

                            strFun = strFun & "obj.setFooterText(Math.round(dTtl" & iColCount.ToString() & "*1000,3)/1000+'<br/>'+dTAll" & iColCount.ToString() & "," & idx.ToString() & ");"
                            strFun = strFun & "obj.getFooterTemplate(" & (idx.ToString() & ").refresh();")
                        End If
                    Else
                        m_strFooter = m_strFooter & """"","
                    End If
                Next

                If m_strFooter.Length > 0 Then
                    m_strFooter = "[" & Left(m_strFooter, m_strFooter.Length - 1) & "]"
                End If

                m_strFooterTotalSel = "function DoSelTotal(){var strTotal="""";" & strCmd & _
                    "var strIdxs=obj.getSelectedRows();for(i=1;i<=SeperateGetCount(strIdxs);i++){" & _
                    strSel & "}" & strFun & "}"

                ' Shift- and Ctrl-click handlers recompute the selection totals, and the footer is
                ' made taller and wrapping for the two-line text, only when such columns exist.
                If bHaveSel Then
                    m_strFooterTotalSel = m_strFooterTotalSel & "obj.onRowShiftClicked=function(){DoSelTotal();};obj.onRowCtrlClicked=function(){DoSelTotal();};" & "obj.setFooterHeight(30);obj.getFooterTemplate().setClass('text','wrap'); "
                End If

            End If

        Catch ex As Exception
            G_WriteDebug("GetParaStringFooter", "FormIdx=" & m_lFormListIndex.ToString() & "--" & ErrorToString())
        End Try
    End Sub

    ''' <summary>
    ''' Comma-separated quoted captions in field order, such as "Name","Qty", with the trailing
    ''' comma removed.
    ''' </summary>
    Private Function GetParaStringCaption() As String
        Dim idx As Integer
        Dim ls As String

        ls = ""
        For idx = 0 To m_ArrFields.Count - 1
            ls = ls & """" & Me.Fields(idx).CurrentCaption & ""","
        Next idx

        If Len(ls) > 0 Then ls = Left$(ls, Len(ls) - 1)

        GetParaStringCaption = ls
    End Function

    ''' <summary>
    ''' Builds Caption[Width/Align] entries where Align is 0 for char and maintain fields, 1 for
    ''' numbers and 2 for ID, date and constant fields; for example Name[1200/0],Qty[900/1].
    ''' </summary>
    Private Function GetParaStringMyView() As String
        Dim idx As Integer
        Dim ls As String

        ls = ""
        For idx = 0 To m_ArrFields.Count - 1
            ls = ls & Me.Fields(idx).CurrentCaption
            ls = ls & "[" & CInt(Me.Fields(idx).Width) & "" & "/"
            Select Case Me.Fields(idx).DataType
                Case SysFieldTypeConstants.FieldMaintain, SysFieldTypeConstants.FieldChar
                    ls = ls & "0" & "],"
                Case SysFieldTypeConstants.FieldID, SysFieldTypeConstants.FieldDate, SysFieldTypeConstants.FieldConst
                    ls = ls & "2" & "],"
                Case SysFieldTypeConstants.FieldNumber
                    ls = ls & "1" & "],"
                Case Else
            End Select
        Next idx

        If Len(ls) > 0 Then ls = Left$(ls, Len(ls) - 1)

        GetParaStringMyView = ls
    End Function

    ''' <summary>
    ''' Quoted field names per column. Without the table, the alias wins over BaseField. With the
    ''' table, maintain fields use BaseRename and others BaseTable, falling back to the alias or
    ''' BaseField when that prefix is empty; BaseTable T with BaseField a gives "T.a".
    ''' </summary>
    Private Function GetParaStringField(ByVal bWithTable As Boolean) As String
        Dim idx As Integer
        Dim ls As String
        Dim ltb As String

        ls = ""
        If bWithTable = False Then
            For idx = 0 To m_ArrFields.Count - 1
                If Fields(idx).FieldNameAS.Length = 0 Then
                    ls = ls & """" & Fields(idx).BaseField & ""","
                Else
                    ls = ls & """" & Fields(idx).FieldNameAS & ""","
                End If
            Next idx
        Else
            For idx = 0 To m_ArrFields.Count - 1
                If Not Me.Fields(idx).DataType = SysFieldTypeConstants.FieldMaintain Then
                    ltb = Fields(idx).BaseTable
                Else
                    ltb = Fields(idx).BaseRename
                End If
                If Len(ltb) > 0 Then
                    ls = ls & """" & ltb & "." & Fields(idx).BaseField & ""","
                Else
                    If Fields(idx).FieldNameAS.Length = 0 Then
                        ls = ls & """" & Fields(idx).BaseField & ""","
                    Else
                        ls = ls & """" & Fields(idx).FieldNameAS & ""","
                    End If
                End If
            Next idx
        End If

        If Len(ls) > 0 Then ls = Left$(ls, Len(ls) - 1)

        GetParaStringField = ls
    End Function

    ''' <summary>
    ''' Loads the form, builds its SQL with the extra condition, runs it and appends a Recordset
    ''' element with one Row per record and a RowsCount attribute to oXML. Returns True on success.
    ''' An unloadable form or an error returns False, and errors are logged with user, form and SQL.
    ''' </summary>
    Public Function GetXMLList(ByVal lListIndex As Integer, ByVal strAttSQL As String, ByRef oXML As XmlDocument, Optional ByVal lMaxRow As Integer = 0, Optional ByVal bWithQryPrv As Boolean = True) As Boolean
        Dim rs As New Recordset
        Dim lRow As Integer
        lRow = 0
        On Error GoTo L0
        CheckUserData()

        GetXMLList = False

        Dim strEle As XmlElement
        Dim strAttr As XmlAttribute
        Dim strSql As String

        If LoadFormList(lListIndex) = True Then
            strEle = oXML.CreateElement("Recordset")
            strSql = GetSQLList(bWithQryPrv)
            strSql = FC_AddSQLString(strSql, strAttSQL)
            ' The whole statement is upper-cased before ConvertAppSetSQL, string literals
            ' included.
            strSql = ConvertAppSetSQL(oUserData, UCase(strSql))
            ' A positive lMaxRow adds TOP n through SubPrcMaxRow.
            strSql = SubPrcMaxRow(strSql, lMaxRow)
            rs.CursorLocation = CursorLocationEnum.adUseServer
            ' A static cursor gives a usable RecordCount and lets GetParaStringFooter rewind with
            ' MoveFirst.
            rs.Open(strSql, G_objService.DBConnection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
            lRow = rs.RecordCount
            m_lRowCount = lRow

            WritToXML(True, rs, oXML, strEle, 0, 0, 0)
            ' Footer totals are computed while the recordset is still open; they feed
            ' GetParaString(102) and (104).
            GetParaStringFooter(rs)
            rs.Close()
            strAttr = oXML.CreateAttribute("RowsCount")
            strAttr.Value = Trim(lRow)
            strEle.Attributes.SetNamedItem(strAttr)
            oXML.AppendChild(strEle)
            Return True
        End If
        Exit Function
L0:
        G_WriteDebug("GetXMLList", "(" & oUserData.G_strUserNo & ")" & lListIndex.ToString() & "--" & strSql & "---" & Err.Description)
    End Function

    ''' <summary>
    ''' Same flow, but the rows are streamed into an XML string by the XmlWriter overload, which
    ''' also stores the row count in m_lRowCount. Returns an empty string when the form cannot be
    ''' loaded or on error.
    ''' </summary>
    Public Function GetXMLList(ByVal lListIndex As Integer, ByVal strAttSQL As String, Optional ByVal lMaxRow As Integer = 0, Optional ByVal bWithQryPrv As Boolean = True) As String
        Dim rs As New Recordset
        Dim strXML As String
        Dim strSql As String = ""

        strXML = ""
        Try
            CheckUserData()

            GetXMLList = False
            If LoadFormList(lListIndex) = True Then
                strSql = GetSQLList(bWithQryPrv)
                strSql = FC_AddSQLString(strSql, strAttSQL)
                strSql = ConvertAppSetSQL(oUserData, UCase(strSql))
                strSql = SubPrcMaxRow(strSql, lMaxRow)
                rs.CursorLocation = CursorLocationEnum.adUseServer
                rs.Open(strSql, G_objService.DBConnection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
                strXML = WritToXML(True, rs, 0, 0, m_lRowCount)
                GetParaStringFooter(rs)
                rs.Close()
            End If
            GetXMLList = strXML
        Catch ex As Exception
            G_WriteDebug("GetXMLList", "(" & oUserData.G_strUserNo & ")" & lListIndex.ToString() & "--" & strSql & "---" & Err.Description)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Without detail, runs only the shape's master SELECT into a DataTable and writes it through
    ''' MakeToXML. With detail, runs the SHAPE command from GetSQLShape and writes each master row
    ''' with its child rows. In both cases %QRYSQL% in the SQL is replaced by strAttSQL formatted by
    ''' SB_FormatSQLString. Returns True once the XML is written.
    ''' </summary>
    Public Function GetXMLShape(ByVal bWithDetail As Boolean, ByVal lShpIdx As Integer, ByVal strAttSQL As String, ByRef oXML As XmlDocument) As Boolean
        Dim rstSel As DataTable = New DataTable

        Dim lField As Integer
        Dim iShapeType As Integer

        lField = 0

        CheckUserData()

        GetXMLShape = False

        Dim strSql As String
        Dim strTotalCols As String
        Dim ShpTableSubTypes As String
        strTotalCols = ""

        If bWithDetail = False Then
            strSql = GetMasterSelectSQL(lShpIdx, strAttSQL)
            strSql = strSql.Replace("%QRYSQL%", G_objService.SB_FormatSQLString(strAttSQL))
            strTotalCols = m_strTotalCols

            If Len(strSql) > 0 Then
                Dim rs As ADODB.Recordset
                Dim lCol As Integer
                rs = G_objService.DB_ExecSelectSQL(strSql, False)

                ' Date-typed columns become DateTime columns and all others strings, named C plus
                ' the column index.
                For lCol = 0 To rs.Fields.Count - 1
                    Select Case rs.Fields(lCol).Type
                        Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTime
                            rstSel.Columns.Add("C" & lCol, System.Type.GetType("System.DateTime"))
                        Case Else
                            rstSel.Columns.Add("C" & lCol, System.Type.GetType("System.String"))
                    End Select
                Next

                ' No total columns and base column 0, so rows are copied straight into the table.
                MakeRsToTable(rstSel, rs, "", 0, False)

                MakeToXML(oXML, rstSel, strTotalCols, False, -1, -1, 1)

                Return True
            End If
        Else
            strSql = GetSQLShape(lShpIdx, strAttSQL)
            strSql = strSql.Replace("%QRYSQL%", G_objService.SB_FormatSQLString(strAttSQL))
            ' Read after GetSQLShape, which has just set these from the shape row and the sub form
            ' header.
            strTotalCols = m_strTotalCols
            ShpTableSubTypes = m_strSubTemp
            iShapeType = m_lShpType
            If Len(strSql) > 0 Then
                lField = WritToXMLShapeNewNew(strSql, oXML, strTotalCols, iShapeType, ShpTableSubTypes)
                ' WritToXMLShapeNewNew returns 0 on success and -1 on error.
                GetXMLShape = (lField = 0)
            End If
        End If
    End Function


    ''' <summary>
    ''' Runs caller-supplied SQL, upper-cased and expanded by ConvertAppSetSQL, and appends a
    ''' Recordset element to oXML. Rows are written only when lMaxRow is 0 or exceeds the row count;
    ''' otherwise no rows are written and RowsCount is 0, for example lMaxRow 50 against 200 rows.
    ''' Cells are converted with the loaded field at each column index. Errors are not caught here.
    ''' </summary>
    Public Function GetXMLSQL(ByVal strSQL As String, ByRef oXML As XmlDocument, Optional ByVal lMaxRow As Integer = 0) As Boolean
        Dim rs As New Recordset
        Dim lRow As Integer = 0
        CheckUserData()

        GetXMLSQL = False

        Dim strEle As XmlElement
        Dim strAttr As XmlAttribute

        strEle = oXML.CreateElement("Recordset")
        strSQL = ConvertAppSetSQL(oUserData, UCase(strSQL))
        rs.CursorLocation = CursorLocationEnum.adUseServer
        rs.Open(strSQL, G_objService.DBConnection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        lRow = rs.RecordCount
        m_lRowCount = lRow

        If lMaxRow = 0 Or lMaxRow > lRow Then
            WritToXML(True, rs, oXML, strEle, 0, 0, lMaxRow)
        Else
            lRow = 0
        End If
        rs.Close()

        strAttr = oXML.CreateAttribute("RowsCount")
        strAttr.Value = Trim(lRow)
        strEle.Attributes.SetNamedItem(strAttr)
        oXML.AppendChild(strEle)

        Return True
    End Function

    ''' <summary>
    ''' Turns column lCol of the current row into display text by the type of field lCol. Text,
    ''' maintain and ID values are trimmed; constants map through DBSys_ConvertConst with the user's
    ''' language and base currency. Columns beyond the field list and unlisted types give an empty
    ''' string.
    ''' </summary>
    Private Function MyConvertValue(ByRef rs As Recordset, ByVal lCol As Integer) As String
        MyConvertValue = ""

        If lCol >= m_ArrFields.Count Then Exit Function
        Select Case m_ArrFields(lCol).DataType
            Case SysFieldTypeConstants.FieldChar, SysFieldTypeConstants.FieldMaintain, SysFieldTypeConstants.FieldID
                MyConvertValue = DBCvt_MyTrim(rs.Fields(lCol).Value)
            Case SysFieldTypeConstants.FieldConst
                MyConvertValue = DBSys_ConvertConst(oUserData.G_lLanguage, False, m_ArrFields(lCol).MstTypeIndex, DBCvt_MyVal(rs.Fields(lCol).Value), oUserData.G_lBaseCurrType)
            Case SysFieldTypeConstants.FieldDate
                ' Subtypes 120 to 122 were already formatted by the SQL functions, so only other
                ' dates go through DBCvt_ShowDate.
                If Not m_ArrFields(lCol).SubTypeIndex = 120 And
                Not m_ArrFields(lCol).SubTypeIndex = 121 And
                Not m_ArrFields(lCol).SubTypeIndex = 122 Then
                    MyConvertValue = DBCvt_ShowDate(DBCvt_MyDate(rs.Fields(lCol).Value))
                Else
                    MyConvertValue = DBCvt_MyTrim(rs.Fields(lCol).Value)
                End If
            Case SysFieldTypeConstants.FieldNumber
                ' A zero value shows as 0 when system setting 10108 is positive, otherwise as an
                ' empty cell; 1234.5 with FormatText 0.00 gives 1234.50.
                If Not DBCvt_MyVal(rs.Fields(lCol).Value) = 0 Then
                    If Not m_ArrFields(lCol).FormatText = "" Then
                        MyConvertValue = Format(DBCvt_MyVal(rs.Fields(lCol).Value), m_ArrFields(lCol).FormatText)
                    Else
                        MyConvertValue = DBCvt_MyTrim(rs.Fields(lCol).Value)
                    End If
                Else
                    If DBCvt_MyVal(DBSys_GetSystemSetMemory(10108)) > 0 Then
                        MyConvertValue = "0"
                    Else
                        MyConvertValue = ""
                    End If
                End If
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Appends one Row element per record to oRoot: an id attribute from column 0, an empty C0
    ''' child when lBaseColCount is positive, then one CL child per column. Returns the number of
    ''' rows written; errors are logged with the current column index.
    ''' </summary>
    Private Function WritToXML(ByVal bConvert As Boolean, ByVal rs As ADODB.Recordset, ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal lBaseRowCount As Integer, ByVal lBaseColCount As Integer, Optional ByVal lMaxRow As Integer = 0) As Integer
        On Error GoTo L0
        Dim lIdx, lRow, lCol As Integer
        lRow = 0
        While Not rs.EOF
            lRow = lRow + 1
            Dim oCol As XmlElement
            Dim oRow As XmlElement
            oRow = oXML.CreateElement("Row")

            Dim oAttrid As XmlAttribute

            oAttrid = oXML.CreateAttribute("id")
            oAttrid.Value = DBCvt_MyTrim(rs.Fields(0).Value)
            oRow.Attributes.Append(oAttrid)

            If lBaseColCount > 0 Then
                oCol = oXML.CreateElement("C0")
                oCol.InnerText = ""
                oRow.AppendChild(oCol)
            End If
            For lCol = 0 To rs.Fields.Count - 1
                oCol = oXML.CreateElement("CL")
                If bConvert Then
                    oCol.InnerText = MyConvertValue(rs, lCol)
                Else
                    oCol.InnerText = DBCvt_MyTrim(rs.Fields(lCol).Value)
                End If
                oRow.AppendChild(oCol)
            Next lCol
            oRoot.AppendChild(oRow)
            ' Checked before MoveNext, so lMaxRow 2 writes exactly two rows and leaves the cursor
            ' on the second.
            If lMaxRow > 0 And lRow >= lMaxRow Then Exit While
            rs.MoveNext()
        End While
        WritToXML = lRow
        Exit Function
L0:
        G_WriteDebug("WritToXML", ErrorToString() & "**" & Convert.ToString(lIdx) & "**" & CType(Convert.ToString(lCol), Double))
    End Function

    ''' <summary>
    ''' XmlWriter version of the same layout, producing a string without declaration or indentation.
    ''' RowsCount is written as -9999 and patched afterwards because the count is known only after
    ''' the loop; three rows give RowsCount="3". lRetRowCount receives the count, or -1 with an
    ''' empty string on error.
    ''' </summary>
    Private Function WritToXML(ByVal bConvert As Boolean, ByVal rs As Recordset, ByVal lBaseRowCount As Integer, ByVal lBaseColCount As Integer, ByRef lRetRowCount As Integer, Optional ByVal lMaxRow As Integer = 0) As String
        Dim lIdx, lCol, lRow As Integer
        Dim sb As New StringBuilder("")
        Dim xwsettings As New XmlWriterSettings
        xwsettings.OmitXmlDeclaration = True
        xwsettings.Indent = False
        xwsettings.NewLineOnAttributes = False

        Try
            Using xw As XmlWriter = XmlWriter.Create(sb, xwsettings)
                xw.WriteStartDocument()
                xw.WriteStartElement("Recordset")
                xw.WriteStartAttribute("RowsCount") : xw.WriteValue(-9999) : xw.WriteEndAttribute()

                lRow = 0
                If Not rs.EOF Then
                    While Not rs.EOF
                        lRow = lRow + 1
                        xw.WriteStartElement("Row")
                        xw.WriteStartAttribute("id") : xw.WriteValue(DBCvt_MyTrim(rs.Fields(0).Value)) : xw.WriteEndAttribute()
                        If lBaseColCount > 0 Then
                            xw.WriteStartElement("C0")
                            xw.WriteEndElement()
                        End If
                        For lCol = 0 To rs.Fields.Count - 1
                            xw.WriteStartElement("CL")
                            If bConvert Then
                                xw.WriteValue(MyConvertValue(rs, lCol))
                            Else
                                xw.WriteValue(DBCvt_MyTrim(rs.Fields(lCol).Value))
                            End If
                            xw.WriteEndElement()
                        Next lCol
                        xw.WriteEndElement()
                        If lMaxRow > 0 And lRow >= lMaxRow Then Exit While
                        rs.MoveNext()
                    End While
                Else
                    ' An empty recordset leaves the text xxxx inside Recordset, and RowsCount
                    ' becomes 0.
                    xw.WriteValue("xxxx")
                End If

                xw.WriteEndElement()
                xw.WriteEndDocument()
                xw.Flush()
            End Using

            ' The replace runs after the writer is flushed and disposed, so the StringBuilder
            ' holds the complete document.
            sb.Replace("RowsCount=""-9999""", "RowsCount=""" + lRow.ToString() + """")

            lRetRowCount = lRow
            WritToXML = sb.ToString()
        Catch ex As Exception
            G_WriteDebug("WritToXML", ErrorToString() & "**" & Convert.ToString(lIdx) & "**" & CType(Convert.ToString(lCol), Double))
            lRetRowCount = -1
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns the shape's MstSelectSQL combined with strAttSQL and sets m_strTotalCols from the
    ''' same row; an index of 0 or less or a missing row gives an empty string.
    ''' </summary>
    Private Function GetMasterSelectSQL(ByVal lShpIdx As Integer, ByVal strAttSQL As String) As String
        Dim rsMaster As Recordset
        Dim strSql As String = ""
        If lShpIdx > 0 Then
            rsMaster = G_objService.DB_ExecSelectSQL("Select * from SysShpForm Where ShapeFormIndex=" & Convert.ToString(lShpIdx), False)
            If rsMaster.EOF Then Return ""
            strSql = FC_AddSQLString(DBCvt_MyTrim(rsMaster.Fields("MstSelectSQL").Value), strAttSQL)
            m_strTotalCols = DBCvt_MyTrim(rsMaster.Fields("TotalCols").Value)
            GetMasterSelectSQL = strSql
        Else
            GetMasterSelectSQL = ""
        End If
    End Function

    ''' <summary>
    ''' Flattens a SHAPE result into one DataTable: each master row is followed by its child rows,
    ''' read from the chapter field by MakeRsToTable at base column 1. The column count is the
    ''' larger of child fields plus one and master fields, so 5 master and 6 child fields give C0 to
    ''' C6. Master field 0 goes to column 0 and master fields 1 to Count-3 shift one column right,
    ''' leaving column 1 empty; the last two master fields are not copied.
    ''' </summary>
    Public Function WritToXMLShapeNew(ByVal strSQL As String, ByRef oXML As XmlDocument, ByVal strTotalCols As String, ByVal lShpFormType As Integer, ByVal strSubTotalCols As String) As Integer
        Dim oData As DataTable = New DataTable
        Dim i As Integer
        Dim j As Integer
        Dim colCount As Integer
        CheckUserData()
        Try
            Dim oRs As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not oRs.EOF Then
                ' Column types come from the first master row and its chapter, and the same layout
                ' serves every master row.
                Dim rs As Recordset = oRs.Fields("chapter").Value
                If rs.Fields.Count + 1 > oRs.Fields.Count Then
                    colCount = rs.Fields.Count + 1
                Else
                    colCount = oRs.Fields.Count
                End If

                For i = 0 To colCount - 1
                    If i < oRs.Fields.Count Then
                        Select Case oRs.Fields(i).Type
                            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTime
                                oData.Columns.Add("C" & i, System.Type.GetType("System.DateTime"))
                            Case Else
                                oData.Columns.Add("C" & i, System.Type.GetType("System.String"))
                        End Select
                    Else
                        oData.Columns.Add("C" & i, System.Type.GetType("System.String"))
                    End If
                Next i
                While Not oRs.EOF
                    Dim dr As DataRow
                    dr = oData.NewRow()
                    dr.Item(0) = DBCvt_MyTrim(oRs.Fields(0).Value)
                    For j = 1 To oRs.Fields.Count - 3
                        dr.Item(j + 1) = DBCvt_MyTrim(oRs.Fields(j).Value)
                    Next j
                    oData.Rows.Add(dr)
                    rs = oRs.Fields("chapter").Value
                    MakeRsToTable(oData, rs, strSubTotalCols, 1, True)
                    oRs.MoveNext()
                End While

            End If

            MakeToXML(oXML, oData, strTotalCols, False, -1, -1, 2)
            Return 0
        Catch ex As Exception
            G_WriteDebug("WritToXMLShapeNew", Err.Description & "****" & strSQL)
        End Try
    End Function

    ''' <summary>
    ''' Same flattening, but master fields 0 to Count-3 keep their indexes and child rows start at
    ''' column 0 through MakeRsToTableAndCvtConst, which formats each child value with the loaded
    ''' field list. That list is the sub form loaded by GetSQLShape, so the detail columns line up
    ''' with m_ArrFields.
    ''' </summary>
    Public Function WritToXMLShapeNewNew(ByVal strSQL As String, ByRef oXML As XmlDocument, ByVal strTotalCols As String, ByVal lShpFormType As Integer, ByVal strSubTotalCols As String) As Integer
        Dim oData As DataTable = New DataTable
        Dim i As Integer
        Dim j As Integer
        Dim colCount As Integer
        CheckUserData()
        Try
            Dim oRs As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not oRs.EOF Then
                Dim rs As Recordset = oRs.Fields("chapter").Value
                If rs.Fields.Count + 1 > oRs.Fields.Count Then
                    colCount = rs.Fields.Count + 1
                Else
                    colCount = oRs.Fields.Count
                End If

                For i = 0 To colCount - 1
                    If i < oRs.Fields.Count Then
                        Select Case oRs.Fields(i).Type
                            Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTime
                                oData.Columns.Add("C" & i, System.Type.GetType("System.DateTime"))
                            Case Else
                                oData.Columns.Add("C" & i, System.Type.GetType("System.String"))
                        End Select
                    Else
                        oData.Columns.Add("C" & i, System.Type.GetType("System.String"))
                    End If
                Next i
                While Not oRs.EOF
                    Dim dr As DataRow
                    dr = oData.NewRow()
                    ' The last two master fields are not copied into the row.
                    For j = 0 To oRs.Fields.Count - 3
                        dr.Item(j) = DBCvt_MyTrim(oRs.Fields(j).Value)
                    Next j
                    oData.Rows.Add(dr)
                    rs = oRs.Fields("chapter").Value
                    Me.MakeRsToTableAndCvtConst(oData, rs, strSubTotalCols, 0, True)
                    oRs.MoveNext()
                End While

            End If

            MakeToXML(oXML, oData, strTotalCols, False, -1, -1, 2)
            Return 0
        Catch ex As Exception
            G_WriteDebug("WritToXMLShapeNew", Err.Description & "****" & strSQL)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Fills oDataTable with the list query's rows. The form is loaded only when no fields are
    ''' present, so an already loaded form is reused whatever lListIndex says. Columns are C0 to Cn,
    ''' or the upper-cased alias or BaseField when bEditGrid is True. Any error is logged and
    ''' returns False.
    ''' </summary>
    Public Function GetDataTableList(ByVal lListIndex As Integer, ByVal strAttSQL As String, ByRef oDataTable As DataTable, Optional ByVal lMaxRow As Integer = 0, Optional bEditGrid As Boolean = False) As Boolean
        Dim rs As New Recordset
        Dim lRow As Integer
        Dim lField As Integer
        lRow = 0
        On Error GoTo L1
        CheckUserData()

        GetDataTableList = False

        If m_ArrFields.Count < 1 Then
            LoadFormList(lListIndex)
        End If

        Dim strSql As String
        strSql = GetSQLList()
        strSql = FC_AddSQLString(strSql, strAttSQL)
        strSql = ConvertAppSetSQL(oUserData, UCase(strSql))
        rs.CursorLocation = CursorLocationEnum.adUseServer
        rs.Open(strSql, G_objService.DBConnection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)

        Dim lField1 As SysFormField
        Dim strFN As String
        ' Each result column indexes m_ArrFields by the same number, so every column needs a
        ' matching field.
        For lField = 0 To rs.Fields.Count - 1
            lField1 = m_ArrFields(lField)
            If lField1.FieldNameAS.Length = 0 Then
                strFN = lField1.BaseField.ToUpper()
            Else
                strFN = lField1.FieldNameAS.ToUpper()
            End If
            Select Case rs.Fields(lField).Type
                Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTime
                    If bEditGrid = False Then
                        oDataTable.Columns.Add("C" & lField, System.Type.GetType("System.DateTime"))
                    Else
                        oDataTable.Columns.Add(strFN, System.Type.GetType("System.DateTime"))
                    End If
                Case Else
                    If bEditGrid = False Then
                        oDataTable.Columns.Add("C" & lField, System.Type.GetType("System.String"))
                    Else
                        oDataTable.Columns.Add(strFN, System.Type.GetType("System.String"))
                    End If
            End Select
        Next

        MakeRsToTable(oDataTable, rs, "", 0, False)

        ' Outside edit mode, constant fields are replaced by their display text after filling;
        ' edit grids keep the raw values.
        If bEditGrid = False Then
            Dim lRowIdx As Integer
            For lField = 0 To rs.Fields.Count - 1
                If m_ArrFields(lField).DataType = SysFieldTypeConstants.FieldConst Then
                    For lRowIdx = 0 To oDataTable.Rows.Count - 1
                        oDataTable.Rows(lRowIdx).Item(lField) = DBSys_ConvertConst(oUserData.G_lLanguage, False, m_ArrFields(lField).MstTypeIndex, DBCvt_MyVal(oDataTable.Rows(lRowIdx).Item(lField)), oUserData.G_lBaseCurrType)
                    Next lRowIdx
                End If
            Next lField
        End If

        rs.Close()
        Return True
L1:
        G_WriteDebug("GetDataTableList", Err.Description)
        Return False
    End Function


    ''' <summary>
    ''' Copies the session values from the service's LG_GetParaInt and LG_GetParaStr slots into
    ''' oUserData: language, user and department numbers, base currency, privilege ID and further
    ''' privilege settings. Most public methods call it first so the values follow the current
    ''' session; before SetService it does nothing.
    ''' </summary>
    Private Sub CheckUserData()
        If G_objService Is Nothing Then
            Return
        End If
        oUserData.G_lLanguage = G_objService.LG_GetParaInt(100)
        oUserData.G_strUserNo = G_objService.LG_GetParaStr(101)
        oUserData.G_strUserDepNo = G_objService.LG_GetParaStr(100)
        oUserData.G_strUserDepPortNo = G_objService.LG_GetParaStr(102)
        oUserData.G_strDepCompanyNo = G_objService.LG_GetParaStr(103)
        oUserData.G_strUserCompanyNo = G_objService.LG_GetParaStr(104)
        oUserData.G_strUserFlowCode = G_objService.LG_GetParaStr(105)
        oUserData.G_strClassNo = G_objService.LG_GetParaStr(106)
        oUserData.G_strContactNo = G_objService.LG_GetParaStr(107)
        oUserData.G_strUserDepStdCode = G_objService.LG_GetParaStr(108)
        oUserData.G_strUserDepStdCode = G_objService.LG_GetParaStr(109)
        oUserData.G_strUserWareHouseNo = G_objService.LG_GetParaStr(110)
        oUserData.G_strSectionNo = G_objService.LG_GetParaStr(111)
        oUserData.G_strSwitchDepNo = G_objService.LG_GetParaStr(112)
        oUserData.G_strTMSSiteNo = G_objService.LG_GetParaStr(113)
        oUserData.G_strDBHWIKeyCode = G_objService.LG_GetParaStr(120)
        oUserData.G_lBaseCurrType = G_objService.LG_GetParaInt(101)
        oUserData.G_lParalelType = G_objService.LG_GetParaInt(120)
        oUserData.G_strDBHWNCCode = G_objService.LG_GetParaStr(121)
        oUserData.G_lPreviligeID = G_objService.LG_GetParaInt(1000)
        oUserData.G_lPrvDoc = G_objService.LG_GetParaInt(1500)
        oUserData.G_lPrvMsg = G_objService.LG_GetParaInt(1501)
        oUserData.G_lPrvStatusOBL = G_objService.LG_GetParaInt(1502)
        oUserData.G_lPrvObjType = G_objService.LG_GetParaInt(1503)
        oUserData.G_lLockType = G_objService.LG_GetParaInt(1504)
        oUserData.G_lAppType = G_objService.LG_GetParaInt(200)
    End Sub

    ''' <summary>
    ''' Appends every remaining record of rs to oData starting at column lBaseCol and returns how
    ''' many rows came from rs. With bChkCol, date and timestamp columns become DBCvt_ShowDate text
    ''' or DBNull, and other columns go through ConvertValue by their own index; without it, values
    ''' are only trimmed.
    ''' </summary>
    Public Function MakeRsToTableAndCvtConst(ByRef oData As DataTable, ByRef rs As ADODB.Recordset, ByVal strTotalCols As String, ByVal lBaseCol As Integer, Optional ByVal bChkCol As Boolean = False) As Integer
        Dim lRow As Integer = 0
        Dim lCol As Integer
        Dim lSubRow As Integer
        Dim dr As DataRow

        While Not rs.EOF
            lRow = lRow + 1
            dr = oData.NewRow()
            For lCol = 0 To rs.Fields.Count - 1
                If bChkCol = False Then
                    dr.Item(lCol + lBaseCol) = DBCvt_MyTrim(rs.Fields(lCol).Value)
                Else
                    Select Case rs.Fields(lCol).Type
                        Case DataTypeEnum.adDate, DataTypeEnum.adDBDate, DataTypeEnum.adDBTime, DataTypeEnum.adDBTimeStamp
                            If IsDBNull(rs.Fields(lCol).Value) Then
                                dr.Item(lCol + lBaseCol) = DBNull.Value
                            Else
                                dr.Item(lCol + lBaseCol) = DBCvt_ShowDate(CDate(rs.Fields(lCol).Value))
                            End If
                        Case Else
                            dr.Item(lCol + lBaseCol) = ConvertValue(rs, lCol)
                    End Select
                End If
            Next lCol
            oData.Rows.Add(dr)
            rs.MoveNext()
        End While

        ' When total columns are given, a SubTotal row follows: column 1 holds the label and each
        ' listed column the sum over the rows just added, counted back from the end of the table.
        ' Three child rows holding 1, 2 and 3 in column 4 with strTotalCols 4 give 6.
        If Len(strTotalCols) > 0 Then
            Dim cTotal As Double
            Dim lItemCol As Integer
            cTotal = 0
            dr = oData.NewRow()
            dr.Item(1) = "SubTotal"
            For lCol = 1 To FC_SeperateGetCount(strTotalCols, ",")
                cTotal = 0
                lItemCol = Convert.ToInt32(FC_SeperateGetItem(strTotalCols, lCol, ","))
                For lSubRow = 0 To lRow - 1
                    cTotal = cTotal + DBCvt_MyVal(oData.Rows(oData.Rows.Count - 1 - lSubRow).Item(lItemCol))
                Next lSubRow
                dr.Item(lItemCol) = cTotal
            Next lCol
            oData.Rows.Add(dr)
        End If

        MakeRsToTableAndCvtConst = lRow

    End Function

    ''' <summary>
    ''' Inserts TOP n after a leading SELECT matched in any case; other statements, and any lMaxRow
    ''' of 0 or less, pass through, trimmed only when lMaxRow is positive. select a from t with 10
    ''' gives select TOP 10  a from t.
    ''' </summary>
    Private Function SubPrcMaxRow(ByVal strSQL As String, ByVal lMaxRow As Integer) As String
        If lMaxRow > 0 Then
            strSQL = strSQL.Trim()
            If (Left(strSQL, 6).ToUpper() = "SELECT") Then
                Return (strSQL.Insert(6, " TOP " & CStr(lMaxRow) & " "))
            End If
        End If
        Return strSQL
    End Function

End Class
