' Runs server-side script stored for a form list button. The request body is an XML MethodPara
' document, and LoadBasePara turns its OPType (and AjaxType) into a FormListBtnID. GetScriptCode
' reads that button's ServerBody, and SysScript runs it with Para1 to Para10 as arguments and a
' shared SysBaseAjax as the result holder. Whatever the script or the error paths set on that
' SysBaseAjax is serialized with MakeRetXML and written as the reply.
Imports Microsoft.VisualBasic
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Xml

Public Class SysAllOperate
    Inherits WelraVio.SysPageBase

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oXML As New XmlDocument
        Dim oRoot As XmlElement
        Dim oPara() As Object
        Dim lBtnID As Integer
        Dim strScriptCode As String
        Dim bHasGiveOuter As Boolean = False 'true状态表示已经返回给调用者，不要再输出任何内容了
        Dim oBaseAjax As New Fennoza.SysScript.SysBaseAjax
        lBtnID = LoadBasePara(oXML, oRoot) '装载标准传入内容

        If lBtnID > 0 Then
            '装载相应的脚本程序代码
            oPara = New Object(9) {}
            oPara(0) = GetOtherPara(oXML, oRoot, 1)
            oPara(1) = GetOtherPara(oXML, oRoot, 2)
            oPara(2) = GetOtherPara(oXML, oRoot, 3)
            oPara(3) = GetOtherPara(oXML, oRoot, 4)
            oPara(4) = GetOtherPara(oXML, oRoot, 5)
            oPara(5) = GetOtherPara(oXML, oRoot, 6)
            oPara(6) = GetOtherPara(oXML, oRoot, 7)
            oPara(7) = GetOtherPara(oXML, oRoot, 8)
            oPara(8) = GetOtherPara(oXML, oRoot, 9)
            oPara(9) = GetOtherPara(oXML, oRoot, 10)
            Dim oParaArr(0) As Object
            ' The script receives this same oBaseAjax object, so the values it sets reach the
            ' reply written below.
            oParaArr(0) = oBaseAjax
            strScriptCode = GetScriptCode(lBtnID)
            If strScriptCode.Length > 0 Then
                Dim oScript As New Fennoza.SysScript.SysScript(True)
                oScript.SourceCode = strScriptCode
                Try
                    ' System value 10140 is read as a comma-separated list of assembly file names.
                    ' Each one is added as a reference from the application's bin folder before
                    ' the script runs.
                    If G_objService.DB_GetSystemValue(10140).Length > 0 Then
                        Dim strBinPath As String = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString() & "bin\"
                        For i As Integer = 1 To G_objService.SB_SeperateGetCount(G_objService.DB_GetSystemValue(10140), ",")
                            oScript.AddReference(strBinPath & G_objService.SB_SeperateGetItem(G_objService.DB_GetSystemValue(10140), i, ","))
                        Next
                    End If
                    If oScript.Running(G_objService, oPara, oParaArr) Then
                        bHasGiveOuter = True
                    Else
                        oBaseAjax.IsOK = False
                        oBaseAjax.ErrorMessage = "执行动态代码错误!"
                    End If
                Catch exp As Exception
                    ' Failures are reported in the reply together with the button ID and logged
                    ' with the exception type.
                    If Not bHasGiveOuter Then
                        oBaseAjax.IsOK = False
                        oBaseAjax.ErrorMessage = "错误：" & exp.Message & "(BtnID=" & lBtnID.ToString & ")"
                        G_objService.Sys_WriteDebug("SysAllOperate", "BtnID=" & lBtnID.ToString & "--" & exp.Message & "--" & exp.GetType.ToString)
                    End If
                End Try


            Else
                oBaseAjax.IsOK = False
                oBaseAjax.ErrorMessage = "BtnID值装载服务器代码无效（BtnID=" & lBtnID.ToString & ")"
            End If
            Response.Write(oBaseAjax.MakeRetXML())
            Response.End()
        Else
            oBaseAjax.IsOK = False
            oBaseAjax.ErrorMessage = "BtnID值无效"
            Response.Write(oBaseAjax.MakeRetXML())
            Response.End()
        End If
    End Sub

    Private Function GetScriptCode(ByVal lBtnID As Integer) As String
        Dim oRec As ADODB.Recordset
        ' lBtnID is an Integer, so only a number is placed into the SQL. If no row matches, the
        ' script is empty and the reply reports an invalid BtnID.
        oRec = G_objService.DB_ExecSelectSQL("Select ServerBody From SysFormListBtn Where FormListBtnID=" & lBtnID)
        If Not oRec.EOF Then
            Return G_objService.SB_MyTrim(oRec.Fields.Item("ServerBody").Value)
        End If
        Return ""
    End Function

    Private Function LoadBasePara(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement) As Integer
        On Error GoTo L0
        Dim lErrorCode As Integer = -1
        ' Clearing XmlResolver stops the parser from fetching external DTDs or entities named in
        ' the posted body.
        oXML.XmlResolver = Nothing
        oXML.Load(Request.InputStream)
        oRoot = oXML.SelectSingleNode("MethodPara")
        If Not oRoot Is Nothing Then
            Dim oNode As XmlNode
            oNode = oRoot.SelectSingleNode("OPType")
            If Not oNode Is Nothing Then
                ' When AjaxType is absent or not above 0, OPType is used directly as the
                ' FormListBtnID.
                lErrorCode = G_objService.SB_MyVal(oNode.InnerText)
            End If


            Dim lAjaxType As Integer = 0
            '自动调用的
            oNode = oRoot.SelectSingleNode("AjaxType")
            If Not oNode Is Nothing Then
                lAjaxType = G_objService.SB_MyVal(oNode.InnerText)
                If lAjaxType > 0 Then
                    ' When AjaxType is above 0, OPType is treated as an InnerIdx. OPType 7
                    ' matching a row with FormListBtnID 42 returns 42, and with no match 7 is
                    ' returned unchanged.
                    Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select FormListBtnID From SysFormListBtn Where InnerIdx=" & lErrorCode)
                    If Not rs.EOF Then
                        lErrorCode = G_objService.SB_MyVal(rs.Fields.Item("FormListBtnID").Value)
                    End If
                End If
            End If

        End If
        Return lErrorCode
' Any runtime error while loading or reading the body jumps here, so malformed XML returns -1 and
' gets the BtnID值无效 reply.
L0:
        m_strErrorMsg &= ErrorToString()
        Return -1
    End Function
    Private Function GetOtherPara(ByRef oXML As XmlDocument, ByRef oRoot As XmlElement, ByVal lParaIdx As Integer) As Object
        Dim oNode As XmlNode
        oNode = oRoot.SelectSingleNode("Para" & lParaIdx)
        If Not oNode Is Nothing Then
            Return oNode.Attributes("Value").InnerText
        End If
        Return ""

    End Function
End Class
