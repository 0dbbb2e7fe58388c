' Splits one truck cargo item of an order into several rows that are edited in a grid, then saves
' them. On first load the page reads the order and cargo item IDs from the request, loads that
' item and fills the grid with just that item. On every request it also attaches client-side keyup
' total handlers to the quantity, weight and volume columns. Saving runs BtnSave_ServerClick, then
' DoSave, then SaveEditGrid, which turns the grid's XML rows into TrkCargoItem objects. DoSave
' checks that the rows' summed quantity, weight and volume equal the source item's before it
' writes each row.
Imports CalvoBex.SysConst
Imports systemgc = System.GC
Imports sp = System.Runtime.InteropServices.Marshal
Imports Fennoza.AWTruckMain
Imports Fennoza.AWWMSMain
Imports System.Xml
Imports WelraVio.CustomControls

Public Class TMSCargoItemQuick
    Inherits WelraVio.SysPageBase

    Public oInPreMain As New WMSInPreMain  '入库主表
    Dim oInMain As New WMSInMain    '入库明细表

    ''' <summary>
    ''' Set only on first load, from the OrderBillID request value; DoSave declares its own local
    ''' variable of the same name and reads the request again.
    ''' </summary>
    Public lOrderBillID As Integer   '订单单ID
    ''' <summary>
    ''' The page object is rebuilt on every request, so these fields start at zero on a postback
    ''' until DoSave reloads the source item.
    ''' </summary>
    Dim lTrkCargoItemID As Integer = 0 '货单开始编号
    Dim lCargoItemWT As Decimal = 0
    Dim lCargoItemVol As Decimal = 0
    Dim lCargoItemQty As Decimal = 0

    ''' <summary>
    ''' Source cargo item being split. DoSave compares totals against it and copies its descriptive
    ''' fields onto new rows. SaveEditGrid has a local variable of the same name that hides this
    ''' field.
    ''' </summary>
    Dim oTrkCargoItem As New TrkCargoItem

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load, Me.Load
        ' Service objects are attached on every request, postbacks included, before any LoadFromDB
        ' or SaveToDB call can use them.
        oInMain.SetService(G_objService)
        oInPreMain.SetService(G_objService)

        oTrkCargoItem.SetService(G_objService)

        Dim strHeadScript As String
        Dim strScript As String = ""
        If (Not Page.IsPostBack) Then
            lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))
            lTrkCargoItemID = G_objService.SB_MyVal(Request("TrkCargoItemID"))
            If lOrderBillID > 0 Then
                If oTrkCargoItem.LoadFromDB(lTrkCargoItemID) Then

                    ' DoSave does not read this view-state value; it takes the ID from the request
                    ' again.
                    Me.ViewState("TrkCargoItemID") = lTrkCargoItemID

                    lCargoItemWT = oTrkCargoItem.CargoItemWT
                    lCargoItemVol = oTrkCargoItem.CargoItemVol
                    lCargoItemQty = oTrkCargoItem.CargoItemQty

                    CtlGridEdit1.IsRunning = False

                End If
                ' Runs whenever the order ID is positive, even if the item failed to load. For
                ' item 57 the clause appended is " And TrkCargoItem.TrkCargoItemID=57", so the
                ' grid starts with that one row.
                CtlGridEdit1.MakingData(" And TrkCargoItem.TrkCargoItemID=" & lTrkCargoItemID)
            End If
        End If
        ' Button text and tooltip come from caption IDs and are reassigned on every request, not
        ' only the first.
        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Me.CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("TrkCargoNo")) = "MTMaterialNo',0,'%ROW%"  '取出数据后默认行号
        ' Each script takes the form "event|function(this,column index)". If CargoItemQty is
        ' column 4, typing in that column calls OnGridTotalQty(this,4).
        strHeadScript = "onkeyup|OnGridTotalQty(this," & CtlGridEdit1.CvtColNameToIdx("CargoItemQty") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemQty")) = strHeadScript   '绑定汇总数量
        strScript = "onkeyup|OnGridTotalWT(this," & CtlGridEdit1.CvtColNameToIdx("CargoItemWT") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemWT")) = strScript   '绑定汇总重量
        strHeadScript = "onkeyup|OnGridTotalVol(this," & CtlGridEdit1.CvtColNameToIdx("CargoItemVol") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemVol")) = strHeadScript   '绑定汇总体积
        PrvCheck()
    End Sub


    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean
        Dim lOrderBillID As Integer
        ' Both IDs come from the request, not view state, so the save depends on the query string
        ' still being present on the postback.
        lOrderBillID = G_objService.SB_MyVal(Request("OrderBillID"))    '订单货物开始编号
        lTrkCargoItemID = G_objService.SB_MyVal(Request("TrkCargoItemID"))

        ' Reloads the source item because the totals set in Page_Load are lost between requests.
        ' If the load fails, the totals stay zero, so the grid rows must then also sum to zero.
        If oTrkCargoItem.LoadFromDB(lTrkCargoItemID) Then
            lCargoItemWT = oTrkCargoItem.CargoItemWT
            lCargoItemVol = oTrkCargoItem.CargoItemVol
            lCargoItemQty = oTrkCargoItem.CargoItemQty
        End If

        Dim i As Integer, j As Integer
        Dim strinfo As String = ""

        If lOrderBillID > 0 Then
            Dim oArr As ArrayList = New ArrayList
            SaveEditGrid(oArr)
            Dim TempAllCargoItemQty As Decimal = 0.0
            Dim TempAllCargoItemWT As Decimal = 0.0
            Dim TempAllCargoItemVol As Decimal = 0.0
            Dim TempTrkCargoItem As TrkCargoItem
            ' Sums every grid row, including the first row, which SaveEditGrid loads from the
            ' existing record.
            For i = 0 To oArr.Count - 1 Step +1
                TempTrkCargoItem = New TrkCargoItem

                TempTrkCargoItem = oArr.Item(i)
                TempAllCargoItemQty += TempTrkCargoItem.CargoItemQty
                TempAllCargoItemWT += TempTrkCargoItem.CargoItemWT
                TempAllCargoItemVol += TempTrkCargoItem.CargoItemVol
            Next
            ' Sums must equal the source totals exactly, not merely stay below them. For example,
            ' a source quantity of 10 passes with rows of 4 and 6, but fails with rows of 4 and 5.
            ' Each later mismatch overwrites the message, so volume is reported before weight and
            ' weight before quantity.
            If (TempAllCargoItemQty - lCargoItemQty) = 0 Then
            Else
                strinfo = "件数不可超出运单订单货物件数！"
            End If
            If (TempAllCargoItemWT - lCargoItemWT) = 0 Then
            Else
                strinfo = "重量不可超出运单订单货物重量！"
            End If
            If (TempAllCargoItemVol - lCargoItemVol) = 0 Then
            Else
                strinfo = "体积不可超出运单订单货物体积！"
            End If
            If strinfo.Length > 0 Then
                ' The message is written straight into the response as an alert script, and
                ' nothing is saved.
                Response.Write("<Script>alert('" + strinfo + "')</Script>")
                Return False
            End If
            Dim oTrkCargoItemNew As TrkCargoItem
            For j = 0 To oArr.Count - 1 Step +1
                oTrkCargoItemNew = New TrkCargoItem
                oTrkCargoItemNew = oArr.Item(j)
                ' Only rows whose status is new get the order ID, creator and the source item's
                ' descriptive fields. The first row, loaded from the database, keeps its own
                ' values apart from the grid columns.
                If oTrkCargoItemNew.ObjStatus = SysObjStatusConstants.SB_OBJ_STATUS_NEW Then
                    oTrkCargoItemNew.OrderBillID = lOrderBillID
                    oTrkCargoItemNew.MakingDate = Now
                    ' The creator is read from session parameter 101.
                    oTrkCargoItemNew.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oTrkCargoItemNew.CargoItemType = oTrkCargoItem.CargoItemType    '物品类型
                    oTrkCargoItemNew.TrkCargoName = oTrkCargoItem.TrkCargoName  '品牌
                    oTrkCargoItemNew.CargoItemRow = oTrkCargoItem.CargoItemRow  '行数
                    oTrkCargoItemNew.CargoItemPerVol = oTrkCargoItem.CargoItemPerVol    '每包体积
                    oTrkCargoItemNew.CargoItemPkgQty = oTrkCargoItem.CargoItemPkgQty    '包装数量
                    oTrkCargoItemNew.CargoItemPackage = oTrkCargoItem.CargoItemPackage  '包装方式
                    oTrkCargoItemNew.CargoItemPerWT = oTrkCargoItem.CargoItemPerWT  '每包重量 
                    oTrkCargoItemNew.CargoItemLen = oTrkCargoItem.CargoItemLen  '长
                    oTrkCargoItemNew.CargoItemWid = oTrkCargoItem.CargoItemWid  '宽
                    oTrkCargoItemNew.CargoItemHei = oTrkCargoItem.CargoItemHei  '高
                    oTrkCargoItemNew.CargoItemNote = oTrkCargoItem.CargoItemNote    '货物备注
                    oTrkCargoItemNew.CargoItemStyleNo = oTrkCargoItem.CargoItemStyleNo  '货物款号
                    oTrkCargoItemNew.CargoItemCodeNo = oTrkCargoItem.CargoItemCodeNo    '货物编码
                    oTrkCargoItemNew.CargoItemPri = oTrkCargoItem.CargoItemPri  '货物单价
                    oTrkCargoItemNew.CargoItemAmount = oTrkCargoItem.CargoItemAmount    '货物金额
                    oTrkCargoItemNew.DangerousLevel = oTrkCargoItem.DangerousLevel
                    oTrkCargoItemNew.PageNumber = oTrkCargoItem.PageNumber
                    oTrkCargoItemNew.UnNo = oTrkCargoItem.UnNo
                    oTrkCargoItemNew.CargoItemPlanQty = oTrkCargoItem.CargoItemPlanQty
                    oTrkCargoItemNew.MaterialNumbers = oTrkCargoItem.MaterialNumbers
                End If
                ' Each row is saved on its own. A failure part way through leaves earlier rows
                ' already written.
                oTrkCargoItemNew.SaveToDB()
                oTrkCargoItemNew.ClearData(False)
            Next
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' oArr is a reference type, so rows added here are seen by DoSave even though it is passed
    ''' ByVal.
    ''' </summary>
    Private Sub SaveEditGrid(ByVal oArr As ArrayList)
        Dim lCol As Integer = -1 '栏位索引
        Dim lRow As Integer '逻辑行数量
        Dim oXmlNode As XmlNode

        Dim oTrkCargoItem As New Fennoza.AWTruckMain.TrkCargoItem


        '更新界面数据
        Dim oXmlDoc As Xml.XmlDocument = New Xml.XmlDocument
        ' FormXML returns the grid as XML, with one "row" element per line and cells named by
        ' column index.
        oXmlDoc.LoadXml(CtlGridEdit1.FormXML())
        Dim oXmlElement As XmlElement = oXmlDoc.DocumentElement
        Dim oList As Xml.XmlNodeList = oXmlElement.SelectNodes("row")


        For lRow = 0 To oList.Count - 1 Step +1
            oXmlNode = oList.Item(lRow)
            oTrkCargoItem = New Fennoza.AWTruckMain.TrkCargoItem
            oTrkCargoItem.SetService(G_objService)

            ' Only the first row reads column 0 as an existing record ID and loads that record, so
            ' it updates the source item. Later rows start as fresh objects.
            If lRow = 0 Then
                Dim lMoveItemID As Integer = G_objService.SB_MyVal(SubGetXMLValueByIdx(oXmlNode, 0))
                If (lMoveItemID > 0) Then
                    oTrkCargoItem.LoadFromDB(lMoveItemID)
                End If
            Else
            End If

            ' Each column is looked up by name and skipped when the grid lacks it (index below
            ' zero). Numbers go through SB_MyVal, text through SB_MyTrim, and the cargo number
            ' through SB_GetNo.
            lCol = CtlGridEdit1.CvtColNameToIdx("TrkCargoNo")
            If lCol >= 0 Then
                oTrkCargoItem.TrkCargoNo = G_objService.SB_GetNo(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If

            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemWT")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemWT") >= 0 Then
                oTrkCargoItem.CargoItemWT = G_objService.SB_MyVal(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemVol")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemVol") >= 0 Then
                oTrkCargoItem.CargoItemVol = G_objService.SB_MyVal(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("CargoItemQty")
            If CtlGridEdit1.CvtColNameToIdx("CargoItemQty") >= 0 Then
                oTrkCargoItem.CargoItemQty = G_objService.SB_MyVal(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("ItemShipper")
            If CtlGridEdit1.CvtColNameToIdx("ItemShipper") >= 0 Then
                oTrkCargoItem.ItemShipper = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("ItemActShipperName")
            If CtlGridEdit1.CvtColNameToIdx("ItemActShipperName") >= 0 Then
                oTrkCargoItem.ItemActShipperName = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("ItemShipperTel")
            If CtlGridEdit1.CvtColNameToIdx("ItemShipperTel") >= 0 Then
                oTrkCargoItem.ItemShipperTel = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("Consignee")
            If CtlGridEdit1.CvtColNameToIdx("Consignee") >= 0 Then
                oTrkCargoItem.Consignee = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("ActConsignee")
            If CtlGridEdit1.CvtColNameToIdx("ActConsignee") >= 0 Then
                oTrkCargoItem.ActConsignee = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            lCol = CtlGridEdit1.CvtColNameToIdx("ConsigneeTel")
            If CtlGridEdit1.CvtColNameToIdx("ConsigneeTel") >= 0 Then
                oTrkCargoItem.ConsigneeTel = G_objService.SB_MyTrim(SubGetXMLValueByIdx(oXmlNode, lCol))
            End If
            ' Rows are added in grid order, so DoSave sees the loaded record first.
            oArr.Add(oTrkCargoItem)
        Next

    End Sub

    Public Function SubGetXMLValueByIdx(ByVal oNode As System.Xml.XmlNode, ByVal lCol As Integer) As String
        Dim lsValue As Xml.XmlNode
        ' Column 3 is read from the child element "c_3". A missing cell yields an empty string
        ' rather than an error.
        lsValue = oNode.SelectSingleNode("c_" & lCol)
        If lsValue Is Nothing Then
            SubGetXMLValueByIdx = ""
        Else
            SubGetXMLValueByIdx = lsValue.InnerText
        End If
    End Function


    Private Sub PrvCheck()
    End Sub

End Class
