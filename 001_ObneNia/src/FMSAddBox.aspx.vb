Imports ADODB
Imports AWSysMonthGrp.SysMonthGrp
Public Class FMSAddBox
    Inherits WelraVio.SysPageBase


    Public lOK As Integer = 0

    Dim lHBLID As Integer
    Dim lOBLID As Integer
    Public oCon As New DorneZo.SvcConBill
    Public oOBL As New DorneZo.SvcCBWholeBill


    Public lKey As Integer

    

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lCol As Integer
        Dim nContainerCol As Integer
        Dim bIsExist As Boolean

        ' MainKey from the query string is turned into a number by SB_MyVal and kept in lKey.
        lKey = G_objService.SB_MyVal(Request("MainKey"))

        ' The count of blank new rows is set only on the first request, so a postback keeps the
        ' rows the user already has.
        If IsPostBack = False Then
            CtlGridEdit1.NewRowCount = 5
        End If
        ' Leaving a ContainerCode cell calls the client function ChkContainerCode with the row
        ' (the %ROW% placeholder) and that column's index.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("ContainerCode")) = "onblur|ChkContainerCode(%ROW%," & CtlGridEdit1.CvtColNameToIdx("ContainerCode") & ")"

        ' This SQL fragment is added to the ContainerTypeNo lookup, so the list offers only types
        ' whose ConInnerType is 0.
        CtlGridEdit1.ColAttSQL(CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo")) = " And ConInnerType=0 "

    End Sub


    ''' <summary>
    ''' Reads the child element named "c_" plus the column index (lCol 3 gives "c_3") and returns
    ''' its text, or an empty string when there is no such child.
    ''' </summary>
    '保存:箱号不为空的每一行加入(或更新)本分单的箱
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim nContainerCol As Integer = CtlGridEdit1.CvtColNameToIdx("ContainerCode")
        Dim lCol As Integer
        Dim oHBL As New DorneZo.SvcCBPartBill
        oHBL.SetService(G_objService)
        If oHBL.LoadFromDB(lKey) Then lOBLID = oHBL.Obj_HBill.OrderBillID
        lOK = 1
        For lRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, nContainerCol)).Length > 0 Then
                oCon = New DorneZo.SvcConBill
                oCon.SetService(G_objService)
                If G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, 0)) > 0 Then oCon.LoadFromDB(G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, 0)))
                oCon.HBillID = lKey
                oCon.OrderBillID = lOBLID
                For Each strField As String In New String() {"ContainerCode", "ContainerTypeNo", "SealCode", "ConBillNote", "TotalQty", "TotalWt", "TotalVol", "ConWt"}
                    lCol = CtlGridEdit1.CvtColNameToIdx(strField)
                    If lCol >= 0 Then CallByName(oCon, strField, CallType.Let, IIf(strField Like "Total*" Or strField = "ConWt", G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, lCol)), G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, lCol))))
                Next
                If Not oCon.SaveToDB() Then
                    lOK = 0
                    m_strErrorMsg = "Save Data Error!" & oCon.ErrorMessage
                End If
            End If
        Next
    End Sub

    Public Function SubGetXMLValueByIdx(ByVal oNode As Xml.XmlNode, ByVal lCol As Integer) As String
        Dim oItemNode As Xml.XmlNode
        oItemNode = oNode.SelectSingleNode("c_" & lCol)
        If oItemNode Is Nothing = False Then
            SubGetXMLValueByIdx = oItemNode.InnerText
        Else
            SubGetXMLValueByIdx = ""
        End If
    End Function


End Class
