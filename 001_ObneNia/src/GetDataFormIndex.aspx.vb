' Turns the page's DataTable into a JSON array with one object per row, keyed by column name.
' GetJsonData optionally renames the first column to MAINID and then hands the table to DtToJson.
' DtToJson changes the shared objData table in place, so the rename and the string trimming
' persist after the call. The constructor attaches Page_Load to the Load event.
Imports SelriLio

Partial Friend Class SysBase_SysData_GetDataFormIndex
    Inherits SysPageBase
#Region "SysMenu分页数据"
    Dim objData As New DataTable

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Returns the literal "[]" when objData is Nothing. When bSetMainID is True and the table has
    ''' columns, the first column is renamed for good, so later calls on the same page also see
    ''' MAINID.
    ''' </summary>
    Protected Function GetJsonData(ByVal bSetMainID As Boolean) As Object
        Dim objTemp As DataTable = Nothing
        If objData IsNot Nothing Then
            objTemp = objData
        Else
            Return "[]"
        End If
        If objTemp IsNot Nothing Then
            If bSetMainID And objTemp.Columns.Count > 0 Then
                objTemp.Columns(0).ColumnName = "MAINID"
            End If

            Return DtToJson(objTemp)
        Else
            Return "[]"
        End If
    End Function
    ' <summary> 
    ' 将DataTable转换为Json格式的字符串 
    ' </summary> 
    ' <param name="dt">表名</param> 
    ' <returns></returns> 
    Public Function DtToJson(ByVal dt As DataTable) As String
        '创建Json序列化器 
        Dim ser As Web.Script.Serialization.JavaScriptSerializer = New Web.Script.Serialization.JavaScriptSerializer()
        ' Raises the serializer's length cap to the largest Int32 so large tables serialize
        ' instead of throwing.
        ser.MaxJsonLength = Int32.MaxValue
        '创建数组存储类 
        Dim arrColl As New ArrayList()

        Dim dtRow As DataRow
        Dim dtCol As DataColumn

        Dim dic As Dictionary(Of String, Object)
        '为DataTabel的每一行新建字典类，以该行的每一列为键，该列所在行的值为值存入字典 
        For Each dtRow In dt.Rows
            '一个dic代表表中的一行，dic的键为列名，值为行值。列值可以为任意类型 
            dic = New Dictionary(Of String, Object)()
            For Each dtCol In dt.Columns
                ' Trimmed values are written back into the row, so the caller's table changes too.
                ' A DBNull cell in a string column becomes "", because DBNull.ToString gives an
                ' empty string.
                If dtCol.DataType Is System.Type.GetType("System.String") Then
                    dtRow(dtCol.ColumnName) = dtRow(dtCol.ColumnName).ToString().Trim()
                End If
                ' Every value is stored as text, so the JSON carries no numbers or dates. For
                ' example, ID=5 and Name=" ab " give {"ID":"5","Name":"ab"}.
                dic.Add(dtCol.ColumnName, dtRow(dtCol.ColumnName).ToString())
            Next

            arrColl.Add(dic)
        Next

        'Json序列化 
        Return ser.Serialize(arrColl)

    End Function
#End Region

End Class
