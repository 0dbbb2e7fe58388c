' Parses an incoming MethodPara request and builds the XMLMethodRet reply. SysHandleRecv needs a
' connected SysServer from SetService, then MakeXMLLoad loads the XML text into its own document
' and copies each child element it recognises into private fields, which the read-only properties
' expose. MakeGetAttPara can then read any other child's Value attribute from that same loaded
' document. SysHandleSend collects result fields and extra name/value pairs, and MakeRetXML writes
' them into a new document on each call.
Imports CalvoBex.SysBase
Imports CalvoBex.DataGIS
Imports CalvoBex.SysExcel
Imports CalvoBex.DBLog
Imports CalvoBex
Imports System.Xml
Imports System.Web

Namespace SysHandle
    ''' <summary>
    ''' Holds one parsed request; fields are not reset between loads, so an element missing from a
    ''' later request leaves the value from the earlier one in place.
    ''' </summary>
    Public Class SysHandleRecv
        ''' <summary>
        ''' Used for every numeric and trim conversion during parsing; stays Nothing until
        ''' SetService accepts a connected server.
        ''' </summary>
        Dim G_objService As SysServer
        Dim strErrorMsg As String

        '功能類別
        Dim lOPType As Integer = -1


        '主要條碼(必要)
        Dim strBarCode1 As String = ""
        ''' <summary>
        ''' Uppercased items of BarCode1, split on commas and line breaks with empty items dropped;
        ''' an empty array until a BarCode1 element is read.
        ''' </summary>
        Dim oArrBarCode1() As String = {}

        '輔助條碼(選擇性)
        Dim strBarCode2 As String = ""
        Dim oArrBarCode2() As String = {}

        '輔助條碼3(選擇性)
        Dim strBarCode3 As String = "" '通知批號
        Dim oArrBarCode3() As String = {}

        ''' <summary>
        ''' These three start at 0 and keep that value when their element is absent.
        ''' </summary>
        Dim lDataType As Integer = 0
        Dim lIgnoreFlag As Integer = 0
        Dim lMultiLine As Integer = 0


        ''' <summary>
        ''' Stores the server only when DB_IsConnect is true; on False the previous service, if any,
        ''' stays in use.
        ''' </summary>
        Public Function SetService(ByVal objSvc As SysServer) As Boolean
            If objSvc.DB_IsConnect Then
                G_objService = objSvc
                Return True
            Else
                Return False
            End If
        End Function

        Public ReadOnly Property ErrorMessage As String
            Get
                ErrorMessage = strErrorMsg
            End Get
        End Property

        Public ReadOnly Property BarCode1 As String
            Get
                BarCode1 = strBarCode1
            End Get
        End Property
        Public ReadOnly Property BarCode1Array As String()
            Get
                BarCode1Array = oArrBarCode1
            End Get
        End Property

        Public ReadOnly Property BarCode2 As String
            Get
                BarCode2 = strBarCode2
            End Get
        End Property
        Public ReadOnly Property BarCode2Array As String()
            Get
                BarCode2Array = oArrBarCode2
            End Get
        End Property

        Public ReadOnly Property BarCode3 As String
            Get
                BarCode3 = strBarCode3
            End Get
        End Property
        Public ReadOnly Property BarCode3Array As String()
            Get
                BarCode3Array = oArrBarCode3
            End Get
        End Property


        Public ReadOnly Property DataType As Integer
            Get
                DataType = lDataType
            End Get
        End Property
        Public ReadOnly Property IgnoreFlag As Integer
            Get
                IgnoreFlag = lIgnoreFlag
            End Get
        End Property
        Public ReadOnly Property MultiLine As Integer
            Get
                MultiLine = lMultiLine
            End Get
        End Property

        Public ReadOnly Property OPType As Integer
            Get
                OPType = lOPType
            End Get
        End Property

        'v5.0.86
        Dim strScanClass As String = ""
        Dim strScanCount As String = ""
        Dim dtScanDate As Date = CDate("1900-01-01")
        Dim lScanDevice As Integer = 0
        Dim strScanNote As String = ""
        Dim lScanType As Integer = 0
        Dim strScanVOL As String = ""
        Dim strScanWT As String = ""
        Dim strUID As String = ""

        Dim dLongitude As Double = 0.0
        Dim dLatitude As Double = 0.0

        Public ReadOnly Property ScanClass As String
            Get
                ScanClass = strScanClass
            End Get
        End Property
        Public ReadOnly Property ScanCount As String
            Get
                ScanCount = strScanCount
            End Get
        End Property
        Public ReadOnly Property ScanDevice As Integer
            Get
                ScanDevice = lScanDevice
            End Get
        End Property
        Public ReadOnly Property ScanNote As String
            Get
                ScanNote = strScanNote
            End Get
        End Property
        Public ReadOnly Property ScanType As Integer
            Get
                ScanType = lScanType
            End Get
        End Property
        Public ReadOnly Property ScanVOL As String
            Get
                ScanVOL = strScanVOL
            End Get
        End Property
        Public ReadOnly Property ScanWT As String
            Get
                ScanWT = strScanWT
            End Get
        End Property


        'v5.0.61 多媒體物件 BASE URL 
        Dim strBaseURL As String = ""

        ''' <summary>
        ''' Never filled from the XML; callers set it directly, and the setter writes only when the
        ''' value differs.
        ''' </summary>
        Public Property BaseURL() As String
            Get
                BaseURL = strBaseURL
            End Get
            Set(ByVal value As String)
                If strBaseURL <> value Then strBaseURL = value
            End Set
        End Property

        Public ReadOnly Property UID As String
            Get
                UID = strUID
            End Get
        End Property
        Public ReadOnly Property Longitude As Double
            Get
                Longitude = dLongitude
            End Get
        End Property
        Public ReadOnly Property Latitude As Double
            Get
                Latitude = dLatitude
            End Get
        End Property

        ''' <summary>
        ''' Shared by MakeXMLLoad and MakeGetAttPara, so lookups always see the most recently loaded
        ''' request.
        ''' </summary>
        Dim oXML As New XmlDocument


        ''' <summary>
        ''' Returns False with ErrorMessage set if the text is not well-formed XML or if field
        ''' extraction fails.
        ''' </summary>
        Public Function MakeXMLLoad(ByVal strXML As String) As Boolean
            Try
                oXML.LoadXml(strXML)
                ' Passes the field document, so MakeGetAttPara can later query the same content.
                MakeXMLLoad = SubMakeXMLLoad(oXML)
            Catch ex As Exception
                strErrorMsg = ex.Message
                MakeXMLLoad = False
            End Try

        End Function

        ''' <summary>
        ''' Returns the trimmed Value attribute of the MethodPara child named strKey, or an empty
        ''' string when the root is not MethodPara, the child is missing, or an error occurs.
        ''' </summary>
        Public Function MakeGetAttPara(ByVal strKey As String) As String
            MakeGetAttPara = ""
            Dim strRetValue As String = ""
            Try
                Dim xmlRoot As XmlElement
                ' Selects from the document node, so this matches only when the root element
                ' itself is named MethodPara.
                xmlRoot = oXML.SelectSingleNode("MethodPara")
                If IsNothing(xmlRoot) = False Then
                    Dim xmlNode As XmlNode
                    ' strKey is evaluated as an XPath expression relative to MethodPara, not as a
                    ' literal name.
                    xmlNode = xmlRoot.SelectSingleNode(strKey)
                    If IsNothing(xmlNode) = False Then
                        ' A child without a Value attribute yields Nothing here; the resulting
                        ' exception is caught below and the result is an empty string.
                        strRetValue = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText)
                    End If
                End If
                MakeGetAttPara = strRetValue
            Catch ex As Exception
                strErrorMsg = ex.Message
                MakeGetAttPara = ""
            End Try
        End Function

        ''' <summary>
        ''' Public and working on its argument, so calling it directly fills the fields but does not
        ''' change the document MakeGetAttPara reads.
        ''' </summary>
        Public Function SubMakeXMLLoad(ByVal oXML As XmlDocument) As Boolean
            Dim xmlItem As XmlElement
            Dim xmlNode As XmlNode
            Try
                ' Returns False without touching any field when the root is not MethodPara.
                xmlItem = oXML.SelectSingleNode("MethodPara")
                If IsNothing(xmlItem) = False Then
                    '功能別 不含分割符號
                    xmlNode = xmlItem.SelectSingleNode("OPType")
                    If IsNothing(xmlNode) = False Then
                        ' Unlike every other field, OPType is read from the element text, not from
                        ' a Value attribute; if absent, lOPType stays -1.
                        lOPType = G_objService.SB_MyVal(xmlNode.InnerText)
                    End If

                    xmlNode = xmlItem.SelectSingleNode("BarCode1")
                    If IsNothing(xmlNode) = False Then
                        ' A child present without a Value attribute throws here; fields assigned
                        ' before that point keep their new values and the method returns False.
                        strBarCode1 = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                        ' Example: Value "a1,,b2\r\nc3" becomes "A1,,B2\r\nC3" and splits into
                        ' {"A1","B2","C3"}.
                        oArrBarCode1 = Me.SubMakeSepArray(strBarCode1)
                    End If


                    xmlNode = xmlItem.SelectSingleNode("BarCode2")
                    If IsNothing(xmlNode) = False Then
                        strBarCode2 = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                        oArrBarCode2 = Me.SubMakeSepArray(strBarCode2)
                    End If


                    xmlNode = xmlItem.SelectSingleNode("BarCode3")
                    If IsNothing(xmlNode) = False Then
                        strBarCode3 = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                        oArrBarCode3 = Me.SubMakeSepArray(strBarCode3)
                    End If

                    xmlNode = xmlItem.SelectSingleNode("DataType")
                    If IsNothing(xmlNode) = False Then
                        ' If SetService was never called, the first element found throws on
                        ' G_objService and the method returns False; a MethodPara with none of
                        ' these children still returns True.
                        lDataType = G_objService.SB_MyVal(xmlNode.Attributes("Value").InnerText)
                    End If

                    xmlNode = xmlItem.SelectSingleNode("IgnoreFlag")
                    If IsNothing(xmlNode) = False Then
                        lIgnoreFlag = G_objService.SB_MyVal(xmlNode.Attributes("Value").InnerText)
                    End If

                    xmlNode = xmlItem.SelectSingleNode("MultiLine")
                    If IsNothing(xmlNode) = False Then
                        lMultiLine = G_objService.SB_MyVal(xmlNode.Attributes("Value").InnerText)
                    End If


                    xmlNode = xmlItem.SelectSingleNode("ScanClass")
                    If IsNothing(xmlNode) = False Then
                        ' The scan text fields are all uppercased as well as trimmed, like the
                        ' barcodes.
                        strScanClass = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                    End If

                    xmlNode = xmlItem.SelectSingleNode("ScanCount")
                    If IsNothing(xmlNode) = False Then
                        strScanCount = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                    End If


                    xmlNode = xmlItem.SelectSingleNode("ScanNote")
                    If IsNothing(xmlNode) = False Then
                        strScanNote = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                    End If

                    xmlNode = xmlItem.SelectSingleNode("ScanType")
                    If IsNothing(xmlNode) = False Then
                        lScanType = G_objService.SB_MyVal(xmlNode.Attributes("Value").InnerText)
                    End If

                    xmlNode = xmlItem.SelectSingleNode("ScanVOL")
                    If IsNothing(xmlNode) = False Then
                        strScanVOL = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                    End If

                    xmlNode = xmlItem.SelectSingleNode("ScanWT")
                    If IsNothing(xmlNode) = False Then
                        strScanWT = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                    End If

                    xmlNode = xmlItem.SelectSingleNode("UID")
                    If IsNothing(xmlNode) = False Then
                        strUID = G_objService.SB_MyTrim(xmlNode.Attributes("Value").InnerText).ToUpper
                    End If


                    xmlNode = xmlItem.SelectSingleNode("Longitude")
                    If IsNothing(xmlNode) = False Then
                        ' Longitude and Latitude go through SB_MyVal like the integer fields and
                        ' keep 0.0 when absent.
                        dLongitude = G_objService.SB_MyVal(xmlNode.Attributes("Value").InnerText)
                    End If

                    xmlNode = xmlItem.SelectSingleNode("Latitude")
                    If IsNothing(xmlNode) = False Then
                        dLatitude = G_objService.SB_MyVal(xmlNode.Attributes("Value").InnerText)
                    End If

                    ' True means MethodPara was found; it does not mean any particular child, even
                    ' BarCode1, was present.
                    SubMakeXMLLoad = True
                Else
                    SubMakeXMLLoad = False
                End If
            Catch ex As Exception
                ' ErrorMessage keeps only the latest failure and is not cleared by a later
                ' successful load.
                strErrorMsg = ex.Message
                SubMakeXMLLoad = False
            End Try
        End Function


        ''' <summary>
        ''' Only the first character of strSeperator is used, because CChar takes the first
        ''' character.
        ''' </summary>
        Private Function SubMakeSepArray(ByVal strText As String, Optional ByVal strSeperator As String = ",") As String()
            Dim strPrcText As String = SubPrcChar(strText)
            ' Line breaks were already turned into commas, so one pass on the separator splits
            ' both forms.
            Dim oArr() As String = strPrcText.Split(CChar(strSeperator))
            Dim i, j As Integer

            ' First pass counts non-empty items so the result can be sized exactly.
            j = 0
            For i = 0 To oArr.Length - 1
                If oArr(i).Length > 0 Then j += 1
            Next

            ' With zero non-empty items this declares bounds 0 To -1, giving an empty array; for
            ' example "" splits to {""}, j is 0, and an empty array is returned.
            Dim oRetArr(j - 1) As String
            j = 0
            For i = 0 To oArr.Length - 1
                If oArr(i).Length > 0 Then
                    oRetArr(j) = oArr(i)
                    j += 1
                End If
            Next

            Return oRetArr
        End Function

        ''' <summary>
        ''' Turns each line break into a comma so multi-line barcode input splits like a comma list.
        ''' </summary>
        Private Function SubPrcChar(ByVal strText As String) As String
            ' CrLf is replaced before lone Cr and Lf so that one Windows line break becomes a
            ' single comma rather than two.
            Dim strPRCText As String = strText.Replace(vbCrLf, ",")
            strPRCText = strPRCText.Replace(vbCr, ",")
            strPRCText = strPRCText.Replace(vbLf, ",")
            SubPrcChar = strPRCText
        End Function


    End Class

    ''' <summary>
    ''' Builds one XMLMethodRet reply from the result fields and the extra named values.
    ''' </summary>
    Public Class SysHandleSend
        ''' <summary>
        ''' Number of name/value pairs added so far; pair k sits at ArrPara(2k) and ArrPara(2k+1).
        ''' </summary>
        Dim lParaCount As Integer = 0 'Init SET to Zero
        ''' <summary>
        ''' Twenty slots hold ten pairs before the first resize.
        ''' </summary>
        Dim ArrPara(19) As String

        ''' <summary>
        ''' Defaults describe a successful reply with no message and ReturnID -1 until the caller
        ''' sets them.
        ''' </summary>
        Dim bResult As Boolean = True
        Dim strErrMsg As String = ""
        Dim strURLShow As String = ""
        Dim lReturnID As Integer = -1
        Dim strRetNote As String = ""
        Dim strRetCode As String = ""

        Public Property IsOK As Boolean
            Get
                IsOK = bResult
            End Get
            Set(ByVal value As Boolean)
                If bResult <> value Then bResult = value
            End Set
        End Property

        Public Property ErrorMessage As String
            Get
                ErrorMessage = strErrMsg
            End Get
            Set(ByVal value As String)
                If strErrMsg <> value Then strErrMsg = value
            End Set
        End Property

        Public Property URLShow As String
            Get
                URLShow = strURLShow
            End Get
            Set(ByVal value As String)
                If strURLShow <> value Then strURLShow = value
            End Set
        End Property

        Public Property ReturnID As Integer
            Get
                ReturnID = lReturnID
            End Get
            Set(ByVal value As Integer)
                If lReturnID <> value Then lReturnID = value
            End Set
        End Property

        Public Property RetNote As String
            Get
                RetNote = strRetNote
            End Get
            Set(ByVal value As String)
                If strRetNote <> value Then strRetNote = value
            End Set
        End Property


        Public Property RetCode As String
            Get
                RetCode = strRetCode
            End Get
            Set(ByVal value As String)
                If strRetCode <> value Then strRetCode = value
            End Set
        End Property


        Public Sub AddRetPara(ByVal strParaName As String,
                              ByVal strParaValue As String)
            ' Doubles the slot count when the value index would fall outside the array; for
            ' example the eleventh pair has lParaCount 10, 21 >= 20, so the array grows to 40
            ' slots.
            If lParaCount * 2 + 1 >= ArrPara.Length Then ReDim Preserve ArrPara(ArrPara.Length * 2 - 1)
            ' Names are not checked for duplicates; the same name added twice produces two
            ' elements in the reply.
            ArrPara(lParaCount * 2) = strParaName
            ArrPara(lParaCount * 2 + 1) = strParaValue
            lParaCount += 1
        End Sub

        ''' <summary>
        ''' Builds a new document on every call, so it can be called again after more pairs are
        ''' added; added pairs are never removed.
        ''' </summary>
        Public Function MakeRetXML() As String
            Dim i As Integer
            Dim oXML As New XmlDocument
            Dim oMethodRet As XmlElement = oXML.CreateElement("XMLMethodRet")

            ' Result is written as "1" or "0", not as True or False.
            If bResult = True Then
                AddOneElem(oXML, oMethodRet, "Result", "1")
            Else
                AddOneElem(oXML, oMethodRet, "Result", "0")
            End If

            AddOneElem(oXML, oMethodRet, "ErrMsg", strErrMsg)
            AddOneElem(oXML, oMethodRet, "URLShow", strURLShow)
            ' The element name is spelled ReturenID and is emitted that way; readers of the reply
            ' must match this spelling.
            AddOneElem(oXML, oMethodRet, "ReturenID", CStr(lReturnID))
            ' Only RetNote is Base64 encoded, and that uses the service held in modCommon, not
            ' anything set on this object.
            AddOneElem(oXML, oMethodRet, "RetNote", modCommon.G_objService.SB_Base64Encode(strRetNote))

            AddOneElem(oXML, oMethodRet, "RetCode", strRetCode)


            ' Extra pairs follow the fixed elements in the order AddRetPara received them.
            For i = 0 To lParaCount - 1

                AddOneElem(oXML, oMethodRet, ArrPara(i * 2), ArrPara(i * 2 + 1))
            Next

            oXML.AppendChild(oMethodRet)
            MakeRetXML = oXML.OuterXml
        End Function

        Private Sub AddOneElem(ByVal oXML As XmlDocument,
                               ByVal oRoot As XmlElement,
                               ByVal strElemName As String,
                               ByVal strValue As String)

            Dim oNode As XmlElement

            ' CreateElement throws XmlException on a name that is not a valid XML name, such as an
            ' empty string; MakeRetXML does not catch it.
            oNode = oXML.CreateElement(strElemName)
            ' InnerText escapes markup characters, so values are stored as text, never parsed as
            ' XML.
            oNode.InnerText = strValue
            oRoot.AppendChild(oNode)
        End Sub


    End Class
End Namespace
