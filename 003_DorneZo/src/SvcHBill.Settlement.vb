' MakeSettlement builds one settlement workbook for each house bill ID in a comma-separated list.
' For each bill it opens a template, queries the bill's confirmed fee lines and its detail fields,
' and fills the header cells. It then writes one merged row per fee from row 11, followed by a SUM
' total and remarks. Each workbook is saved under a timestamped name in a folder keyed by system
' parameter 101, and the function returns the saved files. TransitMethod reads a bill's AirSeaType
' and ImExType and maps the pair to a relative page URL, reporting problems through strErrorMsg.
Imports CalvoBex
Imports LanleTec
Imports System
Imports NPOI
Imports NPOI.HSSF.UserModel
Imports NPOI.XSSF.UserModel
Imports NPOI.SS.UserModel
Imports System.IO
Imports System.Math
Imports System.Web
Imports System.Collections.Generic
Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports CargoWeb.Services

Partial Public Class SvcHBill
   Inherits LanleTec.SvcHBill

   Public Shared Function MakeSettlement(G_objService As CalvoBex.SysServer, strHBLIDs As String) As List(Of AccFile)
      Dim fs As FileStream
      ' The trailing backslash is required because the file name is appended directly to this path
      ' when each workbook is created.
      Dim stFilePath As String = "E:\UpLoadFiels\ZSFMS\Settlement\" & G_objService.LG_GetParaStr(101) & "\"
      Dim dt As DataTable


      ' The folder is created once before the loop so that every FileMode.Create call below finds
      ' its directory.
      If Not Directory.Exists(stFilePath) Then
         Directory.CreateDirectory(stFilePath)
      End If

      Dim lstAccFile As New List(Of AccFile)
      Dim pfile As AccFile

      Try
         ' Items are fetched by position from 1 to the count. For example, "12,15" gives two
         ' passes with keys 12 and 15. A non-numeric item makes CInt throw, which ends the whole
         ' loop in the Catch.
         For i As Integer = 1 To G_objService.SB_SeperateGetCount(strHBLIDs, ",")
            pfile = New AccFile
            Dim lkey As Integer = CInt(G_objService.SB_SeperateGetItem(strHBLIDs, i, ","))
            Dim stParaMsg = AppDomain.CurrentDomain.SetupInformation.ApplicationBase.ToString() + "\SysExclTemple\settlementModle.xlsx"
            ' The template is opened read-only with FileShare.ReadWrite and only loaded into the
            ' package, so the template file itself is never modified.
            Dim fileStream As New FileStream(stParaMsg, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim SqlStr As String
            Dim stFeeSql As String
            ' Every join except MTPackage and MTObject is an inner join, so a bill missing any
            ' linked order, bill, sea, customer or quantity row yields no detail row.
            SqlStr = "select  MTObject.ObjectNameE , SvcHBill.POSONO,SvcHBill.MasterCode,OMSLSOrder.CustomerCode,SvcHBill.VessleName"
            SqlStr &= ",SvcOrderSea .AllContainerChar,SvcOrderBill .DRCode,SvcHBill .ETDDate,svchbill.PreWT,SvcHBill.AirSeaType ,"
            SqlStr &= " SvcHBill.PreVol,SvcHBill.PreQty,SvcOrderQuantity.PackageNo from SvcHBill "
            SqlStr &= " inner join OMSLSOrder on SvcHBill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID And SvcHBill.HBillID =" & lkey
            SqlStr &= " inner join SvcOrderBill on SvcHBill.OrderBillID =SvcOrderBill.OrderBillID "
            SqlStr &= " inner join SvcOrderSea on SvcHBill.OrderSeaID =SvcOrderSea.OrderSeaID "
            SqlStr &= " inner join SvcOrderCustomer on SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID "
            SqlStr &= " inner join SvcOrderQuantity on SvcHBill .OrderQuantityID =SvcOrderQuantity.OrderQuantityID "
            SqlStr &= " left join MTPackage on SvcOrderQuantity.PackageNo =MTPackage.PackageNo "
            SqlStr &= " left join MTObject on SvcOrderCustomer.CustomerNo =MTObject.ObjectNo "

            stFeeSql = ""
            ' Only accounts with ConFirmFlag 1, CreditDebitType 1 and AccountType 0 are listed.
            ' The fee name comes from a left join and can be null.
            stFeeSql = "select MTFeeType.FeeTypeNameC ,TotalFeeAmount from SvcAccount "
            stFeeSql &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID"
            stFeeSql &= " And SvcAccount.ConFirmFlag=1 And  SvcAccount.CreditDebitType =1 "
            stFeeSql &= " And  SvcAccount.AccountType=0 and SvcHBill.HBillID=" & lkey
            stFeeSql &= " left join MTFeeType on SvcAccount.FeeTypeNo=MTFeeType.FeeTypeNo"
            dt = G_objService.DB_ExecSelectSQLTable(stFeeSql, False)
            ' A bill with no matching fee lines produces no workbook and adds nothing to the
            ' result list.
            If dt IsNot Nothing Then
               If dt.Rows.Count > 0 Then
                  Using package As New ExcelPackage(fileStream)
                     Dim sheet As ExcelWorksheet = package.Workbook.Worksheets(1)
                     Dim dtDetail = G_objService.DB_ExecSelectSQLTable(SqlStr, False)


                     If dtDetail IsNot Nothing Then
                        ' The file name is "Settlement", then the trimmed MasterCode, then a
                        ' 14-digit timestamp with one-second resolution, for example
                        ' SettlementABC123 followed by the digits and ".xlsx". FileMode.Create
                        ' overwrites any existing file with the same name.
                        Dim HConf = "Settlement" & G_objService.SB_MyTrim(dtDetail.Rows(0)("MasterCode")) & Format(Now, "yyyyMMddHHmmss") & ".xlsx"
                        pfile.strFile = (stFilePath + HConf)
                        fs = New FileStream((stFilePath + HConf), FileMode.Create)

                        ' Cells are addressed as (row, column) starting at 1, and these fixed
                        ' positions match the template layout.
                        sheet.Cells(4, 1).Value = "TO:" & G_objService.SB_MyTrim(dtDetail.Rows(0)("ObjectNameE"))
                        sheet.Cells(6, 2).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("POSONO"))
                        sheet.Cells(6, 4).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("MasterCode"))
                        sheet.Cells(6, 5).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("CustomerCode"))

                        sheet.Cells(7, 2).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("VessleName"))
                        sheet.Cells(7, 4).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("AllContainerChar"))

                        sheet.Cells(8, 2).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("DRCode"))
                        sheet.Cells(8, 4).Value = G_objService.DB_MyDate(dtDetail.Rows(0)("ETDDate"))

                        sheet.Cells(9, 2).Value = G_objService.SB_MyVal(dtDetail.Rows(0)("PreWT"))

                        'airsea
                        Dim AirSea As Double = G_objService.SB_MyVal(dtDetail.Rows(0)("AirSeaType"))
                        ' AirSeaType values not listed here leave the template's mode text
                        ' unchanged. Only sea and air relabel cell (7,1), and air also blanks
                        ' (7,3).
                        If AirSea = 0 Then
                           '0海运 1空运 2陆运 3联运 4 铁路
                           sheet.Cells(7, 1).Value = "船名/航次"
                           sheet.Cells(9, 4).Value = "海运"
                        ElseIf AirSea = 1 Then
                           sheet.Cells(7, 1).Value = "航班/航次"
                           sheet.Cells(7, 3).Value = ""
                           sheet.Cells(9, 4).Value = "空运"
                        ElseIf AirSea = 2 Then
                           sheet.Cells(9, 4).Value = "陆运"
                        ElseIf AirSea = 3 Then
                           sheet.Cells(9, 4).Value = "联运"
                        ElseIf AirSea = 4 Then
                           sheet.Cells(9, 4).Value = "铁路"
                        ElseIf AirSea = 8 Then
                           sheet.Cells(9, 4).Value = "其他"
                        End If


                        sheet.Cells(10, 2).Value = G_objService.SB_MyVal(dtDetail.Rows(0)("PreVol"))
                        sheet.Cells(10, 4).Value = G_objService.SB_MyVal(dtDetail.Rows(0)("PreQty"))
                        sheet.Cells(10, 5).Value = G_objService.SB_MyTrim(dtDetail.Rows(0)("PackageNo"))

                     End If

                     ' k ends as the index of the last fee row. The loop always runs at least once
                     ' because this point is reached only when Rows.Count > 0.
                     Dim k As Integer = 0

                     ' Fee j goes on row 11+j, with the name in merged columns A–B and the amount
                     ' in merged columns C–E.
                     For j As Integer = 0 To dt.Rows.Count - 1
                        sheet.Cells(11 + j, 1, 11 + j, 2).Merge = True
                        sheet.Cells(11 + j, 3, 11 + j, 5).Merge = True
                        sheet.Cells(11 + j, 1).Style.Font.Bold = True
                        sheet.Cells(11 + j, 1).Style.Font.Size = 14
                        sheet.Cells(11 + j, 3).Style.HorizontalAlignment = ExcelHorizontalAlignment.Left
                        sheet.Cells(11 + j, 1).Value = G_objService.SB_MyTrim(dt.Rows(j)("FeeTypeNameC"))
                        sheet.Cells(11 + j, 3).Value = G_objService.SB_MyVal(dt.Rows(j)("TotalFeeAmount"))
                        k = j
                     Next

                     ' With three fees on rows 11–13, k is 2. The total then lands on row 14 as
                     ' =SUM(C11:C13), Remarks on row 15, and the currency note on row 16.
                     sheet.Cells(11 + k + 1, 1, 11 + k + 1, 2).Merge = True
                     sheet.Cells(11 + k + 1, 3, 11 + k + 1, 5).Merge = True
                     sheet.Cells(11 + k + 1, 1).Style.Font.Bold = True
                     sheet.Cells(11 + k + 1, 1).Style.Font.Size = 14
                     sheet.Cells(11 + k + 1, 3).Style.HorizontalAlignment = ExcelHorizontalAlignment.Left
                     sheet.Cells(11 + k + 1, 1).Value = "Total:"
                     sheet.Cells(11 + k + 1, 3).Formula = "=SUM(C11:C" & (11 + k).ToString & ")"

                     sheet.Cells(11 + k + 2, 1).Value = "Remarks"

                     sheet.Cells(11 + k + 3, 1, 11 + k + 3, 2).Merge = True
                     sheet.Cells(11 + k + 3, 1).Value = "1.Currency : Chinese yuan"

                     ' The filled workbook is written to the output stream, while the template
                     ' stream only supplied the starting content.
                     package.SaveAs(fs)
                     fs.Close()
                     fileStream.Close()
                     ' A saved file is returned only when the detail query gave a table.
                     If dtDetail IsNot Nothing Then
                        lstAccFile.Add(pfile)
                     End If
                  End Using
               End If
            End If
            ' This second Close covers bills skipped by the checks above. Closing an already
            ' closed FileStream has no further effect.
            fileStream.Close()
         Next
      Catch ex As Exception
         ' Any exception is logged under the tag "rr" and ends processing. Files already added are
         ' still returned.
         G_objService.Sys_WriteDebug("rr", ex.ToString())
      End Try
      Return lstAccFile
   End Function

   ''' <summary>
   ''' The URL comes back empty whenever no page matches. strErrorMsg is set only for a bad ID, a
   ''' missing row, or AirSeaType 6.
   ''' </summary>
   Public Function TransitMethod(ByVal lHBLID As Integer) As String
      Dim StSQL As String
      Dim Rs As ADODB.Recordset
      Dim url As String = ""
      Dim airseatype As Integer
      Dim Imextype As Integer

      ' Non-positive IDs are rejected before any query runs.
      If lHBLID <= 0 Then
         strErrorMsg = "ID有误,请检查!!"
         Return url
      End If

      StSQL = "select AirSeaType,ImExType,HBillID from SvcHBill  where HBillID=" & lHBLID
      Rs = G_objService.DB_ExecSelectSQL(StSQL, False)
      ' Only the first record is read, and the HBillID filter makes it the requested bill.
      If Rs.EOF = False Then
         airseatype = CInt(G_objService.SB_MyVal(Rs.Fields("AirSeaType").Value))
         Imextype = CInt(G_objService.SB_MyVal(Rs.Fields("ImExType").Value))


         ' AirSeaType 0 chooses between the SE and SI record pages, and 1 between the AE and AI
         ' pages, for ImExType 0 and 1 respectively. AirSeaType 3 uses FMSCustomHBL with type -1,
         ' 2 or 0 for ImExType 5, 4 or 3. Any other combination returns an empty URL with no
         ' message.
         Select Case airseatype
            Case 0
               If Imextype = 0 Then
                  url = "../CargoFMS/FMSHBLSERec.aspx?MainKey=" & lHBLID
               End If
               If Imextype = 1 Then
                  url = "../CargoFMS/FMSHBLSIRec.aspx?MainKey=" & lHBLID
               End If
            Case 1
               If Imextype = 0 Then
                  url = "../CargoFMS/FMSHBLAERec.aspx?MainKey=" & lHBLID
               End If
               If Imextype = 1 Then
                  url = "../CargoFMS/FMSHBLAIRec.aspx?MainKey=" & lHBLID
               End If
            Case 3
               If Imextype = 5 Then
                  url = "../CargoFMS/FMSCustomHBL.aspx?MainKey=" & lHBLID & "&type=-1"
               End If
               If Imextype = 4 Then
                  url = "../CargoFMS/FMSCustomHBL.aspx?MainKey=" & lHBLID & "&type=2"
               End If
               If Imextype = 3 Then
                  url = "../CargoFMS/FMSCustomHBL.aspx?MainKey=" & lHBLID & "&type=0"
               End If
            ' AirSeaType 6 sets a message but leaves the URL empty.
            Case 6
               strErrorMsg = "此票为换单"
         End Select
      Else
         strErrorMsg = "未查询到数据,请刷新!!"
         Return url
      End If


      Return url
   End Function


End Class
