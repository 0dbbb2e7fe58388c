Imports System.Web.UI.Page
Imports System.Data.SqlClient
Imports System.Data
Imports WelraVio
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Fennoza.AWSysScript
Imports Fennoza.SysInterface
Imports Fennoza.AWWMSMain
Imports AWSvcMain
Imports Fennoza.DorneZo
Imports Fennoza.AWFinMain
Partial Public Class SVCAddinvoiceChoice
    Inherits SysPageBase
    Public oInvodtl As New SvcInvoiceDtl
    Public oInvo As New AWSvcMain.SvcInvoice
    Public omt As New MTObject
    Dim strCaption As String
    Dim strAttSQL As String = ""
    Public linvoID As Int32
    Public lOK As Integer = 0

    '按发票的结算对象,经接口查询可选的发票列表
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oDT As DataTable = Nothing
        linvoID = m_lKeyID
        oInvo.SetService(G_objService)
        If oInvo.LoadFromDB(linvoID) AndAlso GetInvoceList(oInvo.AccountObjectNo, CtlQuery1.GetQrySQL, oDT) AndAlso oDT IsNot Nothing Then
            CtlListViewMy1.SetData(oDT, False)
        Else
            CtlListViewMy1.Running = False
        End If
    End Sub
    Protected Function GetInvoceList(ByVal MDMcode As String, ByVal Invoselect As String, ByRef data As DataTable) As Boolean
        Dim objEDI As New EDIInterface()
        objEDI.SetService(G_objService)
        Dim tEDIRec As New EDIReceive, tEDIRst As New EDIResult
        ' KeyID and Method together pick the interface operation on the EDI service, and ClientNo
        ' is read from system parameter 101 of the shared G_objService, so both pages of the
        ' request depend on that service being set up first.
        tEDIRec.KeyID = 5000
        tEDIRec.Method = "InvoiceSearch"
        tEDIRec.ClientNo = G_objService.LG_GetParaStr(101)

        ' EDIExecMethod fills tEDIRst with the reply; a failed call ends the function here with
        ' False.
        If Not objEDI.EDIExecMethod(tEDIRec, tEDIRst) Then
            Return False
        End If
        Return GetAnalysisJson(tEDIRst.Data, data, m_strErrorMsg)
    End Function

    ''解析驳回发票接口返回JSON
    Protected Function GetAnalysisJson(ByVal strEDI As String, ByRef data As DataTable, ByRef ErrorMessage As String) As Boolean
        ' Any exception while parsing or converting, including a reply whose top level is not a
        ' JSON object, is caught below and reported as the parse error text plus the exception
        ' message.
        Try
            Dim strRET As String = ""

            Dim objRst As JObject = JsonConvert.DeserializeObject(strEDI)
            ' A reply that deserializes to nothing, such as a JSON null, gets its own error
            ' message instead of an exception.
            If objRst Is Nothing Then

                ErrorMessage = "解析Json错误！"
                Return False
            End If
            '创建一个临时标志，判断其是否成功获取数据
            Dim bOK As Boolean = True
            Dim jToken As JToken
            Dim tWholeBill As New SvcCBWholeBill
            Dim atbl As New DataTable
            atbl.Columns.Add("invoiceCode")
            atbl.Columns.Add("invoiceNumber")
            atbl.Columns.Add("printDate")
            atbl.Columns.Add("amount")
            atbl.Columns.Add("tax")
            atbl.Columns.Add("totalAmount")
            atbl.Columns.Add("remark")
            '检测必要的字段
            jToken = objRst.Item(SubMakeInKeyWord("success"))
            ' The token text is converted to Boolean, so JSON true or false gives True or False;
            ' any other text throws and ends in the catch block.
            If Not jToken Is Nothing Then bOK = jToken.ToString
            If bOK = False Then
                jToken = objRst.Item(SubMakeInKeyWord("message"))
                If Not jToken Is Nothing Then
                    ErrorMessage = jToken.ToString
                    Return False
                End If
                ' Used when the reply reports failure but carries no message key.
                ErrorMessage = "接口调用失败"
                Return False
            End If
            Dim arrDtu As New ArrayList
            Dim tInPre As New WMSInPreItem
            tInPre.SetService(G_objService)
            ' If the reply has no data key, an empty table with all seven columns is still
            ' returned with True.
            Dim arr As JArray = objRst.Item(SubMakeInKeyWord("data"))
            If Not arr Is Nothing Then
                Dim tdtR As DataRow
                ' Each array element becomes one row, filled by position 0 to 6 in the same order
                ' the columns were added; a missing key leaves that cell DBNull.
                For JI = 0 To arr.Count - 1
                    tdtR = atbl.NewRow
                    Dim aitem As JObject = arr.Item(JI)
                    jToken = aitem.Item(SubMakeInKeyWord("invoiceCode"))

                    If Not jToken Is Nothing Then tdtR.Item(0) = jToken.ToString()
                    jToken = aitem.Item(SubMakeInKeyWord("invoiceNumber"))

                    If Not jToken Is Nothing Then tdtR.Item(1) = jToken.ToString()
                    jToken = aitem.Item(SubMakeInKeyWord("printDate"))

                    If Not jToken Is Nothing Then tdtR.Item(2) = jToken.ToString()
                    jToken = aitem.Item(SubMakeInKeyWord("amount"))

                    ' Val reads the leading number, so "12.50" becomes 12.5 and stays "12.5" in
                    ' the untyped string column, while text such as "abc" becomes 0.
                    If Not jToken Is Nothing Then tdtR.Item(3) = Val(jToken.ToString())
                    jToken = aitem.Item(SubMakeInKeyWord("tax"))

                    If Not jToken Is Nothing Then tdtR.Item(4) = Val(jToken.ToString())
                    jToken = aitem.Item(SubMakeInKeyWord("totalAmount"))

                    If Not jToken Is Nothing Then tdtR.Item(5) = Val(jToken.ToString())
                    jToken = aitem.Item(SubMakeInKeyWord("remark"))

                    If Not jToken Is Nothing Then tdtR.Item(6) = jToken.ToString()

                    atbl.Rows.Add(tdtR)

                Next

            End If
            ' data is only replaced on success; on any failure the caller's table is left as it
            ' was.
            data = atbl
            Return True
        Catch ex As Exception
            ErrorMessage = "解析JSON内容错误!" + ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the key unchanged, so every lookup uses the exact, case-sensitive JSON property
    ''' name.
    ''' </summary>
    Public Function SubMakeInKeyWord(ByVal strKey As String) As String
        Return strKey
    End Function
End Class
