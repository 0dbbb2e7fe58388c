' Builds settlement workbooks for house bills from an Excel template, and stores uploaded base64
' files against a house bill. MakeSettlementTax works through a comma-separated list of HBillIDs.
' For each bill it queries header data and two sets of confirmed charges, fills and extends a
' fresh copy of the template with EPPlus, and saves it under a per-user folder. It returns the
' paths of the saved files. UploadFile decodes a base64 payload to disk and records it through
' SvcOrderPic, using GetHBillByCusBLCode to turn a customer bill code into an HBillID.
Imports LanleTec
Imports CalraTix
Imports CalvoBex
Imports BelreRel

Imports System.IO
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Extractor
Imports NPOI.XSSF.UserModel
Imports NPOI.POIXMLProperties
Imports NPOI.OpenXml4Net
Imports NPOI.OpenXml4Net.OPC
Imports NPOI.OpenXmlFormats
Imports NPOI.OpenXmlFormats.Spreadsheet
Imports NPOI.OpenXml4Net.OPC.Internal
Imports NPOI.HSSF.Record
Imports NPOI.HSSF.Util
Imports OfficeOpenXml

Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' Returns one AccFile per bill that produced a workbook. A bill is skipped when it has neither
    ''' kind of charge row or no header row. Any exception is logged, ends the whole loop, and the
    ''' list gathered so far is still returned.
    ''' </summary>
    Public Shared Function MakeSettlementTax(ByVal G_objService As SysServer, ByVal strHBLIDs As String, ByVal strTax As String) As List(Of AccFile)
        Dim save As FileStream = Nothing
        ' Output folder is split by the value of parameter 101 from the service, so each caller
        ' writes into its own subfolder.
        Dim strFileURL As String = "E:\UpLoadFiels\RALSAREL\Settlement\" & G_objService.LG_GetParaStr(101) & "\"
        If Not System.IO.Directory.Exists(strFileURL) Then
            System.IO.Directory.CreateDirectory(strFileURL)
        End If
        Dim objAccList As New List(Of AccFile)
        Try


            ' Items are fetched by 1-based position. CInt throws on a non-numeric item, which
            ' jumps to the outer Catch and stops processing the remaining IDs.
            For i = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")

                Dim objaccfile As New AccFile

                Dim hblID As Integer = CInt(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
                ' The template is reopened on every pass because each ExcelPackage reads the
                ' stream and the stream is closed again at the end of the pass.
                ' FileShare.ReadWrite allows overlapping readers of the same template.
                Dim strTemplateFile = System.AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString & "\SysExclTemple\settlementModle.xlsx"

                Dim strTemplate As New FileStream(strTemplateFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Dim strSQL As String
                strSQL = "select  MTObject.ObjectNameE , SvcHBill.POSONO,SvcHBill.MasterCode,OMSLSOrder.CustomerCode,SvcHBill.VessleName"
                strSQL &= ",SvcOrderSea .AllContainerChar,SvcOrderBill .DRCode,SvcHBill .ETDDate,svchbill.PreWT,SvcHBill.AirSeaType ,"
                strSQL &= " SvcHBill.PreVol,SvcHBill.PreQty,SvcOrderQuantity.PackageNo from SvcHBill "
                strSQL &= " inner join OMSLSOrder on SvcHBill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID And SvcHBill.HBillID =" & hblID
                strSQL &= " inner join SvcOrderBill on SvcHBill.OrderBillID =SvcOrderBill.OrderBillID "
                strSQL &= " inner join SvcOrderSea on SvcHBill.OrderSeaID =SvcOrderSea.OrderSeaID "
                strSQL &= " inner join SvcOrderCustomer on SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID "
                strSQL &= " inner join SvcOrderQuantity on SvcHBill .OrderQuantityID =SvcOrderQuantity.OrderQuantityID "
                strSQL &= " left join MTPackage on SvcOrderQuantity.PackageNo =MTPackage.PackageNo "
                strSQL &= " left join MTObject on SvcOrderCustomer.CustomerNo =MTObject.ObjectNo "
                Dim str As String = ""
                ' First charge set: confirmed rows with CreditDebitType 1 and AccountType 0 whose
                ' TranseferType (null counted as 0) is 1. These fill the upper "Overseas" block.
                str = "select MTFeeType.FeeTypeNo,MTFeeType.FeeTypeNameC,TotalFeeAmount,ISNULL(SvcAccount.TranseferType,0) as TranseferType from SvcAccount "
                str &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID"
                str &= " And SvcAccount.ConFirmFlag=1 And  SvcAccount.CreditDebitType =1 And ISNULL(SvcAccount.TranseferType,0)=1 "
                str &= " And  SvcAccount.AccountType=0 and SvcHBill.HBillID=" & hblID
                str &= " left join MTFeeType on SvcAccount.FeeTypeNo=MTFeeType.FeeTypeNo"
                Dim dttDetail As DataTable = G_objService.DB_ExecSelectSQLTable(str, False)
                Dim str2 As String = ""
                ' Second charge set: the same filter but with TranseferType 0. These fill the
                ' lower "Shanghai Local Charge" block.
                str2 = "select MTFeeType.FeeTypeNo,MTFeeType.FeeTypeNameC,TotalFeeAmount,ISNULL(SvcAccount.TranseferType,0) as TranseferType from SvcAccount "
                str2 &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID"
                str2 &= " And SvcAccount.ConFirmFlag=1 And  SvcAccount.CreditDebitType =1 And ISNULL(SvcAccount.TranseferType,0)=0 "
                str2 &= " And  SvcAccount.AccountType=0 and SvcHBill.HBillID=" & hblID
                str2 &= " left join MTFeeType on SvcAccount.FeeTypeNo=MTFeeType.FeeTypeNo"
                Dim dttDetail2 As DataTable = G_objService.DB_ExecSelectSQLTable(str2, False)

                ' The template stream is closed here by hand because this Continue runs before the
                ' Try/Finally that would otherwise close it.
                If dttDetail.Rows.Count <= 0 And dttDetail2.Rows.Count <= 0 Then
                    strTemplate.Close()
                    Continue For
                End If

                ' The Finally closes both streams whichever way the pass ends, including the
                ' Continue For inside the Using and any exception from EPPlus.
                Try
                Using objPackage As New ExcelPackage(strTemplate)

                    Dim sheets = objPackage.Workbook.Worksheets(1)

                    ' Only the first row of the header query is used. With no row the pass is
                    ' skipped, so no file is created and no entry is added.
                    Dim dttMaster As DataTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
                    If dttMaster Is Nothing OrElse dttMaster.Rows.Count = 0 Then Continue For
                    If Not dttMaster Is Nothing Then
                        ' File name is "Settlement" + trimmed MasterCode + a 14-digit timestamp to
                        ' the second. FileMode.Create overwrites an existing file of the same
                        ' name.
                        Dim dd = "Settlement" & G_objService.SB_MyTrim(dttMaster.Rows(0)("MasterCode")) & Format(Now, "yyyyMMddHHmmss") & ".xlsx"
                        objaccfile.strFile = strFileURL & dd

                        save = New FileStream(strFileURL & dd, FileMode.Create)
                        sheets.Cells(4, 1).Value = "TO:" & G_objService.SB_MyTrim(dttMaster.Rows(0)("ObjectNameE"))
                        sheets.Cells(6, 2).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("POSONO"))
                        sheets.Cells(6, 4).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("MasterCode"))
                        sheets.Cells(6, 5).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("CustomerCode"))
                        sheets.Cells(7, 2).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("VessleName"))
                        sheets.Cells(7, 4).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("AllContainerChar"))
                        sheets.Cells(8, 2).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("DRCode"))
                        sheets.Cells(8, 4).Value = G_objService.DB_MyDate(dttMaster.Rows(0)("ETDDate"))
                        sheets.Cells(9, 2).Value = G_objService.SB_MyVal(dttMaster.Rows(0)("PreWT"))
                        ' Writes the transport-mode label into D9 from AirSeaType. Codes 0 and 1
                        ' also relabel A7, and code 1 blanks C7. Codes 5–7 and any other value
                        ' leave the template's D9 unchanged.
                        Select Case (G_objService.SB_MyVal(dttMaster.Rows(0)("AirSeaType")))
                            Case 0
                                sheets.Cells(7, 1).Value = "船名/航次"
                                sheets.Cells(9, 4).Value = "海运"
                            Case 1
                                sheets.Cells(7, 1).Value = "航班/航次"
                                sheets.Cells(7, 3).Value = ""
                                sheets.Cells(9, 4).Value = "空运"
                            Case 2
                                sheets.Cells(9, 4).Value = "陆运"
                            Case 3
                                sheets.Cells(9, 4).Value = "联运"
                            Case 4
                                sheets.Cells(9, 4).Value = "铁路"
                            Case 8
                                sheets.Cells(9, 4).Value = "其他"
                        End Select
                        sheets.Cells(10, 2).Value = G_objService.SB_MyVal(dttMaster.Rows(0)("PreVol"))
                        sheets.Cells(10, 4).Value = G_objService.SB_MyVal(dttMaster.Rows(0)("PreQty"))
                        sheets.Cells(10, 5).Value = G_objService.SB_MyTrim(dttMaster.Rows(0)("PackageNo"))

                    End If

                    ' Fee rows are placed relative to row 11, so the first possible fee row is 12.
                    ' After the first block, this becomes the row of its "adding Tax" total.
                    Dim FeeAllRow As Integer = 11
                    Dim FeeAllRowIndex As Integer = 0
                    Dim strIndex1 As String = "C"
                    Dim decTaxTotal As Decimal = 0
                    Dim decTotal As Decimal = 0


                    If dttDetail.Rows.Count > 0 Then
                        Dim DetailLastRows As Integer = 0
                        Dim TaxIndexList As New List(Of Integer)

                        ' Row position comes from the query index, not from a count of written
                        ' rows, so skipped rows leave blank lines. Example: rows "A", "174", "B"
                        ' go to rows 12, (13 empty) and 14. DetailLastRows ends at 3, which puts
                        ' the totals at rows 15 and 16.
                        For nombre = 0 To dttDetail.Rows.Count - 1

                            If G_objService.SB_MyVal(dttDetail.Rows(nombre)("TranseferType")) = 1 And G_objService.SB_MyTrim(dttDetail.Rows(nombre)("FeeTypeNo")) <> "174" Then
                                sheets.Cells(FeeAllRow + nombre + 1, 1, FeeAllRow + nombre + 1, 2).Merge = True
                                sheets.Cells(FeeAllRow + nombre + 1, 3, FeeAllRow + nombre + 1, 5).Merge = True
                                sheets.Cells(FeeAllRow + nombre + 1, 1).Style.Font.Bold = True
                                sheets.Cells(FeeAllRow + nombre + 1, 1).Style.Font.Size = 14
                                sheets.Cells(FeeAllRow + nombre + 1, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                                sheets.Cells(FeeAllRow + nombre + 1, 1).Value = G_objService.SB_MyTrim(dttDetail.Rows(nombre)("FeeTypeNameC"))
                                sheets.Cells(FeeAllRow + nombre + 1, 3).Value = G_objService.SB_MyVal(dttDetail.Rows(nombre)("TotalFeeAmount"))
                                DetailLastRows = nombre + 1
                                TaxIndexList.Add(FeeAllRow + nombre + 1)
                            End If

                            ' Fee type "174" rows are never listed as lines. Their amounts are
                            ' summed into a constant that is added only to the "adding Tax" total.
                            If G_objService.SB_MyTrim(dttDetail.Rows(nombre)("FeeTypeNo")) = "174" Then
                                decTaxTotal = decTaxTotal + G_objService.SB_MyVal(dttDetail.Rows(nombre)("TotalFeeAmount"))
                            End If

                        Next

                        ' Joins the listed rows' C-column addresses with ":". The trailing colon
                        ' is cut before use, so rows 12 and 14 give "C12:C14" and the formula
                        ' "=SUM(C12:C14)". With no listed rows the formula becomes "=SUM(0)".
                        Dim indexStr As String = ""
                        For Each ss As Integer In TaxIndexList
                            indexStr = indexStr & strIndex1 & ss & ":"
                        Next
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 1, FeeAllRow + DetailLastRows + 1, 2).Merge = True
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 3, FeeAllRow + DetailLastRows + 1, 5).Merge = True
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 1).Style.Font.Bold = True
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 1).Style.Font.Size = 14
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 1).Value = "Overseas Total"
                        ' The plain total sits one row below the last listed fee row. When every
                        ' row is type 174, DetailLastRows is 0 and the total lands on row 12.
                        sheets.Cells(FeeAllRow + DetailLastRows + 1, 3).Formula = "=SUM(" & If(indexStr.Length > 0, Left(indexStr, indexStr.Length - 1), "0") & ")"

                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 1, FeeAllRow + DetailLastRows + 2, 2).Merge = True
                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 3, FeeAllRow + DetailLastRows + 2, 5).Merge = True
                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 1).Style.Font.Bold = True
                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 1).Style.Font.Size = 14
                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 1).Value = "Overseas Total adding Tax"
                        ' The tax amount is concatenated into the formula as literal text, so the
                        ' cell shows the sum plus a fixed number. For example, "=SUM(C12:C14)+50".
                        sheets.Cells(FeeAllRow + DetailLastRows + 2, 3).Formula = "=SUM(" & If(indexStr.Length > 0, Left(indexStr, indexStr.Length - 1), "0") & ")+" & decTaxTotal
                        ' Remember the "adding Tax" row: 11 + 3 + 2 = 16 in the example above. The
                        ' Sub Total formula refers to this row.
                        FeeAllRow = FeeAllRow + DetailLastRows + 2

                    End If
                    ' Stays 0 when there are no local charges, which selects the single-block Sub
                    ' Total below.
                    Dim zz As Integer = 0
                    If dttDetail2.Rows.Count > 0 Then
                        Dim TraceAmendRows As Integer = 0
                        ' If the overseas block was not written, local rows start directly at row
                        ' 12. Otherwise one blank row separates the blocks: with FeeAllRow 16,
                        ' TraceAmendRows is 17 and the first local row is 18.
                        If FeeAllRow = 11 Then
                            TraceAmendRows = FeeAllRow
                        Else
                            TraceAmendRows = FeeAllRow + 1
                        End If
                        Dim TraceDetailLastRows As Integer = 0

                        Dim TraceTaxIndexList As New List(Of Integer)

                        ' Mirrors the overseas loop: gaps are left for type "174" rows, and their
                        ' amounts go into decTotal for the local "adding Tax" formula.
                        For nombre = 0 To dttDetail2.Rows.Count - 1

                            If G_objService.SB_MyVal(dttDetail2.Rows(nombre)("TranseferType")) = 0 And G_objService.SB_MyTrim(dttDetail2.Rows(nombre)("FeeTypeNo")) <> "174" Then
                                sheets.Cells(TraceAmendRows + nombre + 1, 1, TraceAmendRows + nombre + 1, 2).Merge = True
                                sheets.Cells(TraceAmendRows + nombre + 1, 3, TraceAmendRows + nombre + 1, 5).Merge = True
                                sheets.Cells(TraceAmendRows + nombre + 1, 1).Style.Font.Bold = True
                                sheets.Cells(TraceAmendRows + nombre + 1, 1).Style.Font.Size = 14
                                sheets.Cells(TraceAmendRows + nombre + 1, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                                sheets.Cells(TraceAmendRows + nombre + 1, 1).Value = G_objService.SB_MyTrim(dttDetail2.Rows(nombre)("FeeTypeNameC"))
                                sheets.Cells(TraceAmendRows + nombre + 1, 3).Value = G_objService.SB_MyVal(dttDetail2.Rows(nombre)("TotalFeeAmount"))
                                TraceDetailLastRows = nombre + 1
                                TraceTaxIndexList.Add(TraceAmendRows + nombre + 1)

                            End If
                            If G_objService.SB_MyTrim(dttDetail2.Rows(nombre)("FeeTypeNo")) = "174" Then
                                decTotal = decTotal + G_objService.SB_MyVal(dttDetail2.Rows(nombre)("TotalFeeAmount"))
                            End If
                        Next


                        Dim indexTraceStr As String = ""
                        For Each kks In TraceTaxIndexList
                            indexTraceStr = indexTraceStr & strIndex1 & kks & ":"
                        Next

                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 1, TraceAmendRows + TraceDetailLastRows + 1, 2).Merge = True
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 3, TraceAmendRows + TraceDetailLastRows + 1, 5).Merge = True
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 1).Style.Font.Bold = True
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 1).Style.Font.Size = 14
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 1).Value = "Shanghai Local Charge Total"
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 1, 3).Formula = "=SUM(" & If(indexTraceStr.Length > 0, Left(indexTraceStr, indexTraceStr.Length - 1), "0") & ")"

                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 1, TraceAmendRows + TraceDetailLastRows + 2, 2).Merge = True
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 3, TraceAmendRows + TraceDetailLastRows + 2, 5).Merge = True
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 1).Style.Font.Bold = True
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 1).Style.Font.Size = 14
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 1).Value = "Shanghai Local Charge Total adding Tax"
                        sheets.Cells(TraceAmendRows + TraceDetailLastRows + 2, 3).Formula = "=SUM(" & If(indexTraceStr.Length > 0, Left(indexTraceStr, indexTraceStr.Length - 1), "0") & ")+" & decTotal
                        ' Row of the local "adding Tax" total, used by the Sub Total below.
                        zz = TraceAmendRows + TraceDetailLastRows + 2

                    End If
                    ' With both blocks, Sub Total is written under the local block and adds the
                    ' two "adding Tax" cells, e.g. "=( C16+C22)". If only local charges exist,
                    ' FeeAllRow is still 11, so the formula refers to C11.
                    If Not zz = 0 Then
                        Dim strAfter = "C" + CType(FeeAllRow, String) + "+C" + CType(zz, String)
                        sheets.Cells(zz + 1, 1, zz + 1, 2).Merge = True
                        sheets.Cells(zz + 1, 3, zz + 1, 5).Merge = True
                        sheets.Cells(zz + 1, 1).Style.Font.Bold = True
                        sheets.Cells(zz + 1, 1).Style.Font.Size = 14
                        sheets.Cells(zz + 1, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                        sheets.Cells(zz + 1, 1).Value = "Sub Total"
                        sheets.Cells(zz + 1, 3).Formula = "=( " & strAfter & ")"
                    ElseIf zz = 0 Then
                        Dim nextStr = "C" + CType(FeeAllRow, String)
                        sheets.Cells(FeeAllRow + 1, 1, FeeAllRow + 1, 2).Merge = True
                        sheets.Cells(FeeAllRow + 1, 3, FeeAllRow + 1, 5).Merge = True
                        sheets.Cells(FeeAllRow + 1, 1).Style.Font.Bold = True
                        sheets.Cells(FeeAllRow + 1, 1).Style.Font.Size = 14
                        sheets.Cells(FeeAllRow + 1, 3).Style.HorizontalAlignment = Style.ExcelHorizontalAlignment.Left
                        sheets.Cells(FeeAllRow + 1, 1).Value = "Sub Total"
                        sheets.Cells(FeeAllRow + 1, 3).Formula = "=( " & nextStr & ")"

                    End If

                    ' SaveAs writes into the FileStream opened at the path already stored in
                    ' objaccfile.strFile.
                    objPackage.SaveAs(save)
                    ' The entry is added only once the workbook is saved.
                    objAccList.Add(objaccfile)

                    save.Close()
                    strTemplate.Close()
                End Using
                Finally
                    ' FileStream.Close can be called again on a closed stream. Resetting save to
                    ' Nothing stops a later pass from closing a stream it does not own.
                    If save IsNot Nothing Then save.Close()
                    save = Nothing
                    strTemplate.Close()
                End Try
            Next
        Catch ex As Exception
            ' Only the message is logged. The caller gets a possibly shorter list and no error
            ' signal.
            G_objService.Sys_WriteDebug("MakeSettlementTax", ex.Message.ToString)
        End Try
        Return objAccList
    End Function

    ''' <summary>
    ''' Counts cNm days from two days before 1900-01-01. So cNm = 2 gives 1900-01-01 and cNm = 3
    ''' gives 1900-01-02, which matches Excel's serial day numbers for dates after February 1900.
    ''' </summary>
    Public Function ConvertDate(ByVal cNm As Double) As DateTime
        Dim retDateTime As DateTime
        retDateTime = DateAdd(DateInterval.Day, -2, CDate("1900-01-01"))
        retDateTime = DateAdd(DateInterval.Day, cNm, retDateTime)
        Return retDateTime
    End Function

    ''' <summary>
    ''' Returns the result of SaveToDB. Decoding or file-write failures are not caught here and
    ''' reach the caller as exceptions.
    ''' </summary>
    Public Shared Function UploadFile(ByVal G_objService As SysServer, ByVal strBLCode As String, ByVal FileName As String, ByVal imgBase As String) As Boolean
        Dim bytFile As Byte()
        ' Keeps the text after the first "4" and the character that follows it. For
        ' "data:image/png;base64,AAAA" this yields "AAAA". With no "4" present, IndexOf returns -1
        ' and only the first character is dropped.
        Dim strBase64 As String = imgBase.Substring(imgBase.IndexOf("4") + 2)
        bytFile = Convert.FromBase64String(strBase64)
        Dim objStream As New MemoryStream(bytFile)
        Dim objPic As SvcOrderPic
        Dim objFile As FileStream
        ' A yyMMddHHmmss prefix keeps repeated uploads of the same name apart. Path.GetFileName
        ' removes any directory part the client sent.
        Dim strFileName As String = Format(Now, "yyMMddHHmmss") & "_" & Path.GetFileName(FileName)
        Dim strFilePath As String = "E:\UpLoadFiels\RALSAREL\SD\" & strFileName
        objFile = New FileStream(strFilePath, FileMode.Create)
        objFile.Write(bytFile, 0, bytFile.Length)
        objFile.Close()
        objPic = New SvcOrderPic
        objPic.SetService(G_objService)
        objPic.MakingDate = Now
        objPic.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objPic.PicDocumentNo = "014"
        objPic.PicFileName = strFileName
        ' PicPath is stored relative to the upload root, matching the "SD" folder the file was
        ' written into.
        objPic.PicPath = "SD\" & strFileName
        ' Receives -1 when no live house bill matches the code. The record is still saved with
        ' that value.
        objPic.HBillID = GetHBillByCusBLCode(G_objService, strBLCode)
        If Not objPic.SaveToDB() Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the HBillID of the first non-deleted house bill whose CusBLCode equals the trimmed
    ''' code, or -1 if none is found. When several match, row order decides which one is returned.
    ''' </summary>
    Public Shared Function GetHBillByCusBLCode(ByVal G_objService As SysServer, ByVal strCusBLCode As String) As Integer
        Dim dttHBill As DataTable
        Dim intHBillID As Integer = -1
        ' The code is trimmed on both sides and passed through SB_FormatSQLString before being
        ' placed inside the quoted literal.
        Dim strSQL As String = "select HBillID  from SvcHBill where CusBLCode ='" & G_objService.SB_FormatSQLString(LTrim(RTrim(strCusBLCode))) & "' and DeleteFlag =0"
        dttHBill = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dttHBill IsNot Nothing Then
            If dttHBill.Rows.Count > 0 Then
                Dim drHBill As DataRow = dttHBill.Rows(0)
                intHBillID = CInt(G_objService.SB_MyVal(drHBill("HBillID")))
            End If
        End If
        Return intHBillID
    End Function
End Class
