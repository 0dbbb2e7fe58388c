' Builds the body of an order-bill message from one bill row and returns it for the caller to
' wrap. GetOrderBill_back joins the bill to its cargo, shipper, quantity, vessel-voyage, customer
' and port rows by ID. It then appends records 10 (optional), 12, 14, 20, 21, 22, 40, 41, 44, 47
' and 60 in that order, each read from the same recordset. Fields are separated by ":" and each
' record ends with "'". Text values are escaped first so that they cannot introduce those
' characters. All database access goes through the shared G_objService connection.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Module modOBLSvc_Back
#Region "Private constant"

    ''' <summary>
    ''' Joins the lines inside one multi-line party or text record.
    ''' </summary>
    Private Const SEPERATE_SHIPPER As String = ":"
    ''' <summary>
    ''' The number of text lines placed in one record before a new record with the same header
    ''' starts.
    ''' </summary>
    Private Const MAX_LEN_OF_SHIPPER As Integer = 6

#End Region

#Region "主函数"


    Public Function GetOrderBill_back(ByVal lID As Long, ByVal bShow10 As Boolean) As String


        Dim rsShipment As Recordset
        rsShipment = New Recordset
        Dim sMessage As String
        Dim sSQL As String
        Dim i As Long

        sSQL = "Select * from SvcOrderBill,SvcOrderCargoName,SvcOrderShipper,SvcOrderQuantity,SvcOrderDisVslvoyage,SvcOrderCustomer,SvcOrderPort"
        sSQL = sSQL & " Where SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
        sSQL = sSQL & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        sSQL = sSQL & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        sSQL = sSQL & " And SvcOrderBill.OrderDisVslvoyageID=SvcOrderDisVslvoyage.OrderDisVslvoyageID"
        sSQL = sSQL & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
        sSQL = sSQL & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
        sSQL = sSQL & " And (SvcOrderBill.OrderBillID=" & lID & ")"

        ' The bill ID is concatenated into the SQL, and each joined table must hold a matching
        ' row, or the bill yields no row at all.
        rsShipment = G_objService.DBConnection.Execute(sSQL)

        ' When no row matches, no records are added and the function returns Nothing, which
        ' callers concatenating with & treat as empty.
        If rsShipment.EOF = False Then
            If bShow10 = True Then
                'Call Shipment Function
                sMessage = sMessage & modOBLSvc.Get10(rsShipment)
            End If

            sMessage = sMessage & Get12(rsShipment)
            sMessage = sMessage & Get14(rsShipment)
            sMessage = sMessage & Get20(rsShipment)
            sMessage = sMessage & Get21(rsShipment)
            sMessage = sMessage & Get22(rsShipment)
            sMessage = sMessage & Get40(rsShipment)
            sMessage = sMessage & Get41(rsShipment)
            sMessage = sMessage & Get44(rsShipment)
            sMessage = sMessage & Get47(rsShipment)
            sMessage = sMessage & Get60(rsShipment)
        End If
        ' The recordset is closed on both paths, so it is no longer readable once this function
        ' returns.
        rsShipment.Close()

        Return sMessage

    End Function

#End Region

#Region "格式化函数"

    Public Function FormatField_back(ByVal strValue As String, ByVal lMaxLen As Long) As String

        ' Doubling "?" must come first; otherwise the "?" produced for ":" would be doubled too.
        ' For example, "a:b?" becomes "a:b??" and then "a?b??". An apostrophe would end the record
        ' early, so it becomes "~".
        strValue = Replace(strValue, "?", "??")
        strValue = Replace(strValue, ":", "?")
        strValue = Replace(strValue, "'", "~")


        If strValue Is Nothing Then
            strValue = ""
        End If

        ' A positive length fixes the width through SB_GetStringFixLength; zero or a negative
        ' length leaves the escaped text as it is.
        If lMaxLen > 0 Then
            FormatField_back = G_objService.SB_GetStringFixLength(strValue, CInt(lMaxLen), False)
        Else
            FormatField_back = strValue
        End If

    End Function

    Public Function FormatDate_back(ByVal vValue As Object) As String

        Dim sReturn As String
        ' CDate raises an error for a value that is not a date. Removing the hyphens turns a
        ' hyphen-separated date into digits only.
        sReturn = G_objService.GetShowDate(CDate(vValue))
        If sReturn <> "" Then
            sReturn = Replace(sReturn, "-", "")
        End If

        FormatDate_back = sReturn

    End Function

    Public Function FormatNum_back(ByVal dValue As Double, ByVal lPoint As Long) As String
        Dim i As Long
        Dim s As String
        If lPoint = 0 Then
            FormatNum_back = Format(dValue, "0")
        Else
            ' Builds one "0" per decimal place, e.g. lPoint 3 gives the format "0.000", so 12.5
            ' becomes "12.500".
            For i = 1 To lPoint
                s = s & "0"
            Next
            FormatNum_back = Format(dValue, "0." & s)
        End If
    End Function

    Public Function FormatShipper_back(ByVal strHeader As String, ByVal strShipper As String, ByVal lUserLen As Long) As String

        Dim strTmp(29) As String
        Dim strNew(29) As String
        Dim sResult As String
        Dim i As Long

        Dim lCount As Long
        Dim lLen As Integer

        Dim lPos As Long
        Dim j As Long

        Dim sTemp As String

        strShipper = Replace(strShipper, "?", "??")
        strShipper = Replace(strShipper, ":", "?")
        strShipper = Replace(strShipper, "'", "~")
        ' Escaping runs before line breaks become ":", so the only colons left in the text are
        ' line boundaries.
        strShipper = Replace(strShipper, vbNewLine, ":")

        For i = 1 To G_objService.SB_SeperateGetCount(strShipper, ":")
            ' Only items 1 to 29 are taken, filling indexes 0 to 28; a later item is dropped.
            If i > 29 Then Exit For
            strTmp(i - 1) = G_objService.SB_SeperateGetItem(strShipper, i, ":")
        Next

        lCount = 0

        For i = 0 To 29
            ' At most 30 output lines are kept, and empty lines are skipped, so strNew is filled
            ' without gaps.
            If lCount > 29 Then ' Max
                Exit For
            End If
            lLen = Len(strTmp(i))
            If lLen = 0 Then
            ElseIf lLen > 35 Then
                ' This computes the number of 35-character pieces, rounded up. An 80-character
                ' line gives Int(114/35) = 3 pieces of 35, 35 and 10 characters.
                lPos = Int((Len(strTmp(i)) + 34) / 35)
                For j = 0 To lPos - 1
                    If lCount > 29 Then
                        Exit For
                    End If
                    strNew(lCount) = Mid(strTmp(i), j * 35 + 1, 35)
                    lCount = lCount + 1
                Next
            Else
                strNew(lCount) = strTmp(i)
                lCount = lCount + 1
            End If
        Next

        lUserLen = 0
        sTemp = strHeader
        For i = 0 To 29
            If strNew(i) <> "" Then
                ' Every sixth line closes a record with its terminator and line break, and the
                ' next record restarts with the same header. For example, 8 lines produce the
                ' header plus 6 lines, then the header plus 2 lines.
                If (i + 1) Mod MAX_LEN_OF_SHIPPER = 0 Then
                    sTemp = sTemp & strNew(i)
                    lUserLen = lUserLen + Len(strNew(i)) + 2
                    sResult = sResult & sTemp & "'" & vbNewLine
                    sTemp = strHeader
                Else
                    sTemp = sTemp & strNew(i) & SEPERATE_SHIPPER
                    lUserLen = lUserLen + Len(strNew(i)) + 2
                End If
            End If
        Next

        ' Leftover lines have their final separator trimmed. When the line count is a multiple of
        ' six, or there are no lines, the last record is the header alone followed by "'". This
        ' last record gets no line break; callers add it.
        If sTemp <> "" Then
            If sTemp <> strHeader And Right(sTemp, 1) = SEPERATE_SHIPPER Then
                sResult = sResult & Left(sTemp, Len(sTemp) - 1) & "'"
            Else
                sResult = sResult & sTemp & "'"
            End If
        End If

        FormatShipper_back = sResult

    End Function

#End Region

#Region "分项数据函数"


    Public Function Get10_back(ByVal rs As Recordset) As String
        Dim sMessage As String

        sMessage = "10::"

        ' The vessel name is cut to 35 characters and the voyage to 6. Four empty fields then come
        ' between the fixed "SNDRCD" and the date.
        sMessage = sMessage & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("VessleName").Value), 35) & ":"
        sMessage = sMessage & modOBLSvc.FormatField(G_objService.SB_MyTrim(rs.Fields("VOYAGE").Value), 6) & ":SNDRCD"

        sMessage = sMessage & ":"
        sMessage = sMessage & ":"
        sMessage = sMessage & ":"
        sMessage = sMessage & ":"
        sMessage = sMessage & modOBLSvc.FormatDate(rs.Fields("ShippingDate").Value) & "'" '发票日期

        Return sMessage & vbNewLine

    End Function
    Private Function Get12(ByVal rs As Recordset) As String

        Dim sMessage As String

        sMessage = "12::"

        sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rs.Fields("LoadingPortName").Value), 35) & ":"
        sMessage = sMessage & ":"
        sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rs.Fields("DischargePortName").Value), 35) & ":"
        sMessage = sMessage & ":"
        ' The delivery port allows 70 characters, while loading and discharge ports allow 35. An
        ' empty field follows each port.
        sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rs.Fields("DeliveryPortName").Value), 70) & ":"
        sMessage = sMessage & ":"

        sMessage = sMessage & "'"

        Return sMessage & vbNewLine

    End Function
    Private Function Get14(ByVal rs As Recordset) As String

        Dim sMessage As String

        sMessage = "14:::B:"

        sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rs.Fields("DRCode").Value), 20) & ":"

        sMessage = sMessage & ":"
        sMessage = sMessage & ":"
        sMessage = sMessage & ":"
        ' TransModeType is turned into its display text through the cTransModeType constant list,
        ' then cut to 9 characters.
        sMessage = sMessage & FormatField(G_objService.CO_ConvertToString(AllConstants.cTransModeType, CInt(rs.Fields("TransModeType").Value)), 9) & ":"

        ' A MstPayModeType value of 1 gives "C" and any other value gives "P".
        If G_objService.SB_MyVal(rs.Fields("MstPayModeType").Value) = 1 Then
            sMessage = sMessage & "C'"
        Else
            sMessage = sMessage & "P'"
        End If

        Return sMessage & vbNewLine

    End Function
    Private Function Get20(ByVal rs As Recordset) As String

        Dim sMessage As String

        ' The shipper text may span several "20" records. This function adds the final line break
        ' after the last one.
        sMessage = sMessage & modOBLSvc.FormatShipper("20::", G_objService.SB_MyTrim(rs.Fields("SHIPPER").Value), 0)

        Return sMessage & vbNewLine

    End Function
    Private Function Get21(ByVal rs As Recordset) As String

        Dim sMessage As String

        sMessage = sMessage & modOBLSvc.FormatShipper("21::", G_objService.SB_MyTrim(rs.Fields("Consignee").Value), 0)

        Return sMessage & vbNewLine

    End Function
    Private Function Get22(ByVal rs As Recordset) As String

        Dim sMessage As String

        sMessage = sMessage & modOBLSvc.FormatShipper("22::", G_objService.SB_MyTrim(rs.Fields("Notifier").Value), 0)

        Return sMessage & vbNewLine

    End Function
    Private Function Get40(ByVal rs As Recordset) As String

        Dim rsDet As Recordset
        Dim sMessage As String
        sMessage = ""

        ' "*=" is the older SQL Server outer-join syntax, so a container row whose type has no
        ' match is still listed, with an empty type name.
        rsDet = G_objService.DBConnection.Execute("Select ContainerTypeNameC,ContainerCount From SvcOrderContainer,MTContainerType Where  SvcOrderContainer.ContainerTypeNo *= MTContainerType.ContainerTypeNo And (OrderBillID=" & CLng(rs.Fields("OrderBillID").Value) & ")")

        If rsDet.EOF = False Then
            ' One "40" record is written per container row, each ending in the fixed "F". With no
            ' container rows, an empty string is returned.
            Do While rsDet.EOF = False
                sMessage = sMessage & "40:"

                sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rsDet.Fields("ContainerTypeNameC").Value), 35) & ":" '箱型代码
                sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rsDet.Fields("ContainerCount").Value), 6) & ":" '该箱型集装箱数量
                sMessage = sMessage & "F'"

                sMessage = sMessage & vbNewLine

                rsDet.MoveNext()
            Loop

        End If
        rsDet.Close()
        Return sMessage

    End Function
    Private Function Get41(ByVal rs As Recordset) As String

        Dim sMessage As String
        ' The fields are piece count with no decimals, an empty unit field, package text of up to
        ' 35 characters, weight with 1 decimal and volume with 3 decimals.
        sMessage = "41:001:::" '总的件数-
        sMessage = sMessage & FormatNum(G_objService.SB_MyTrim(rs.Fields("QuantityCount").Value), 0) & ":"

        sMessage = sMessage & ":" '计量单位
        sMessage = sMessage & FormatField(G_objService.SB_MyTrim(rs.Fields("Package").Value), 35) & ":"
        sMessage = sMessage & FormatNum(G_objService.SB_MyTrim(rs.Fields("WeightCount").Value), 1) & ":" '总重量
        sMessage = sMessage & FormatNum(G_objService.SB_MyTrim(rs.Fields("VolumnCount").Value), 3) & "'" '总体积

        Return sMessage & vbNewLine

    End Function
    Private Function Get44(ByVal rs As Recordset) As String

        Dim sMessage As String

        ' Marks and cargo name use a header with only one colon, unlike the "20::" to "22::" party
        ' records.
        sMessage = sMessage & modOBLSvc.FormatShipper("44:", G_objService.SB_MyTrim(rs.Fields("Mark").Value), 0)

        Return sMessage & vbNewLine

    End Function
    Private Function Get47(ByVal rs As Recordset) As String

        Dim sMessage As String

        sMessage = sMessage & modOBLSvc.FormatShipper("47:", G_objService.SB_MyTrim(rs.Fields("CargoName").Value), 0)

        Return sMessage & vbNewLine

    End Function
    Private Function Get60(ByVal rs As Recordset) As String

        Dim sMessage As String

        sMessage = "60::"
        ' The final record holds the pay mode text looked up from MstPayModeType through the
        ' cMstPayModeType constant list.
        sMessage = sMessage & G_objService.CO_ConvertToString(AllConstants.cMstPayModeType, CInt(rs.Fields("MstPayModeType").Value)) & "'"

        Return sMessage & vbNewLine

    End Function

#End Region

End Module
