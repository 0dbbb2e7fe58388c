' Writes the reply of the save handler: an XML document with one SysPrtFile element carrying
' SysRet (1 on success, 0 otherwise), SysPrtFileID and SysErrMSG. For example, success with ID 42
' gives <SysPrtFile SysRet="1" SysPrtFileID="42" SysErrMSG="" />.
Option Strict On
Option Explicit On

Imports System.Xml
Imports System.Web

Module modPrtFile
    Public Sub XMLSendResult(ByRef oResp As HttpResponse, ByVal bRet As Boolean, ByVal lSysPrtFileID As Integer, ByVal strErrorMSG As String)
        Dim objXMLRet As XmlDocument
        Dim objRoot As XmlElement
        Dim objAttr As XmlAttribute

        objXMLRet = New XmlDocument
        objRoot = CType(objXMLRet.CreateElement(modTempletConst.conXMLFilePrt), XmlElement)

        objAttr = objXMLRet.CreateAttribute(modTempletConst.conXMLFileRet)
        objAttr.Value = CStr(IIf(bRet, 1, 0))
        objRoot.Attributes.SetNamedItem(objAttr)

        objAttr = objXMLRet.CreateAttribute(modTempletConst.conXMLFileID)
        objAttr.Value = CStr(lSysPrtFileID)
        objRoot.Attributes.SetNamedItem(objAttr)

        objAttr = objXMLRet.CreateAttribute(modTempletConst.conXMLFileErrMSG)
        objAttr.Value = strErrorMSG
        objRoot.Attributes.SetNamedItem(objAttr)

        objXMLRet.AppendChild(objRoot)

        oResp.ContentType = "text/xml"
        oResp.Expires = 0
        oResp.Buffer = False

        '发送XML格式数据
        oResp.Write(objXMLRet.OuterXml)
        ' Response.End ends the request by aborting the thread, so no code in the caller after
        ' XMLSendResult runs.
        oResp.End()

    End Sub

End Module
