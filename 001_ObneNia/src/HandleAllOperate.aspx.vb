' Handles an XML request posted in the body and returns an XML result built by a SysBaseAjax
' object. LoadBasePara resolves a button ID from the request, GetOtherPara collects up to five
' parameters, and GetScriptCode loads the server script stored for that button. Page_Load runs
' that script with the parameters and the result object, so the script fills in the reply. Button
' 99999 with no script falls back to setLiner. Every path ends the response after writing the XML.
Imports Fennoza.SysScript
Imports WelraVio
Imports WelraVio.SysPageBase
Imports AWSysClass.SysConst
Imports System.Data
Imports System.Data.OleDb
Imports System.Xml
Imports AWSysClass.BaseClass

Partial Class HandleAllOperate
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Setting the login-check flag during Init lets the base page enforce login before Page_Load
    ''' runs.
    ''' </summary>
    Private Sub HandleAllOperate_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = True
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oXML As New XmlDocument
        Dim root As XmlElement
        Dim oObject(4) As Object
        Dim oMine As New Fennoza.SysScript.SysBaseAjax
        Dim lRet As Integer
        Dim strScriptCode As String
        Dim oScript As Fennoza.SysScript.SysScript
        ' A positive return is the resolved button ID; -1 means parsing or lookup failed.
        lRet = LoadBasePara(oXML, root)
        If lRet > 0 Then
            ' Para1 to Para5 fill slots 0 to 4; an absent element gives an empty string, so the
            ' script always receives five values.
            oObject(0) = GetOtherPara(oXML, root, 1)
            oObject(1) = GetOtherPara(oXML, root, 2)
            oObject(2) = GetOtherPara(oXML, root, 3)
            oObject(3) = GetOtherPara(oXML, root, 4)
            oObject(4) = GetOtherPara(oXML, root, 5)
            ' The result object is passed to the script in this array, so whatever the script sets
            ' on oMine is what MakeRetXML writes back.
            Dim objData(0) As Object
            objData(0) = oMine
            strScriptCode = GetScriptCode(lRet)
            If strScriptCode.Length > 0 Then
                oScript = New Fennoza.SysScript.SysScript(True)
                oScript.SourceCode = strScriptCode
                Try
                    ' A True result writes the script's reply and ends the response here; a False
                    ' result falls through to the shared write after the If.
                    If oScript.Running(G_objService, oObject, objData) = True Then
                        Response.Write(oMine.MakeRetXML())
                        Response.End()
                    Else
                        oMine.IsOK = False
                        oMine.ErrorMessage = "执行动态代码错误!"
                    End If
                Catch ex As System.Threading.ThreadAbortException
                    Throw
                Catch ex As Exception
                    oMine.IsOK = False
                    oMine.ErrorMessage = "Catch Error! BtnID=" & lRet.ToString + "--" + ex.Message
                    G_objService.Sys_WriteDebug("SysAllOperate", "BtnID=" & lRet.ToString + "--" + ex.Message)
                End Try
            Else
                ' With no stored script, ID 99999 is served by setLiner instead of a script.
                If lRet = 99999 Then
                    oMine = setLiner(oObject, oMine)
                Else
                    oMine.IsOK = False
                    oMine.ErrorMessage = "BtnID值装载服务器代码无效（BtnID=" & lRet.ToString + ")"
                End If
            End If
            Response.Write(oMine.MakeRetXML())
            Response.End()
        Else
            oMine.IsOK = False
            oMine.ErrorMessage = "BtnID值无效"
            Response.Write(oMine.MakeRetXML())
            Response.End()
        End If
    End Sub
    ''' <summary>
    ''' An empty string means no row matched or the stored body was blank, and both send Page_Load
    ''' to its fallback branch.
    ''' </summary>
    Private Function GetScriptCode(lBtnID As Integer) As String
        Dim oRs As ADODB.Recordset
        oRs = G_objService.DB_ExecSelectSQL("Select ServerBody From SysFormListBtn Where FormListBtnID=" & lBtnID, False)
        If Not oRs.EOF Then
            Return G_objService.SB_MyTrim(oRs("ServerBody").Value)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Only the first returned row is used. Its LinerNo and LinerNameC go back joined by a slash in
    ''' ErrorMessage, with IsOK True. With no row, IsOK is still True and ErrorMessage is empty.
    ''' </summary>
    Private Function setLiner(ByRef oArrPara() As Object, ByRef oRet As Fennoza.SysScript.SysBaseAjax) As Fennoza.SysScript.SysBaseAjax
        Dim strLinerNo As String
        Dim oDt As DataTable
        Dim strSql As String
        strLinerNo = G_objService.SB_MyTrim(oArrPara(0))

        strSql = "select LinerNo,LinerNameC  from MTLiner where " & strLinerNo
        G_objService.Sys_WriteDebug(1, strSql)

        oDt = G_objService.DB_ExecSelectSQLTable(strSql, False)

        If oDt.Rows.Count > 0 Then
            oRet.IsOK = True
            oRet.ErrorMessage = oDt.Rows(0).Item("LinerNo") & "/" & oDt.Rows(0).Item("LinerNameC")
        Else
            oRet.IsOK = True
            oRet.ErrorMessage = ""
        End If

        Return oRet
    End Function
    Private Function LoadBasePara(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement) As Integer
        ' Any failure below jumps to L0 and returns -1. That includes unreadable XML and a missing
        ' MethodPara root, which leaves oRoot Nothing at the AjaxType lookup.
        On Error GoTo L0

        Dim xNode As XmlNode
        Dim lBtnNo As Integer
        Dim oRs As ADODB.Recordset
        Dim lFormListBtnID As Integer
        lFormListBtnID = -1

        ' With no resolver, the document cannot pull in external DTDs or entities while parsing
        ' the request body.
        oXML.XmlResolver = Nothing
        oXML.Load(Request.InputStream)
        oRoot = oXML.SelectSingleNode("MethodPara")

        If Not oRoot Is Nothing Then
            xNode = oRoot.SelectSingleNode("OPType")
            If Not xNode Is Nothing Then
                lFormListBtnID = G_objService.SB_MyVal(xNode.InnerText)
            End If
        End If
        lBtnNo = 0
        ' A positive AjaxType means OPType held an InnerIdx rather than a button ID. For example,
        ' OPType 12 with AjaxType 1 and a row with InnerIdx 12 and FormListBtnID 340 returns 340.
        ' If no row matches, the OPType value is kept.
        xNode = oRoot.SelectSingleNode("AjaxType")
        If Not xNode Is Nothing Then
            lBtnNo = G_objService.SB_MyVal(xNode.InnerText)
            If lBtnNo > 0 Then
                oRs = G_objService.DB_ExecSelectSQL("Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lFormListBtnID, False)
                If Not oRs.EOF Then
                    lFormListBtnID = G_objService.SB_MyVal(oRs("FormListBtnID").Value)
                End If
            End If
        End If
        Return lFormListBtnID
L0:
        m_strErrorMsg = m_strErrorMsg + ErrorToString()
        Return -1
    End Function
    ''' <summary>
    ''' Reads the Value attribute of the ParaN element, not its inner text.
    ''' </summary>
    Private Function GetOtherPara(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, lParaIdx As Integer) As Object
        Dim oNode As XmlNode
        oNode = oRoot.SelectSingleNode("Para" & lParaIdx)
        If Not oNode Is Nothing Then
            Return oNode.Attributes("Value").InnerText
        Else
            Return ""
        End If
    End Function
End Class
