Imports Fennoza.AWWMSMain
Imports Fennoza.AWTruckMain
Imports CalvoBex.SysConst
Imports System.Xml
Imports ADODB
Imports CalvoBex.AWFunc

Partial Class WMSInPreItemRecTextExt
    Inherits WelraVio.SysPageBase

    Public oInPreMain As New WMSInPreMain
    Private oInMain As New WMSInMain
    Public lOrderBillID As Integer

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
        AddHandler Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds the receipt objects to the service and takes the order (OrderBillID) from the request;
    ''' the save reads it there again.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInPreMain.SetService(G_objService)
        oInMain.SetService(G_objService)
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' The postback from the save button runs DoSave, and its Boolean result is not used.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Saves the cargo lines of one order bill. SaveEditGrid turns the grid into items, and each
    ''' item is then either stamped as new or checked against the bill before it is written. If the
    ''' bill id is zero or negative, no item is read or saved.
    ''' </summary>
    Private Function DoSave() As Boolean

        Dim lInID As Integer

        ' ASP.NET's Request(key) looks up OrderBillID across the query string, form, cookies and
        ' server variables. SB_MyVal turns that text into the number that every line is checked
        ' against.
        lInID = G_objService.SB_MyVal(Request("OrderBillID"))

        If lInID > 0 Then

            Dim oItemArr As New ArrayList

            ' Fills oItemArr with one TrkCargoItem per grid row, in row order. A row with an
            ' existing id arrives already loaded from the database and then overlaid with the
            ' grid's values.
            SaveEditGrid(oItemArr)
            Dim i As Integer

            For i = 0 To oItemArr.Count - 1
                Dim oItem As New TrkCargoItem
                Dim rs As Recordset
                oItem = oItemArr(i)

                ' Only new lines are stamped with this bill's id, the current server time and the
                ' logged-in user code. Existing lines keep their stored author, date and bill.
                If oItem.ObjStatus = SysObjStatusConstants.MYOBJ_STATUS_NEW Then

                    oItem.OrderBillID = lInID
                    oItem.MakingDate = Now()
                    oItem.MakingPersonNo = G_objService.LG_GetParaStr(ESysParaStrConstants.PARA_STR_USERCODE)

                ElseIf oItem.OrderBillID <> lInID Then
                    ' A loaded line that belongs to another bill is skipped, so a posted row id
                    ' cannot rewrite a line of a different order. For example, with lInID = 12, a
                    ' row whose record has OrderBillID 7 is never saved.
                    Continue For
                End If

                Dim bSaved As Boolean = oItem.SaveToDB()

                ' The value written to the debug log is the result of that one SaveToDB call, so
                ' each kept line is saved once.
                G_objService.Sys_WriteDebug("DoSave", bSaved.ToString())
            Next

        End If

    End Function

    ''' <summary>
    ''' Parses CtlGridEdit1.FormXML as a root element holding one &lt;row&gt; per grid line. Each
    ''' row has cells named by column index, and cell 0 carries the record id. Columns are found by
    ''' name through CvtColNameToIdx; a negative index means the grid lacks that column, so the
    ''' property keeps its loaded or default value. ArrayList is a reference type, so items added to
    ''' oArr are seen by the caller even though it is passed ByVal.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal oArr As ArrayList)
        Dim i As Integer
        Dim lCol As Integer = -1
        Dim oItem As New TrkCargoItem
        Dim lID As Integer = Nothing
        Dim oXmlDoc As New XmlDocument
        ' With no resolver, LoadXml does not fetch external DTDs or entities that the posted grid
        ' XML refers to.
        oXmlDoc.XmlResolver = Nothing
        oXmlDoc.LoadXml(CtlGridEdit1.FormXML)
        Dim oRoot As XmlElement
        oRoot = oXmlDoc.DocumentElement

        '取新纪录项
        Dim nodeList As XmlNodeList = oRoot.SelectNodes("row")

        For i = 0 To nodeList.Count - 1
            Dim node As XmlNode = nodeList.Item(i)

            oItem = New TrkCargoItem
            oItem.SetService(G_objService)
            ' An id above zero loads the stored line first. Otherwise the item is filled only from
            ' the grid's cells.
            lID = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, 0))

            If lID > 0 Then
                oItem.LoadFromDB(lID)
            End If


            lCol = CtlGridEdit1.CvtColNameToIdx("TrkCargoNo")
            If lCol >= 0 Then
                ' Numeric columns are converted with SB_MyVal and text columns are trimmed with
                ' SB_MyTrim. The cargo number alone goes through SB_GetNo.
                oItem.TrkCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemStyleNo")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemStyleNo") >= 0 Then
                oItem.CargoItemStyleNo = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemCodeNo")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemCodeNo") >= 0 Then
                oItem.CargoItemCodeNo = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemQty")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemQty") >= 0 Then
                oItem.CargoItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemPackage")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemPackage") >= 0 Then
                oItem.CargoItemPackage = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemPkgQty")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemPkgQty") >= 0 Then
                oItem.CargoItemPkgQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") >= 0 Then
                oItem.CargoItemPerWT = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemPerVol")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemPerVol") >= 0 Then
                oItem.CargoItemPerVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemPri")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemPri") >= 0 Then
                oItem.CargoItemPri = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemWT")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemWT") >= 0 Then
                oItem.CargoItemWT = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemVol")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemVol") >= 0 Then
                oItem.CargoItemVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemAmount")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemAmount") >= 0 Then
                oItem.CargoItemAmount = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemLen")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemLen") >= 0 Then
                oItem.CargoItemLen = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemWid")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemWid") >= 0 Then
                oItem.CargoItemWid = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemHei")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemHei") >= 0 Then
                oItem.CargoItemHei = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemRow")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemRow") >= 0 Then
                oItem.CargoItemRow = G_objService.SB_MyVal(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("TrkCargoName")
            If CtlGridEdit1.CvtColNameToIdx("TrkCargoName") >= 0 Then
                oItem.TrkCargoName = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemNote")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemNote") >= 0 Then
                oItem.CargoItemNote = G_objService.SB_MyTrim(SubGetXMLValueByIdx(node, lCol))
            End If

            ' Every row is added, including ones DoSave later skips because they belong to another
            ' bill.
            oArr.Add(oItem)


        Next

    End Sub

    ''' <summary>
    ''' Finds the child element named "c_" followed by the index; for example, lCol 3 reads
    ''' &lt;c_3&gt;. It returns that element's inner text, or an empty string when the cell is
    ''' absent, so a missing cell reads as blank instead of raising an error.
    ''' </summary>
    Public Function SubGetXMLValueByIdx(ByVal oNode As XmlNode, ByVal lCol As Integer) As String
        Dim oValue As XmlNode
        oValue = oNode.SelectSingleNode("c_" & lCol)
        If Not oValue Is Nothing Then
            Return oValue.InnerText
        Else
            Return ""
        End If


    End Function

    Private Sub PrvCheck()

    End Sub

End Class
