' Shared helpers for the service layer: turning a date into a seconds count, copying an ADO
' recordset into a DataTable, converting loosely typed values to strings, decimals and dates with
' fallbacks instead of exceptions, and building sequential document numbers. Each number builder
' puts together a fixed prefix and the current date, then asks SB_GetNextIndex of the SysServer it
' is given for the next index among existing codes with that prefix and length. It appends that
' index, or uses it as the whole number when it is longer than a cutoff set per method. Failures
' in a builder are written with Sys_WriteDebug and rethrown, so callers still see them.
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Public Class SvcComm
    ''' <summary>
    ''' Counts whole seconds from the epoch string parsed below to the given value, with no
    ''' time-zone adjustment; the Long from DateDiff is narrowed to Integer, so differences outside
    ''' the Integer range raise an overflow error.
    ''' </summary>
    Public Shared Function DateToStamp(dtDate As DateTime) As Integer
        Dim dtStart As DateTime = "1970-01-01"
        Return DateDiff(DateInterval.Second, dtStart, dtDate)
    End Function

    ''' <summary>
    ''' Builds the columns from the field list and then copies every record. A recordset with no
    ''' records returns an empty table with no columns at all, not even the field names, and a
    ''' filled recordset is left at EOF afterwards.
    ''' </summary>
    Public Shared Function ConvertRecordsetToDataTable(rs As ADODB.Recordset) As DataTable
        Dim oTable As New DataTable
        Dim strColumnName As String
        Dim oColumn As DataColumn
        Dim oRow As DataRow
        Dim oField As ADODB.Field
        Dim oType As Type
        Dim oValue As Object
        Dim intII As Integer
        Dim intJJ As Integer

        If Not rs.EOF And Not rs.BOF Then
            oRow = Nothing
            strColumnName = String.Empty
            oType = Nothing
            rs.MoveFirst()
            For intII = 0 To rs.Fields.Count - 1
                oField = rs.Fields(intII)
                strColumnName = oField.Name
                ' Each ADO type maps to a close CLR type. Unsigned types of all widths become
                ' Integer, while time stamps, binary data, GUIDs and any unlisted type become
                ' Object, so those columns accept any value.
                Select Case oField.Type
                    Case ADODB.DataTypeEnum.adArray
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adBigInt
                        oType = GetType(Long)
                    Case ADODB.DataTypeEnum.adBinary
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adBoolean
                        oType = GetType(Boolean)
                    Case ADODB.DataTypeEnum.adBSTR
                        oType = GetType(String)
                    Case ADODB.DataTypeEnum.adChapter
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adChar
                        oType = GetType(String)
                    Case ADODB.DataTypeEnum.adCurrency
                        oType = GetType(Decimal)
                    Case ADODB.DataTypeEnum.adDate
                        oType = GetType(DateTime)
                    Case ADODB.DataTypeEnum.adDBDate
                        oType = GetType(DateTime)
                    Case ADODB.DataTypeEnum.adDBTime
                        oType = GetType(DateTime)
                    Case ADODB.DataTypeEnum.adDBTimeStamp
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adDecimal
                        oType = GetType(Decimal)
                    Case ADODB.DataTypeEnum.adDouble
                        oType = GetType(Double)
                    Case ADODB.DataTypeEnum.adEmpty
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adError
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adGUID
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adIDispatch
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adInteger
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adIUnknown
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adLongVarBinary
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adLongVarChar
                        oType = GetType(String)
                    Case ADODB.DataTypeEnum.adLongVarWChar
                        oType = GetType(String)
                    Case ADODB.DataTypeEnum.adNumeric
                        oType = GetType(Decimal)
                    Case ADODB.DataTypeEnum.adSingle
                        oType = GetType(Single)
                    Case ADODB.DataTypeEnum.adSmallInt
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adTinyInt
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adUnsignedBigInt
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adUnsignedInt
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adUnsignedSmallInt
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adUnsignedTinyInt
                        oType = GetType(Integer)
                    Case ADODB.DataTypeEnum.adUserDefined
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adVarBinary
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adVarChar
                        oType = GetType(String)
                    Case ADODB.DataTypeEnum.adVariant
                        oType = GetType(Object)
                    Case ADODB.DataTypeEnum.adVarWChar
                        oType = GetType(String)
                    Case ADODB.DataTypeEnum.adWChar
                        oType = GetType(String)
                    Case Else
                        oType = GetType(Object)
                End Select
                oValue = oField.Value
                oColumn = New DataColumn(strColumnName, oType)
                oTable.Columns.Add(oColumn)
            Next

            ' Rewinds so the copy starts at the first record wherever the caller left the cursor.
            rs.MoveFirst()
            Do While Not rs.EOF
                oRow = oTable.NewRow()
                For intJJ = 0 To rs.Fields.Count - 1
                    oValue = rs.Fields(intJJ).Value
                    ' Values are placed by field name, which matches the column made from the same
                    ' field.
                    oRow(rs.Fields(intJJ).Name) = oValue
                Next
                oTable.Rows.Add(oRow)
                rs.MoveNext()
            Loop
        End If
        Return oTable
    End Function

    ''' <summary>
    ''' Returns an empty string for Nothing or when ToString throws; a database null also becomes an
    ''' empty string through its ToString.
    ''' </summary>
    Public Shared Function GetString(obj As Object) As String
        Dim strResult As String
        If obj IsNot Nothing Then
            Try
                strResult = obj.ToString()
            Catch ex As Exception
                strResult = ""
            End Try
        Else
            strResult = ""
        End If
        Return strResult
    End Function

    ''' <summary>
    ''' Parses the value's text with the current culture. Nothing, a database null (empty text) or
    ''' text such as abc gives 0, while 12.5 gives 12.5 under a culture that uses a dot separator.
    ''' </summary>
    Public Shared Function GetDecimal(obj As Object) As Decimal
        Dim decResult As Decimal
        If obj IsNot Nothing Then
            Try
                decResult = Convert.ToDecimal(obj.ToString())
            Catch ex As Exception
                decResult = 0D
            End Try
        Else
            decResult = 0D
        End If
        Return decResult
    End Function

    ''' <summary>
    ''' Works like GetDecimal, but missing or unparsable input gives the fixed fallback date below,
    ''' so callers can detect absence by comparing against that value.
    ''' </summary>
    Public Shared Function GetDateTime(obj As Object) As DateTime
        Dim dtResult As DateTime
        If obj IsNot Nothing Then
            Try
                dtResult = Convert.ToDateTime(obj.ToString())
            Catch ex As Exception
                dtResult = CDate("1900-01-01")
            End Try
        Else
            dtResult = CDate("1900-01-01")
        End If
        Return dtResult
    End Function

    ' 单据流水号
    ' O + yyMMdd + 0001
    Public Shared Function MakeOfferFlowNo(G_objService As CalvoBex.SysServer) As String

        ' O plus yyMMdd is 7 characters, so the filter compares the first 7 characters and
        ' requires length 11, which leaves 4 for the serial.
        Dim strMyFlowNo As String = "O"
        Try
            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("OfferUsed",
                                                    "UsedCode",
                                                    "substring(UsedCode,1,7)='" & strMyFlowNo & "'and len(UsedCode)=11", "0001")

            ' The cutoff here is 4 characters: an index that long or shorter is appended, and a
            ' longer one is taken as the complete number.
            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If
        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeOfferFlowNo", el.Message)
            Throw el
        End Try

        Return strMyFlowNo

    End Function
    ' 单据流水号
    ' S/A + E/I + yyMMdd + 0001
    Public Shared Function MakeMBLFlowNo(lMyImExType As Integer, lMyAirSeaType As Integer, G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = "MBL"
        Try
            ' Air/sea 0 gives S and 1 gives A; import/export 0 gives E and 1 gives I; any other
            ' value puts 0 in that position. Example: air/sea 1 with import/export 0 builds MBLAE
            ' plus yyMMdd, 11 characters, which matches the 11-character prefix test and a total
            ' length of 15.
            Select Case lMyAirSeaType
                Case 0
                    strMyFlowNo = strMyFlowNo & "S"
                Case 1
                    strMyFlowNo = strMyFlowNo & "A"
                Case Else
                    strMyFlowNo = strMyFlowNo & "0"
            End Select
            Select Case lMyImExType
                Case 0
                    strMyFlowNo = strMyFlowNo & "E"
                Case 1
                    strMyFlowNo = strMyFlowNo & "I"
                Case Else
                    strMyFlowNo = strMyFlowNo & "0"
            End Select

            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("SvcOrderBill",
                                                    "OrderBillCode",
                                                    "substring(OrderBillCode,1,11)='" & strMyFlowNo & "'and len(OrderBillCode)=15",
                                                    "0001")

            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If
        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeMBLFlowNo", el.Message)
            Throw el
        End Try

        Return strMyFlowNo
    End Function
    ' 单据流水号
    ' UTCG + 01~05 + yyMM + 0001
    Public Shared Function MakeHBLFlowNo(lMyImExType As Integer, lMyAirSeaType As Integer, G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = ""
        Try
            Dim strMyDate As String = Format(Now, "yyMM")
            Dim strMyDateType As String = ""
            ' Only the listed combinations set a type code, and any other leaves it empty.
            ' Example: sea import (air/sea 0, import/export 1) gives UTCG01 plus yyMM, 10
            ' characters, and a 14-character code once the serial is added.
            If lMyAirSeaType = 0 And lMyImExType = 1 Then strMyDateType = "01" ' 海运进口
            If lMyAirSeaType = 0 And lMyImExType = 0 Then strMyDateType = "02" ' 海运出口
            If lMyAirSeaType = 1 And lMyImExType = 1 Then strMyDateType = "03" ' 航空进口
            If lMyAirSeaType = 1 And lMyImExType = 0 Then strMyDateType = "04" ' 航空出口
            ' Air/sea type 3 gives 05 whatever the import/export value is.
            If lMyAirSeaType = 3 Then strMyDateType = "05" ' 空派
            strMyFlowNo = "UTCG" & strMyDateType & strMyDate
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("SvcHBill",
                                                    "MasterCode",
                                                    "substring(MasterCode,1,10)='" & strMyFlowNo & "'and len(MasterCode)=14",
                                                    "0001")
            ' The cutoff here is 8 characters, not 4: an index up to 8 long is appended and a
            ' longer one becomes the whole number.
            If strIndex.Length > 8 Then
                ' 超过8位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If
        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeHBLFlowNo", el.Message)
            Throw el
        End Try
        Return strMyFlowNo

    End Function
    'IN + yyMMdd + 0001
    Public Shared Function MakeInMainFlowNo(G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = "IN"
        Try
            ' IN plus yyMMdd is 8 characters, so the filter compares 8 characters and requires a
            ' total length of 12.
            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("WMSInMain", "InMainFlowNo",
                                                    "substring(InMainFlowNo,1,8)='" & strMyFlowNo & "'and len(InMainFlowNo)=12", "0001")

            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If
        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeInMainFlowNo", el.Message)
            Throw el
        End Try

        Return strMyFlowNo
    End Function
    'OUT + yyMMdd + 0001
    Public Shared Function MakOutMainFlowNo(G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = "OUT"
        Try
            ' OUT plus yyMMdd is 9 characters, so the filter compares 9 characters and requires a
            ' total length of 13.
            strMyFlowNo = strMyFlowNo & Format(Now, "yyMMdd")
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("WMSOutMain",
                                                    "OutMainFlowNo",
                                                    "substring(OutMainFlowNo,1,9)='" & strMyFlowNo & "'and len(OutMainFlowNo)=13", "0001")

            If strIndex.Length > 4 Then
                ' 超过4位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有4位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If
        Catch el As Exception
            G_objService.Sys_WriteDebug("MakOutMainFlowNo", el.Message)
            Throw el
        End Try
        Return strMyFlowNo
    End Function
    'OMSLS+yy+000001
    Public Shared Function MakeLSCode(G_objService As CalvoBex.SysServer) As String
        Dim strMyFlowNo As String = "OMSLS"
        Try
            ' Only the two-digit year is used, so one serial run covers the whole year. OMSLS plus
            ' yy is 7 characters, and the 6-digit serial brings the length to 13, with a
            ' 6-character cutoff.
            strMyFlowNo = strMyFlowNo & Format(Now, "yy")
            Dim strIndex As String
            strIndex = G_objService.SB_GetNextIndex("OMSLSOrder", "LSOrderCode",
                                                    "substring(LSOrderCode,1,7)='" & strMyFlowNo & "'and len(LSOrderCode)=13", "000001")

            If strIndex.Length > 6 Then
                ' 超过6位，接号
                strMyFlowNo = strIndex
            Else
                ' 只有6位，直接连接
                strMyFlowNo = strMyFlowNo & strIndex
            End If

        Catch el As Exception
            G_objService.Sys_WriteDebug("MakeLSCode", el.Message)
            Throw el
        End Try
        Return strMyFlowNo
    End Function


End Class
