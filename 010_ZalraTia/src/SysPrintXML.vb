' Turns a print template request into an XML string. SetService must run first, because every data
' builder reads the shared G_objService it stores. GetXMLPrint has modSysXMLTemplet create the
' document and root. It then either builds a form list for lType 100, or picks a data builder by
' template index, attaches the DTApps node and adds grid sections. The PrtFormType enum holds the
' template indexes that the Select Case compares against.
Imports System.Xml
Imports CalvoBex
Public Class SysPrintXML

    Private strErrorMsg As String

    ''' <summary>
    ''' The function always returns True. The stored reference serves every later call, so calling
    ''' it again replaces the service for all modules.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        G_objService = objSvc
        SetService = True
    End Function

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Function GetXMLPrint(ByVal lType As Integer, ByVal lTempletIdx As Integer, ByVal lMainKey As Integer, ByVal strAttachSQL As String, ByVal lOther As Integer, ByVal strOther As String) As String
        Dim objApps As XmlNode
        Dim objRoot As XmlNode
        Dim objDoc As New XmlDocument
        ' objRoot starts as Nothing and is filled by MakeXMLFile through its ByRef argument. When
        ' that call returns False, nothing else is built and the result is an empty string.
        objRoot = Nothing

        If modSysXMLTemplet.MakeXMLFile(objDoc, objRoot) Then
            ' Type 100 is the form-list request. It gets an empty DTApps, takes its data from
            ' modSysPrtFormList, and gets neither the StdCnt attribute nor any grid sections.
            If lType <> 100 Then
                ' DTApps is created on every path past MakeXMLFile, so a successful call always
                ' yields a DTApps node in the output.
                objApps = objDoc.CreateElement("DTApps")
                ' Each case stamps StdCnt=300 on DTApps, then lets one builder fill it, and each
                ' builder receives lTempletIdx. Several indexes share a builder: GetHBLSea serves
                ' 106, 138, 175, 176 and 177, and GetMBLSea serves 105, 178, 179 and 180. An index
                ' with no case, such as 530, leaves DTApps empty and without StdCnt, but it still
                ' gets grids.
                Select Case lTempletIdx
                    Case PrtFormType.PrtSvcMBLSea
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        SvcMBLSea.GetMBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcHBLSea
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillSea.GetHBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcHBLFEE
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillSea.GetHBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtModInvoice
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        ModInvoice.GetInvoice(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcCheckNote
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        ModInvoice.GetCheckNote(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtChkPayment
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        ModInvoice.GetChkPayment(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtWmsinitem
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        MoWMSInItem.GetWMSInItem(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtTruckBill
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        MoSvcTruckBill.GetTruckBill(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcHBLSeaC
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillSea.GetHBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcHBLAir
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillSea.GetHBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcHBLAirC
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillSea.GetHBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcMBLSeaC
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        SvcMBLSea.GetMBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcMBLAir
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        SvcMBLSea.GetMBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcMBLAirC
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        SvcMBLSea.GetMBLSea(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtWmsinitemCome
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        MoWMSInItem.GetWMSInItemCome(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.prtSvccusBill
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        MoSvcCusbill.GetCusBill(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.prtcustomDoc
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        MoCustomDoc.GetCusDoc(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.prtPreCusBill
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modPreCusBill.GetPreCusBill(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    ' Index 4010025 gets only the StdCnt attribute; no builder adds data for it.
                    Case 4010025
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                    Case PrtFormType.PrtSvcHBLZT
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillZT.GetHBLSeaZT(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcHBLZTFee
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcHBillZT.GetHBLSeaZT(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtSvcorbl
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcObl.GetSvcorblString(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.TMSPrtCBL
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcObl.GetTMSCBL(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.TMSInvoice
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcInvoice.GetTMSInvoiceString(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.TMSTransItem
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcObl.GetTMSTransItem(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.PrtChkPayment2
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        ModInvoice.GetChkPayment2(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.CRMQuote
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcObl.GetCRMQuote(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                    Case PrtFormType.CRMAgreement
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        ' GetCRMAgreement is the only builder that is given the main key as a
                        ' string.
                        modSvcObl.GetCRMAgreement(objDoc, objApps, lTempletIdx, CStr(lMainKey), strAttachSQL)
                    Case PrtFormType.CRMByMail
                        modSysXML.XMLAttrAdd(objDoc, objApps, "StdCnt", 300)
                        modSvcObl.GetCRMByMail(objDoc, objApps, lTempletIdx, lMainKey, strAttachSQL)
                End Select
                ' DTApps is appended before the grid call, so it is already in the root when
                ' GetXMLDataGrids runs.
                objRoot.AppendChild(objApps)
                modSysXMLGrid.GetXMLDataGrids(objDoc, objRoot, lTempletIdx, strAttachSQL, lMainKey)
                GetXMLPrint = objDoc.InnerXml
            Else
                objApps = objDoc.CreateElement("DTApps")
                objRoot.AppendChild(objApps)
                modSysPrtFormList.GetXMLDataFormList(objDoc, objRoot, lTempletIdx, strAttachSQL)
            End If
            ' Both branches end here, so the returned text includes everything added to the
            ' document after MakeXMLFile.
            GetXMLPrint = objDoc.InnerXml
        Else
            GetXMLPrint = ""
        End If
    End Function

    ''' <summary>
    ''' The values are the lTempletIdx codes that the Select Case matches, and they are not
    ''' contiguous. Adding a form therefore means adding both a member here and a case in
    ''' GetXMLPrint.
    ''' </summary>
    Private Enum PrtFormType As Integer
        PrtSvcMBLSea = 105
        PrtSvcHBLSea = 106
        PrtSvcHBLFEE = 138
        PrtModInvoice = 170
        PrtSvcCheckNote = 171
        PrtChkPayment = 172
        PrtWmsinitem = 173
        PrtTruckBill = 174
        PrtSvcHBLSeaC = 175
        PrtSvcHBLAir = 176
        PrtSvcHBLAirC = 177
        PrtSvcMBLSeaC = 178
        PrtSvcMBLAir = 179
        PrtSvcMBLAirC = 180
        PrtWmsinitemCome = 181
        prtSvccusBill = 182
        prtcustomDoc = 183
        prtPreCusBill = 185
        PrtSvcHBLZT = 190
        PrtSvcHBLZTFee = 191
        PrtSvcorbl = 509
        TMSPrtCBL = 510
        TMSTransItem = 511
        PrtChkPayment2 = 8501
        TMSInvoice = 8502
        CRMQuote = 8503
        CRMAgreement = 8504
        CRMByMail = 8505
        TMSPrtCBLNew = 530
    End Enum

End Class
