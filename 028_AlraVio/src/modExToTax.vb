''' <summary>
''' Builds a GBK-declared XML invoice document for a comma-separated list of account IDs and returns
''' it as text. ExToTax keeps only numeric IDs and selects the matching income accounts. For each
''' one it loads the account and its master bill, then writes a MainRow of payer, amount,
''' exchange-rate, voyage, date, bill-number, port and bank attributes, a JSXM list of its fees and
''' a fixed DDXM placeholder. XMLMakeItem and XMLMakeAttri append the child elements and attributes,
''' and the root joins the document only after its declaration.
''' </summary>
Module modExToTax
    Public Function ExToTax(ByVal strAccountIDs As String, ByRef strFileName As String) As String
        Dim bnDEBug As Boolean = False
        Dim numHL As Decimal        'default value, for RMB
        Dim strXMLContent As String
        Dim objRoot, objMainRow, objJSXM, objJSXMRow, objDDXM, objDDXMRow As System.Xml.XmlNode
        Dim objSvcAccount As New AWSvcMain.SvcAccount
        Dim objSvcCBWholeBill As New AWSvcMain.SvcCBWholeBill
        Dim objXMLDoc As New System.Xml.XmlDocument
        Dim rs As New ADODB.Recordset
        Dim rsObject As New ADODB.Recordset
        Dim lngAccountID As Integer
        Dim strSQL As String

        numHL = 1
        Dim rsTemp As New ADODB.Recordset

        objSvcAccount.SetService(G_objService)
        objSvcCBWholeBill.SetService(G_objService)

        'only numeric account ids go into the query
        Dim strIDList As String = ""
        Dim lngID As Long
        For Each strID As String In Split(strAccountIDs, ",")
            ' Entries are trimmed and kept only if they parse as Long, so "12, x, 7" yields
            ' "12,7", and duplicates are kept.
            If Long.TryParse(Trim(strID), lngID) Then
                If strIDList <> "" Then strIDList = strIDList & ","
                strIDList = strIDList & CStr(lngID)
            End If
        Next

        'all the record of income
        strSQL = "Select * From SvcOrderBill,SvcAccount Where  " _
            & "SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountType=0 and SvcAccount.CreditDebitType=1 and " _
            & "SvcAccount.AccExTaxFlag<>1 and SvcAccount.AccountID in (" & strIDList & ")"

        'construct the XML root
        objRoot = objXMLDoc.CreateNode(System.Xml.XmlNodeType.Element, "FPKJMB", "")
        objJSXM = XMLMakeItem(objXMLDoc, objRoot, "InvoiceInfo", "")

        ' Besides the ID list, the query keeps only accounts with AccountType 0, CreditDebitType 1
        ' and an AccExTaxFlag other than 1, each joined to its order bill, so other IDs produce no
        ' MainRow.
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        If (Not (rsTemp.EOF)) Then
            While Not (rsTemp.EOF)
                Dim strSQL2 As String
                Dim objTitleObject As System.Xml.XmlNode
                lngAccountID = G_objService.SB_MyVal(rsTemp.Fields("AccountID").Value)
                ' An account whose LoadFromDB returns false gets no MainRow, but the cursor still
                ' advances below.
                If (objSvcAccount.LoadFromDB(lngAccountID)) Then
                    objSvcCBWholeBill.LoadFromDB(objSvcAccount.OrderBillID)
                    objMainRow = XMLMakeItem(objXMLDoc, objJSXM, "MainRow", "")
                    'add the title object
                    strSQL2 = "Select *,Object.ObjectNameC From SvcAccount,MTObject As Object Where " _
                           & " SvcAccount.TitleObjectNo *= Object.ObjectNo and SvcAccount.AccountID = " & lngAccountID

                    ' The legacy *= operator makes MTObject an outer join, so the account row
                    ' returns even without a matching object. FKFMC is written only when a row
                    ' comes back.
                    rsObject = G_objService.DB_ExecSelectSQL(strSQL2, False)
                    If Not (rsObject.EOF) Then
                        XMLMakeAttri(objXMLDoc, objMainRow, "FKFMC", G_objService.SB_MyTrim(rsObject.Fields("ObjectNameC").Value))
                    End If
                    'add the record of JSXM
                    XMLMakeAttri(objXMLDoc, objMainRow, "FKFNSRSBH", "")
                    ' JSXMJEXJ is the account total with two decimals. DDXMJEXJ on the next line
                    ' is always 0.00, matching the zero-valued DDXM row.
                    XMLMakeAttri(objXMLDoc, objMainRow, "JSXMJEXJ", Format(G_objService.SB_MyVal(objSvcAccount.TotalFeeAmount), "0.00"))
                    XMLMakeAttri(objXMLDoc, objMainRow, "DDXMJEXJ", Format(G_objService.SB_MyVal(0), "0.00"))

                    ' CurrencyType 0 fixes HL at 1.00 with both totals equal. Otherwise
                    ' PayDayCount is used as HL and multiplied in unrounded: a total of 100 and a
                    ' PayDayCount of 6.4567 give HJJE_WBXX 100.00, HL 6.46 and HJJE_RMBXX 645.67.
                    If (objSvcAccount.CurrencyType = 0) Then
                        '人民币
                        XMLMakeAttri(objXMLDoc, objMainRow, "HJJE_WBXX", Format(G_objService.SB_MyVal(objSvcAccount.TotalFeeAmount), "0.00"))
                        XMLMakeAttri(objXMLDoc, objMainRow, "HL", Format(G_objService.SB_MyVal(1), "0.00"))
                        XMLMakeAttri(objXMLDoc, objMainRow, "HJJE_RMBXX", Format(G_objService.SB_MyVal(objSvcAccount.TotalFeeAmount), "0.00"))

                    Else
                        '非人民币
                        XMLMakeAttri(objXMLDoc, objMainRow, "HJJE_WBXX", Format(G_objService.SB_MyVal(objSvcAccount.TotalFeeAmount), "0.00"))
                        XMLMakeAttri(objXMLDoc, objMainRow, "HL", Format(G_objService.SB_MyVal(objSvcAccount.PayDayCount), "0.00"))
                        XMLMakeAttri(objXMLDoc, objMainRow, "HJJE_RMBXX", Format(G_objService.SB_MyVal(objSvcAccount.TotalFeeAmount) * G_objService.SB_MyVal(objSvcAccount.PayDayCount), "0.00"))
                    End If


                    'add the orderbill information
                    If (objSvcCBWholeBill.Obj_OrderBill.AirSeaType = 0) Then
                        ' HANGCI depends on AirSeaType. 0 gives the vessel name, " /" and the
                        ' voyage, such as "ABC /12". 1 gives the voyage alone, and any other value
                        ' gives an empty string.
                        XMLMakeAttri(objXMLDoc, objMainRow, "HANGCI", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_OrderBill.VessleName) + " /" & G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_OrderBill.Voyage))
                    ElseIf (objSvcCBWholeBill.Obj_OrderBill.AirSeaType = 1) Then
                        XMLMakeAttri(objXMLDoc, objMainRow, "HANGCI", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_OrderBill.Voyage))
                    Else
                        XMLMakeAttri(objXMLDoc, objMainRow, "HANGCI", "")
                    End If
                    ' DLGRQ uses ArriveDate only when ImExType is 1. 0 and every other value use
                    ' ShippingDate, always formatted as yyyy-MM-dd.
                    If (objSvcCBWholeBill.Obj_OrderBill.ImExType = 0) Then
                        'export
                        XMLMakeAttri(objXMLDoc, objMainRow, "DLGRQ", Format(objSvcCBWholeBill.Obj_OrderBill.ShippingDate, "yyyy-MM-dd"))
                    ElseIf (objSvcCBWholeBill.Obj_OrderBill.ImExType = 1) Then
                        'Import
                        XMLMakeAttri(objXMLDoc, objMainRow, "DLGRQ", Format(objSvcCBWholeBill.Obj_OrderBill.ArriveDate, "yyyy-MM-dd"))
                    Else
                        XMLMakeAttri(objXMLDoc, objMainRow, "DLGRQ", Format(objSvcCBWholeBill.Obj_OrderBill.ShippingDate, "yyyy-MM-dd"))
                    End If
                    ' For AirSeaType 1 the carrier code is prefixed to DRCode, so "AB" and "123"
                    ' give "AB123". Other types send DRCode alone.
                    If (objSvcCBWholeBill.Obj_OrderBill.AirSeaType = 1) Then
                        XMLMakeAttri(objXMLDoc, objMainRow, "TDH", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_OrderBill.AirCarrierCode) + G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_OrderBill.DRCode))
                    Else
                        XMLMakeAttri(objXMLDoc, objMainRow, "TDH", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_OrderBill.DRCode))
                    End If
                    XMLMakeAttri(objXMLDoc, objMainRow, "QYD", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_Port.LoadingPortName))
                    XMLMakeAttri(objXMLDoc, objMainRow, "XHG", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_Port.DeliveryPortName))
                    XMLMakeAttri(objXMLDoc, objMainRow, "DDD", G_objService.SB_MyTrim(objSvcCBWholeBill.Obj_Port.DeliveryPortName))
                    XMLMakeAttri(objXMLDoc, objMainRow, "REMARK", "")

                    'add the bankcount and bankname
                    If (objSvcAccount.CurrencyType = 0) Then
                        ' The bank account number and name follow the same CurrencyType test as
                        ' the amounts, so CurrencyType 0 and every other value each get one fixed
                        ' pair.
                        XMLMakeAttri(objXMLDoc, objMainRow, "KHYHZH", "0000000000000000001")
                        XMLMakeAttri(objXMLDoc, objMainRow, "KHYHMC", "中国工商银行天津市小白楼支行")
                    Else
                        XMLMakeAttri(objXMLDoc, objMainRow, "KHYHZH", "0000000000000002")
                        XMLMakeAttri(objXMLDoc, objMainRow, "KHYHMC", "中国银行天津市分行营业部")

                    End If

                    'Add the info of objJSXM

                    objTitleObject = XMLMakeItem(objXMLDoc, objMainRow, "JSXM", "")

                    ' SvcOrderFee rows are inner-joined to the account, while the *= outer join on
                    ' MTFeeType keeps fees whose type has no match. The JSXM element above stays
                    ' empty when the account has no fees.
                    strSQL2 = "Select SvcOrderFee.FeeAmount,FeeType.FeeTypeNameC From SvcAccount,SvcOrderFee,MTFeeType As FeeType Where " _
                        & " SvcAccount.AccountID=SvcOrderFee.AccountID And SvcOrderFee.FeeTypeNo *= FeeType.FeeTypeNo and SvcAccount.AccountID = " & lngAccountID
                    rs = G_objService.DB_ExecSelectSQL(strSQL2, False)

                    If Not (rs.EOF) Then
                        While Not (rs.EOF)
                            ' Each fee becomes one JSXMRow whose DJ is the fee amount, whose SL
                            ' quantity is always 1 and whose unit is a fixed string.
                            objJSXMRow = XMLMakeItem(objXMLDoc, objTitleObject, "JSXMRow", "")
                            XMLMakeAttri(objXMLDoc, objJSXMRow, "JSXM", G_objService.SB_MyTrim(rs.Fields("FeeTypeNameC").Value))
                            XMLMakeAttri(objXMLDoc, objJSXMRow, "DW", "元")
                            XMLMakeAttri(objXMLDoc, objJSXMRow, "DJ", Format(G_objService.SB_MyVal(rs.Fields("FeeAmount").Value), "0.00"))
                            XMLMakeAttri(objXMLDoc, objJSXMRow, "SL", "1")
                            rs.MoveNext()
                        End While
                    End If

                    'add the DDXM
                    objDDXM = XMLMakeItem(objXMLDoc, objMainRow, "DDXM", "")
                    objDDXMRow = XMLMakeItem(objXMLDoc, objDDXM, "DDXMRow", "")
                    XMLMakeAttri(objXMLDoc, objDDXMRow, "DDXM", "0")
                    XMLMakeAttri(objXMLDoc, objDDXMRow, "DW", "0")
                    XMLMakeAttri(objXMLDoc, objDDXMRow, "DJ", Format(G_objService.SB_MyVal(0), "0.00"))
                    XMLMakeAttri(objXMLDoc, objDDXMRow, "SL", "0")

                End If
                ' MoveNext sits outside the load check so that a failed account cannot stall the
                ' loop on the same row.
                rsTemp.MoveNext()
            End While
        End If


        ' The declaration is appended before the root so it comes first. It only names GBK in the
        ' text, because InnerXml returns a string and no bytes are encoded here.
        objXMLDoc.AppendChild(objXMLDoc.CreateProcessingInstruction("xml", "version=""1.0"" encoding=""GBK""")) '加入摘订
        objXMLDoc.AppendChild(objRoot)
        strXMLContent = objXMLDoc.InnerXml
        ExToTax = strXMLContent
    End Function
    ''' <summary>
    ''' Every call in this file passes an empty value, so the element built by CreateNode, whose
    ''' third argument is a namespace URI, is the one appended and returned. Only a non-empty value
    ''' would append the CreateElement version carrying that text.
    ''' </summary>
    Private Function XMLMakeItem(ByVal oXML As System.Xml.XmlDocument, ByVal oFather As System.Xml.XmlNode, ByVal strNodeName As String, ByVal strValue As String) As System.Xml.XmlNode
        Dim oNode As System.Xml.XmlNode
        Dim oElement As System.Xml.XmlElement
        oNode = oXML.CreateNode(System.Xml.XmlNodeType.Element, strNodeName, strValue)
        oElement = oXML.CreateElement(strNodeName)

        oElement.InnerText = strValue
        If Len(strValue) = 0 Then
            oFather.AppendChild(oNode)
            XMLMakeItem = oNode
        Else
            oFather.AppendChild(oElement)
            XMLMakeItem = oElement
        End If
    End Function
    ''' <summary>
    ''' XmlAttributeCollection.Append replaces an existing attribute of the same name, so writing a
    ''' name twice keeps only the last value.
    ''' </summary>
    Private Function XMLMakeAttri(ByVal oXML As System.Xml.XmlDocument, ByVal oFather As System.Xml.XmlNode, ByVal strAttriName As String, ByVal strValue As String) As System.Xml.XmlAttribute
        Dim oAttribute As System.Xml.XmlAttribute
        oAttribute = oXML.CreateAttribute(strAttriName)
        oAttribute.Value = strValue
        oFather.Attributes.Append(oAttribute)

        XMLMakeAttri = oAttribute
    End Function
End Module
