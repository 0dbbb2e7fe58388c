' Keeps in-memory copies of four configuration tables (system settings, captions, constants and
' master-data definitions) and answers lookups from them. InitArrayFrmDB must succeed first: until
' then the dictionaries are empty and the constant table is Nothing, so every getter returns "".
' The text lookups share SubRowLangText, which picks the column for the requested language and
' falls back to the "0" column when that column is missing or blank. A failed reload keeps the
' previous caches, because new data is swapped in only after all four queries have succeeded.
Option Explicit On
Option Strict Off

Imports System.Data.SqlClient

''' <summary>
''' 系统全局数组(G_Array): SystemSet 设定值、SysCaption 标题、SysConst 常量、SysMT 基础资料定义的内存缓存,
''' InitArrayFrmDB 从数据库(DB.Config 的 ConnStringNet)读入
''' </summary>
Public Class SysArray
    ''' <summary>
    ''' Keyed by SetIndex, holding the trimmed SetValue text.
    ''' </summary>
    Private m_oSysSet As New Dictionary(Of Integer, String)
    Private m_oCaption As New Dictionary(Of Integer, DataRow)
    ''' <summary>
    ''' Kept as a table rather than a dictionary because constants are looked up by ListIdx or
    ''' ConvertIdx, and each index holds many rows.
    ''' </summary>
    Private m_oConst As DataTable = Nothing
    Private m_oMT As New Dictionary(Of Integer, DataRow)
    Private m_bLoaded As Boolean = False

    ''' <summary>
    ''' 从数据库读入全部缓存; bReload=False 时已读过则不再读
    ''' </summary>
    Public Function InitArrayFrmDB(ByVal bReload As Boolean, Optional ByVal lType As Integer = 0) As Boolean
        ' Example: a second call with bReload False returns True at once without touching the
        ' database, while bReload True always re-reads.
        If m_bLoaded And Not bReload Then Return True
        Using oDB As SqlConnection = SubGetConnNet(SysDB_ConnString(100))
            Try
                ' Built in locals and assigned to the fields only at the end, so an exception
                ' halfway through leaves the old caches and m_bLoaded as they were.
                Dim oSysSet As New Dictionary(Of Integer, String)
                Dim oCaption As New Dictionary(Of Integer, DataRow)
                Dim oMT As New Dictionary(Of Integer, DataRow)
                For Each oRow As DataRow In SubGetTable(oDB, "Select SetIndex,SetValue From SystemSet").Rows
                    ' A repeated SetIndex keeps the last row read, since the indexer overwrites
                    ' instead of throwing as Add would.
                    oSysSet(CInt(DBCvt_MyVal(oRow("SetIndex")))) = DBCvt_MyTrim(oRow("SetValue"))
                Next
                For Each oRow As DataRow In SubGetTable(oDB, "Select * From SysCaption").Rows
                    oCaption(CInt(DBCvt_MyVal(oRow("CaptionIndex")))) = oRow
                Next
                For Each oRow As DataRow In SubGetTable(oDB, "Select * From SysMT").Rows
                    oMT(CInt(DBCvt_MyVal(oRow("MTIndex")))) = oRow
                Next
                m_oConst = SubGetTable(oDB, "Select ConvertIdx,ListIdx,OrderIdx,ConstValue,ValidFlag,Language0,Language1,Language2 From SysConst Order By OrderIdx,ConstValue")
                m_oSysSet = oSysSet
                m_oCaption = oCaption
                m_oMT = oMT
                m_bLoaded = True
                Return True
            Catch ex As Exception
                ' Errors are logged and reported as False, so callers never see an exception.
                G_WriteDebug("InitArrayFrmDB", ex.Message)
                Return False
            Finally
                If Not oDB Is Nothing Then oDB.Close()
            End Try
        End Using
    End Function

    Public Function GetSystemSet(ByVal lSysIdx As Integer) As String
        Dim strValue As String = ""
        ' A missing index gives "" rather than an exception.
        If Not m_oSysSet.TryGetValue(lSysIdx, strValue) Then strValue = ""
        Return strValue
    End Function

    ''' <summary>
    ''' 标题: Caption0..Caption4 按语言, 该语言为空时用 Caption0
    ''' </summary>
    Public Function GetFieldCaption(ByVal lLanguage As Integer, ByVal lCapIdx As Integer) As String
        Return SubGetLangText(m_oCaption, lCapIdx, "Caption", lLanguage)
    End Function

    ''' <summary>
    ''' 标题说明(提示): CapDesc0..CapDesc4 按语言
    ''' </summary>
    Public Function GetFieldCapDesc(ByVal lLanguage As Integer, ByVal lCapIdx As Integer) As String
        Return SubGetLangText(m_oCaption, lCapIdx, "CapDesc", lLanguage)
    End Function

    ''' <summary>
    ''' 常量值转文字: bList=True 按 ListIdx, False 按 ConvertIdx 找 ConstValue, 取 Language0..2
    ''' </summary>
    Public Function ConvertConst(ByVal lLanguage As Integer, ByVal bList As Boolean, ByVal lConvertType As Integer, ByVal lConstValue As Integer) As String
        For Each oRow As DataRow In SubConstRows(bList, lConvertType)
            ' Returns the text of the first row in the group whose ConstValue matches; no match
            ' gives "".
            If CInt(DBCvt_MyVal(oRow("ConstValue"))) = lConstValue Then
                Return SubRowLangText(oRow, "Language", lLanguage)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' 一类常量的全部有效值, 以逗号分隔, 按 OrderIdx 排序
    ''' </summary>
    Public Function GetAllConst(ByVal bList As Boolean, ByVal lConstType As Integer) As String
        Dim strResult As String = ""
        For Each oRow As DataRow In SubConstRows(bList, lConstType)
            ' Rows whose ValidFlag is not 1 are left out. Example: values 3 (valid), 5 (not valid)
            ' and 7 (valid) give "3,7", and an empty group gives "".
            If DBCvt_MyVal(oRow("ValidFlag")) = 1 Then
                If strResult.Length > 0 Then strResult = strResult & ","
                strResult = strResult & CInt(DBCvt_MyVal(oRow("ConstValue"))).ToString
            End If
        Next
        Return strResult
    End Function

    ''' <summary>
    ''' 基础资料字段名: 0=表名 1=主编号 2=子编号 3=主名称 4=子名称
    ''' </summary>
    Public Function GetMTFieldName(ByVal lMTType As Integer, ByVal lFieldType As Integer, ByVal lLanguage As Integer) As String
        Dim oRow As DataRow = Nothing
        If Not m_oMT.TryGetValue(lMTType, oRow) Then Return ""
        ' Any lFieldType outside 0 to 4 returns "", as does an unknown lMTType. lLanguage is not
        ' read here.
        Select Case lFieldType
            Case 0 : Return DBCvt_MyTrim(oRow("TableName"))
            Case 1 : Return DBCvt_MyTrim(oRow("MainNo"))
            Case 2 : Return DBCvt_MyTrim(oRow("SubNo"))
            Case 3 : Return DBCvt_MyTrim(oRow("MainName"))
            Case 4 : Return DBCvt_MyTrim(oRow("SubName"))
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' 基础资料选择语句: MTSQLLan0..3 按语言, 该语言为空时用 MTSQLLan0
    ''' </summary>
    Public Function GetMTSelSQL(ByVal lMTType As Integer, ByVal lLanguage As Integer) As String
        Return SubGetLangText(m_oMT, lMTType, "MTSQLLan", lLanguage)
    End Function

    Private Function SubConstRows(ByVal bList As Boolean, ByVal lType As Integer) As DataRow()
        ' Before the first successful load there is no table, so callers get an empty row set
        ' rather than a null reference.
        If m_oConst Is Nothing Then Return New DataRow() {}
        ' Builds a filter such as "ListIdx=12". The key is an integer, so the filter text needs no
        ' quoting.
        Return m_oConst.Select(IIf(bList, "ListIdx", "ConvertIdx") & "=" & lType.ToString)
    End Function

    Private Function SubGetLangText(ByVal oDict As Dictionary(Of Integer, DataRow), ByVal lKey As Integer, ByVal strCol As String, ByVal lLanguage As Integer) As String
        Dim oRow As DataRow = Nothing
        If Not oDict.TryGetValue(lKey, oRow) Then Return ""
        Return SubRowLangText(oRow, strCol, lLanguage)
    End Function

    Private Function SubRowLangText(ByVal oRow As DataRow, ByVal strCol As String, ByVal lLanguage As Integer) As String
        Dim strText As String = ""
        ' Example: strCol "Caption" with lLanguage 2 reads Caption2. If that is blank or the
        ' column does not exist, Caption0 is used, and if Caption0 is also absent the result is
        ' "".
        If oRow.Table.Columns.Contains(strCol & lLanguage.ToString) Then strText = DBCvt_MyTrim(oRow(strCol & lLanguage.ToString))
        If strText.Length = 0 And oRow.Table.Columns.Contains(strCol & "0") Then strText = DBCvt_MyTrim(oRow(strCol & "0"))
        Return strText
    End Function

    Private Function SubGetTable(ByVal oDB As SqlConnection, ByVal strSQL As String) As DataTable
        Dim oTable As New DataTable
        ' When the connection is closed, the adapter opens it for the fill and closes it again; an
        ' open connection is left open.
        Using oAdapter As New SqlDataAdapter(strSQL, oDB)
            oAdapter.Fill(oTable)
        End Using
        Return oTable
    End Function
End Class
