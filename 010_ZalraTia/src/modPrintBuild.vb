' Fills print-template data. Each Get function takes a main key, reads the matching database row
' and writes values into oNode through GetXMLOneField, one indexed field per value. Most functions
' pass a single select to GetXMLRowFields, which writes every column of the first returned row
' under consecutive indexes from a start value. Some functions first write computed fields at the
' low indexes and then start the row columns after them. The Boolean comes from the last row
' lookup, so True means the main row was found.
Imports System.Xml
Imports CalvoBex
Imports LanleTec
'各打印模板的主数据: 按主键取一行, 逐列写入 DTApps (GetXMLPrint 调用的各模块函数)
Module modPrintBuild
    '取 strSQL 的第一行, 每列按 列名:值 写入; 无行返回 False
    Public Function GetXMLRowFields(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal strSQL As String, Optional ByVal lStart As Integer = 0) As Boolean
        Dim dtData As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' Nothing and an empty table both count as no data, so no field is written and False is
        ' returned.
        If dtData Is Nothing OrElse dtData.Rows.Count = 0 Then Return False
        ' Only row 0 is read, and any further rows that strSQL returns are ignored. Each field
        ' index is the column position plus lStart, so with lStart 3 the first column becomes
        ' field 3 and the second field 4.
        For i As Integer = 0 To dtData.Columns.Count - 1
            Dim vValue As Object = dtData.Rows(0).Item(i)
            ' Date values are passed with code 4 and every other value, DBNull included, with code
            ' 2. The column name becomes the field name.
            Call GetXMLOneField(oXML, oNode, lStart + i, -1, IIf(TypeOf vValue Is Date, 4, 2), -1, dtData.Columns(i).ColumnName, vValue, "", "")
        Next
        Return True
    End Function

    '未运箱量: SvcOrderSea.NoTrkCTNChar 列
    <System.Runtime.CompilerServices.Extension>
    Public Function NoTrkCTNChar(ByVal oSea As SvcOrderSea) As String
        ' OrderSeaID goes through CInt before it is joined into the query, so the text carries
        ' only an integer. The column is read from the table on each call.
        Dim dtData As DataTable = G_objService.DB_ExecSelectSQLTable("select NoTrkCTNChar from SvcOrderSea where OrderSeaID=" & CInt(oSea.OrderSeaID), False)
        ' No matching row gives an empty string, not Nothing.
        If dtData Is Nothing OrElse dtData.Rows.Count = 0 Then Return ""
        Return G_objService.SB_MyTrim(dtData.Rows(0).Item(0))
    End Function
End Module

Partial Module modSvcHBillSea
    Public Function GetHBLSea(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Dim strPNC As String = "", strPNE As String = "", strRate As String = ""
        ' Only PackageNo is read here. When the house bill is missing, the function returns False
        ' before any field is written.
        Dim dtData As DataTable = G_objService.DB_ExecSelectSQLTable("select PackageNo from SvcHBill where HBillID=" & lMainKey, False)
        If dtData Is Nothing OrElse dtData.Rows.Count = 0 Then Return False
        ' strPNC, strPNE and strRate start empty and are written as they stand after
        ' GetPackageName and GetExchangeRate have run.
        GetPackageName(G_objService.SB_MyTrim(dtData.Rows(0).Item(0)), strPNC, strPNE)
        GetExchangeRate(lMainKey, strRate)
        ' The three computed fields take indexes 0 to 2, which is why the row columns below start
        ' at 3.
        Call GetXMLOneField(oXML, oNode, 0, -1, 2, -1, "包装(中文)", strPNC, "", "")
        Call GetXMLOneField(oXML, oNode, 1, -1, 2, -1, "包装(英文)", strPNE, "", "")
        Call GetXMLOneField(oXML, oNode, 2, -1, 2, -1, "汇率", strRate, "", "")
        ' The same house bill row is read again in full. Its columns take indexes from 3 up, so
        ' the first SvcHBill column becomes field 3.
        Return GetXMLRowFields(oXML, oNode, "select * from SvcHBill where HBillID=" & lMainKey, 3)
    End Function
End Module

Partial Module SvcMBLSea
    Public Function GetMBLSea(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        ' The department is written at index 0 before the bill row is looked up, so it is present
        ' even when the call below returns False.
        Call GetXMLOneField(oXML, oNode, 0, -1, 2, -1, "部门", GetDepart(lMainKey), "", "")
        Return GetXMLRowFields(oXML, oNode, "select * from SvcOrderBill where OrderBillID=" & lMainKey, 1)
    End Function
End Module

Partial Module MoSvcCusbill
    Public Function GetCusBill(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        ' Uses the default start index 0, so the first column becomes field 0. No computed fields
        ' are added.
        Return GetXMLRowFields(oXML, oNode, "select * from SvcCusBill where CusBillID=" & lMainKey)
    End Function
End Module

Module MoCustomDoc
    Public Function GetCusDoc(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        ' Reads the same SvcHBill row as the house-bill templates, without their computed fields.
        Return GetXMLRowFields(oXML, oNode, "select * from SvcHBill where HBillID=" & lMainKey)
    End Function
End Module

Module modPreCusBill
    Public Function GetPreCusBill(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetXMLRowFields(oXML, oNode, "select * from SvcPreCusBill where PreCusBillID=" & lMainKey)
    End Function
End Module

Partial Module ModInvoice
    Public Function GetInvoice(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Dim lHBillID As Integer = 0
        ' When GetHBID finds a house bill, its columns are written first at indexes from 100 so
        ' they sit apart from the invoice columns, which start at 0. The result of this call is
        ' ignored.
        If GetHBID(lMainKey, lHBillID) Then GetXMLRowFields(oXML, oNode, "select * from SvcHBill where HBillID=" & lHBillID, 100)
        ' The return value depends only on whether the invoice row exists.
        Return GetXMLRowFields(oXML, oNode, "select * from SvcInvoice where InvoiceID=" & lMainKey)
    End Function
    Public Function GetCheckNote(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetXMLRowFields(oXML, oNode, "select * from SvcCheckNote where CheckNoteID=" & lMainKey)
    End Function
    ''' <summary>
    ''' Both payment templates print the check note unchanged by passing their arguments on to
    ''' GetCheckNote.
    ''' </summary>
    Public Function GetChkPayment(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetCheckNote(oXML, oNode, Index, lMainKey, strAttachSQL)
    End Function
    Public Function GetChkPayment2(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetCheckNote(oXML, oNode, Index, lMainKey, strAttachSQL)
    End Function
End Module

Partial Module MoWMSInItem
    Public Function GetWMSInItem(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetXMLRowFields(oXML, oNode, "select * from WMSInMain where InMainID=" & lMainKey)
    End Function
    ''' <summary>
    ''' Same output as GetWMSInItem.
    ''' </summary>
    Public Function GetWMSInItemCome(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetWMSInItem(oXML, oNode, Index, lMainKey, strAttachSQL)
    End Function
End Module

Partial Module MoSvcTruckBill
    Public Function GetTruckBill(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        ' The GetFCL value takes index 0, so the house bill columns start at 1.
        Call GetXMLOneField(oXML, oNode, 0, -1, 2, -1, "整箱/散货", GetFCL(lMainKey), "", "")
        Return GetXMLRowFields(oXML, oNode, "select * from SvcHBill where HBillID=" & lMainKey, 1)
    End Function
End Module

Partial Module modSvcInvoice
    Public Function GetTMSInvoiceString(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        ' Writes the same invoice fields as GetInvoice, without the house bill block at 100.
        Return GetXMLRowFields(oXML, oNode, "select * from SvcInvoice where InvoiceID=" & lMainKey)
    End Function
End Module

Partial Module modSvcObl
    Public Function GetSvcorblString(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetXMLRowFields(oXML, oNode, "select * from SvcOrderBill where OrderBillID=" & lMainKey)
    End Function
    ''' <summary>
    ''' Writes the TrkCarBill row for lMainKey from index 0.
    ''' </summary>
    Public Function GetTMSCBL(ByVal oXML As XmlDocument, ByRef oNode As XmlNode, ByVal Index As Integer, ByVal lMainKey As Integer, Optional ByVal strAttachSQL As String = "") As Boolean
        Return GetXMLRowFields(oXML, oNode, "select * from TrkCarBill where TrkCarBillID=" & lMainKey)
    End Function
End Module
