' Turns one master bill, whose numeric ID arrives as text, into a UN/EDIFACT IFCSUM interchange
' returned as a single string. GetAPCXML writes the headers, bill totals, transport, ports, dates
' and parties. It then writes one consignment group per house bill listed in SvcHBill, or one
' group from the master bill itself when none is listed. GetHBLCount feeds the header counts, and
' FormatShipper prepares free text. All database work goes through the shared G_objService, which
' must be set first.
Option Strict Off
Option Explicit On

Imports System.Text.Encoding

Module modAPC
    Public Function GetAPCXML(ByVal lType As Long, ByVal strOBLIDs As String, ByRef strFileName As String) As String
        Dim lngCount As Integer
        Dim lngNo As Integer
        Dim objSvcCBWholeBill As New AWSvcMain.SvcCBWholeBill
        Dim objSvcCBPartBill As New AWSvcMain.SvcCBPartBill

        objSvcCBWholeBill.SetService(G_objService)
        objSvcCBPartBill.SetService(G_objService)

        objSvcCBWholeBill.LoadFromDB(CDbl(strOBLIDs))

        Dim rsTemp As ADODB.Recordset
        Dim strTemp As String = ""
        ' This is the interchange and message reference: "SHA" plus the trimmed bill ID, so bill
        ' 1234 gives "SHA1234". The same value is repeated in UNH, UNT and UNZ.
        Dim strSndr As String = "SHA" & Trim(objSvcCBWholeBill.Obj_OrderBill.OrderBillID)
        Dim strToday As String = Format(Today, "yyMMdd") & ":" & Format(TimeOfDay, "HHmm")
        Dim strOutput As String

        ' UNA declares ':' as the component separator, '+' as the element separator, '?' as the
        ' release character and the apostrophe as the segment terminator, which are the characters
        ' FormatShipper escapes. strToday is six date digits, a colon and four time digits from
        ' the local clock.
        strTemp = strTemp & "UNA:+.? ''UNB+UNOA:2+APCSH:SH+APCAU:SH+" & strToday & "+" & strSndr & "'"
        strToday = "UNH+" & strSndr & "+IFCSUM:S:93A:UN:NIG001'"
        strTemp = strTemp & strToday

        strOutput = ""
        strOutput = "9"
        strTemp = strTemp & "BGM+621+" & objSvcCBWholeBill.Obj_OrderBill.DRCode & "+" & strOutput & "'"

        strTemp = strTemp & "CNT+7:" & objSvcCBWholeBill.Obj_Quantity.WeightCount & "'"
        ' GetHBLCount never returns less than 1, which matches the single consignment written
        ' below when the bill has no house bills.
        lngCount = GetHBLCount(objSvcCBWholeBill.Obj_OrderBill.OrderBillID)
        strTemp = strTemp & "CNT+10:" & lngCount & "'"
        strTemp = strTemp & "CNT+11:" & objSvcCBWholeBill.Obj_Quantity.QuantityCount & "'"
        strTemp = strTemp & "CNT+15:" & objSvcCBWholeBill.Obj_Quantity.VolumnCount & "'"
        strTemp = strTemp & "CNT+ZCW:" & objSvcCBWholeBill.Obj_Quantity.FeeWeightCount & "'"

        strTemp = strTemp & "TDT+20+" & objSvcCBWholeBill.Obj_OrderBill.DRCode & "+4++" & objSvcCBWholeBill.Obj_OrderBill.AirCarrierCode _
         & "+++:::" & objSvcCBWholeBill.Obj_OrderBill.Voyage & "'"

        ' Only the last three characters of each port number are sent, so "ABCDE" becomes "CDE",
        ' and shorter values pass whole.
        strTemp = strTemp & "LOC+5+" & Microsoft.VisualBasic.Right(objSvcCBWholeBill.Obj_Port.LoadingPortNo, 3) & "'"
        strTemp = strTemp & "LOC+8+" & Microsoft.VisualBasic.Right(objSvcCBWholeBill.Obj_Port.DeliveryPortNo, 3) & "'"

        strTemp = strTemp & "DTM+189:" & Format(objSvcCBWholeBill.Obj_OrderBill.ShippingDate, "yyyyMMdd") & ":102'"
        strTemp = strTemp & "DTM+232:" & Format(objSvcCBWholeBill.Obj_OrderBill.ArriveDate, "yyyyMMdd") & ":102'"

        strTemp = strTemp & "NAD+MS+APCSH'"
        strTemp = strTemp & "CTA+IC+AIREXPORT:" & G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.encOfficeNo, objSvcCBWholeBill.Obj_OrderBill.OPNo) & "'"

        strTemp = strTemp & "COM+airexport@forwarder-office.example:EM'"
        strTemp = strTemp & "COM+00862155501000:TE'"
        strTemp = strTemp & "COM+00862155501001:FX'"

        strTemp = strTemp & "NAD+MR+APCAU'"

        rsTemp = G_objService.DBConnection.Execute("Select HBillID From SvcHBill where OrderBillID=" & objSvcCBWholeBill.Obj_OrderBill.OrderBillID)

        If Not (rsTemp.EOF) Then
            lngNo = 0
            While Not (rsTemp.EOF)
                ' A house bill whose load fails is skipped without output, and lngNo counts only
                ' loaded ones, so CNI numbers stay consecutive from 1.
                If (objSvcCBPartBill.LoadFromDB(rsTemp.Fields("HBillID").Value)) Then
                    lngNo = lngNo + 1
                    strTemp = strTemp & "CNI+" & lngNo & "+" & objSvcCBPartBill.Obj_HBill.BLCode & "'"
                    ' Party names and cargo text pass through FormatShipper, so their separators
                    ' are escaped and the text is split into 35-character components, while
                    ' numeric quantities are written as they are.
                    strTemp = strTemp & "NAD+CZ++" & FormatShipper(objSvcCBPartBill.Obj_Shipper.Shipper) & "'"
                    strTemp = strTemp & "NAD+CN++" & FormatShipper(objSvcCBPartBill.Obj_Shipper.Consignee) & "'"
                    strTemp = strTemp & "NAD+NI++" & FormatShipper(objSvcCBPartBill.Obj_Shipper.Notifier) & "'"
                    strTemp = strTemp & "GID++" & objSvcCBPartBill.Obj_Quantity.QuantityCount & ":CTNS'"
                    strTemp = strTemp & "FTX+AAA+++" & FormatShipper(objSvcCBPartBill.Obj_CargoName.CargoName) & "'"
                    strTemp = strTemp & "MEA+WT+G+KGM:" & objSvcCBPartBill.Obj_Quantity.WeightCount & "'"
                    strTemp = strTemp & "MEA+WT+G+MTQ:" & objSvcCBPartBill.Obj_Quantity.VolumnCount & "'"
                    strTemp = strTemp & "MEA+WT+G+KGM:" & objSvcCBPartBill.Obj_Quantity.FeeWeightCount & "'"
                End If
                rsTemp.MoveNext()
            End While
        Else
            'there is no HBL under this cbwholebill
            lngNo = lngNo + 1
            ' With no house bill rows, one consignment numbered 1 is built from the master bill's
            ' own HBill, shipper, quantity and cargo data.
            strTemp = strTemp & "CNI+1+" & objSvcCBWholeBill.Obj_HBill.BLCode & "'"
            strTemp = strTemp & "NAD+CZ++" & FormatShipper(objSvcCBWholeBill.Obj_Shipper.Shipper) & "'"
            strTemp = strTemp & "NAD+CN++" & FormatShipper(objSvcCBWholeBill.Obj_Shipper.Consignee) & "'"
            strTemp = strTemp & "NAD+NI++" & FormatShipper(objSvcCBWholeBill.Obj_Shipper.Notifier) & "'"
            strTemp = strTemp & "GID++" & objSvcCBWholeBill.Obj_Quantity.QuantityCount & ":CTNS'"
            strTemp = strTemp & "FTX+AAA+++" & FormatShipper(objSvcCBWholeBill.Obj_CargoName.CargoName) & "'"
            strTemp = strTemp & "MEA+WT+G+KGM:" & objSvcCBWholeBill.Obj_Quantity.WeightCount & "'"
            strTemp = strTemp & "MEA+WT+G+MTQ:" & objSvcCBWholeBill.Obj_Quantity.VolumnCount & "'"
            strTemp = strTemp & "MEA+WT+G+KGM:" & objSvcCBWholeBill.Obj_Quantity.FeeWeightCount & "'"
        End If
        rsTemp.Close()
        strTemp = strTemp & "UNT++" & strSndr & "'"
        ' The UNZ count is the number of messages, which is always one here.
        strTemp = strTemp & "UNZ+1+" & strSndr & "'"

        GetAPCXML = strTemp
    End Function

    Private Function GetHBLCount(ByVal lOBLID As Integer) As Integer
        Dim lngCount As Integer
        Dim rsTemp As ADODB.Recordset

        lngCount = 0
        rsTemp = G_objService.DBConnection.Execute("Select HBillID From SvcHBill Where OrderBillID=" & lOBLID)

        While Not (rsTemp.EOF)
            lngCount = lngCount + 1
            rsTemp.MoveNext()
        End While
        rsTemp.Close()

        If (lngCount > 0) Then
            GetHBLCount = lngCount
        Else
            GetHBLCount = 1
        End If

    End Function
    ''' <summary>
    ''' Escapes EDIFACT special characters in free text, then cuts it into at most five components
    ''' of up to 35 characters joined by ':'. Text beyond the fifth component is dropped, and empty
    ''' text gives an empty result.
    ''' </summary>
    Public Function FormatShipper(ByVal strShipper As String) As String

        Dim shipper As String
        Dim temp As String
        Dim line_Num As Integer
        Dim RName As String
        Dim Rname_Num As Integer
        Dim char_Num As Integer
        Dim vbChar_Num As Integer

        ' '?' must be doubled first, because doing it after the other replacements would double
        ' the release characters they add and turn "+" into "??+".
        strShipper = Replace(strShipper, "?", "??")
        strShipper = Replace(strShipper, ":", "?:")
        strShipper = Replace(strShipper, "'", "?'")
        strShipper = Replace(strShipper, "+", "?+")

        Rname_Num = Len(strShipper)
        char_Num = 1
        shipper = ""
        line_Num = 0

        ' Rname_Num counts the characters left, including added '?' characters. For 80 escaped
        ' characters, chunk one takes 35 and leaves 45, chunk two takes 35 and leaves 10, and
        ' chunk three takes the last 10.
        While Rname_Num > 0
            RName = Mid(strShipper, char_Num, 35)
            ' A chunk ending in an unpaired release character "?" is cut to 34 characters. The "?" then
            ' starts the next chunk together with the character it escapes.
            temp = Microsoft.VisualBasic.Right(RName, (Len(RName) - Len(RName.TrimEnd("?"c))) Mod 2)
            ' temp is '?' only when the chunk ends in an odd run of '?'. "ab?" has one trailing
            ' '?' and is cut, while "ab??" ends in an escaped pair, gives an empty temp and keeps
            ' all 35.
            Select Case temp
                Case "?"
                    RName = Mid(RName, 1, 34)
                    vbChar_Num = 34
                Case Else
                    vbChar_Num = 35
            End Select
            ' A ':' follows a chunk only if text remains and fewer than four chunks precede it, so
            ' the last chunk and any fifth chunk never get a trailing separator.
            If Rname_Num - vbChar_Num > 0 And line_Num < 4 Then
                shipper = shipper & RName & ":"
            Else
                shipper = shipper & RName
            End If
            char_Num = char_Num + vbChar_Num
            Rname_Num = Rname_Num - vbChar_Num
            line_Num = line_Num + 1
            If line_Num = 5 Then
                Exit While
            End If
        End While

        FormatShipper = shipper

    End Function

End Module
