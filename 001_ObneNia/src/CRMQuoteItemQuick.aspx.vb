' Gives a page where the line items of one quote are typed or edited in a grid and written back as
' CRMQuoteItem records. Page_Load reads the quote ID from the request. When the hidden
' history-number field changes, it refills the grid from the items stored under that number. On
' the first request it adds ten blank rows. The save handler walks every grid row: a row with a
' non-negative value in column 0 is loaded by that ID, updated and saved, while a row with no ID
' but a name is saved as a new item.
Imports System.Data
Imports System.Data.SqlClient
Imports AWSysAccess
Imports System.Math
Imports SelveLio


Public Class CRMQuoteItemQuick
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Set again on each request from the QuotedPriceID query value; every item saved by this page
    ''' is attached to this quote.
    ''' </summary>
    Dim lQuotedPriceID As Integer
    Public lMyFeeGroupType As Integer = -1
    ''' <summary>
    ''' Copied from the hidden field mtQuotationHistoryNo on each load; holds the quote ID whose
    ''' items should fill the grid.
    ''' </summary>
    Dim strQuotationHistoryNo As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' CType throws if the trimmed request value is empty or not numeric, so the page needs a
        ' valid QuotedPriceID.
        lQuotedPriceID = CType(G_objService.SB_MyTrim(Request("QuotedPriceID")), Integer)
        strQuotationHistoryNo = mtQuotationHistoryNo.Value
        Dim mySvrItem As New CRMQuoteItem
        mySvrItem.SetService(G_objService)
        Dim myObj As CRMQuote
        myObj = New CRMQuote
        myObj.SetService(G_objService)
        strQuotationHistoryNo = mtQuotationHistoryNo.Value

        ' ViewState keeps the last number loaded, so the grid is refilled only when the user picks
        ' a different one. Reposting the same number keeps the user's edits.
        If strQuotationHistoryNo.Length > 0 And ViewState("QuotationHistoryNo") <> strQuotationHistoryNo Then   '方案编号
            Dim strSQL As String = ""
            Dim a_Tab_DB As Data.DataTable = Nothing
            Dim lHistoryID As Long
            ' If the text does not parse, lHistoryID stays 0 and the query looks for items under
            ' QuotedPriceID 0.
            Long.TryParse(strQuotationHistoryNo, lHistoryID)
            '报价方案选择不同的方案,查询出方案
            strSQL = "select QuoteItemName,CRMQuoteItemBMR,ServicesAvailable,UnitType,UnitPrice,CRMQuoteItemNote,AfterTaxUnitPrice,TaxRate from CRMQuoteItem left join   CRMQuote on CRMQuote.QuotedPriceID=CRMQuoteItem.QuotedPriceID where CRMQuoteItem.QuotedPriceID=" & lHistoryID.ToString()
            a_Tab_DB = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            CtlGridEdit1.ClearGridCtl(0)    '清空表，防止有数据时 选择时有重复的框

            For i = 0 To a_Tab_DB.Rows.Count - 1
                CtlGridEdit1.AddRow()
                ' Each field goes into the row just appended. For example, after the third AddRow,
                ' Rows is 3 and the index is 2.
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("QuoteItemName")) = G_objService.SB_MyTrim(a_Tab_DB.Rows(i)("QuoteItemName"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("CRMQuoteItemBMR")) = G_objService.SB_MyTrim(a_Tab_DB.Rows(i)("CRMQuoteItemBMR"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("ServicesAvailable")) = G_objService.SB_MyTrim(a_Tab_DB.Rows(i)("ServicesAvailable"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("UnitType")) = G_objService.SB_MyVal(a_Tab_DB.Rows(i)("UnitType"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = G_objService.SB_MyVal(a_Tab_DB.Rows(i)("UnitPrice"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("CRMQuoteItemNote")) = G_objService.SB_MyTrim(a_Tab_DB.Rows(i)("CRMQuoteItemNote"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("AfterTaxUnitPrice")) = G_objService.SB_MyVal(a_Tab_DB.Rows(i)("AfterTaxUnitPrice"))
                CtlGridEdit1.CellData(CtlGridEdit1.Rows - 1, CtlGridEdit1.CvtColNameToIdx("TaxRate")) = G_objService.SB_MyVal(a_Tab_DB.Rows(i)("TaxRate"))
            Next
            ' Remembered only after the grid is filled, so the block above is skipped until the
            ' field changes again.
            ViewState("QuotationHistoryNo") = strQuotationHistoryNo

        End If


        ' The ten blank rows are added only on the first request. On postbacks the grid keeps the
        ' rows the user already has.
        If Not IsPostBack Then
            For i = 0 To 9
                CtlGridEdit1.AddRow()

                If lQuotedPriceID.ToString <> "" Then
                    ' Each blank row gets the history number of the CRMQuote object created above.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("QuotationHistoryNo")) = myObj.QuotationHistoryNo  '报价方案的编号
                Else

                End If

            Next

        End If

        ' Button text and tooltip come from captions that the service looks up by numeric ID.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)   '保存
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)  '保存

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim mySvrItem As New CRMQuoteItem
        Dim flag As Boolean
        ' Set by any row that fails to load or save. The loop still goes on, so the other rows are
        ' saved anyway.
        Dim bFailed As Boolean = False
        mySvrItem.SetService(G_objService)
        '修改
        Dim iLoop As Integer = 0

        For iLoop = 0 To CtlGridEdit1.Rows - 1

            ' Column 0 holds an item ID, since its value is passed to LoadFromDB. A non-negative
            ' value means the row updates an existing item.
            If G_objService.SB_MyVal(CtlGridEdit1.CellData(iLoop, 0)) >= 0 Then
                ' If the ID does not load, nothing is saved for this row and the save counts as
                ' failed.
                flag = mySvrItem.LoadFromDB(CType(CtlGridEdit1.CellData(iLoop, 0), Integer))
                If flag Then
                    mySvrItem.QuoteItemName = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("QuoteItemName")))
                    mySvrItem.CRMQuoteItemBMR = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("CRMQuoteItemBMR")))
                    mySvrItem.ServicesAvailable = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("ServicesAvailable")))
                    mySvrItem.UnitType = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("UnitType")))
                    mySvrItem.UnitPrice = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("UnitPrice")))
                    mySvrItem.CRMQuoteItemNote = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("CRMQuoteItemNote")))
                    mySvrItem.AfterTaxUnitPrice = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("AfterTaxUnitPrice")))
                    mySvrItem.TaxRate = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("TaxRate")))

                    ' The row is attached to the page's quote ID, whatever quote the item had
                    ' before.
                    mySvrItem.QuotedPriceID = lQuotedPriceID
                    flag = mySvrItem.SaveToDB()
                    If flag = True Then

                    Else
                        bFailed = True
                    End If
                Else
                    bFailed = True
                End If
            ElseIf G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("QuoteItemName"))) <> "" Then
                mySvrItem.ClearData(False)     '数据清空 数据必须在添加之前清空，因为是新增，所以表中没有数据

                mySvrItem.QuoteItemName = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("QuoteItemName")))
                mySvrItem.CRMQuoteItemBMR = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("CRMQuoteItemBMR")))
                mySvrItem.ServicesAvailable = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("ServicesAvailable")))
                mySvrItem.UnitType = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("UnitType")))
                mySvrItem.UnitPrice = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("UnitPrice")))
                mySvrItem.CRMQuoteItemNote = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("CRMQuoteItemNote")))
                mySvrItem.AfterTaxUnitPrice = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("AfterTaxUnitPrice")))
                mySvrItem.TaxRate = G_objService.SB_MyTrim(CtlGridEdit1.CellData(iLoop, CtlGridEdit1.CvtColNameToIdx("TaxRate")))

                ' New items are attached to the same quote ID as the updated ones.
                mySvrItem.QuotedPriceID = lQuotedPriceID
                flag = mySvrItem.SaveToDB()
                If flag = True Then

                Else
                    bFailed = True
                End If
            End If

        Next
        If bFailed Then
            ' On any failure the window stays open with the grid as it was, so the user can try
            ' again.
            Response.Write("<script>alert('保存失败');</script>")
        Else
            ' The window closes only when every row that was attempted saved without error.
            Response.Write("<script>window.close();</script>")
        End If
    End Sub


End Class
