Imports System.Xml
Imports System.Data.SqlClient
Partial Class FMSPakingList
    Inherits WelraVio.SysPageBase
  #Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub

  #End Region
    Public lOK As Integer = 0
    Private lHBLID As Integer
    Private lOBLID As Integer
    Public oCon As New DorneZo.SvcConBill
    Public oOBL As New DorneZo.SvcCBWholeBill
    Public lKey As Integer
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Page_Load runs on every request, postbacks included. lKey is an Integer, so the list
        ' filter below only ever receives the numeric form of the MainKey value that SB_MyVal
        ' returns.
        lKey = G_objService.SB_MyVal(Request("MainKey"))

        ' The five blank entry rows are set only on the first request, not on postbacks.
        If Not IsPostBack Then
            CtlGridEdit1.NewRowCount = 5
        End If
        ' This limits the list to containers under one bill. For example, a lKey of 42 gives the
        ' filter " SvcConBill.HBillID=42".
        Ctllistview1.AttSQL = " SvcConBill.HBillID=" & lKey
        ' The column index is resolved by name and built into the script text. If ContainerCode is
        ' column 3, the string becomes "onblur|ChkContainerCode(%ROW%,3)". %ROW% stays as literal
        ' text.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("ContainerCode")) = "onblur|ChkContainerCode(%ROW%," & CtlGridEdit1.CvtColNameToIdx("ContainerCode") & ")"
        ' The condition begins with " And ", so it is appended to an existing condition. It limits
        ' container types to ConInnerType=0.
        CtlGridEdit1.ColAttSQL(CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo")) = " And ConInnerType=0 "

    End Sub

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

    ''' <summary>
    ''' This reads the child element named "c_" plus the column number, so lCol 2 reads &lt;c_2&gt;.
    ''' A missing element returns "", the same as an empty one.
    ''' </summary>
    Function SubGetXMLValueByIdx(ByVal oNode As System.Xml.XmlNode, _
                                  ByVal lCol As Integer) As String
        Dim oTagNode As XmlNode
        oTagNode = oNode.SelectSingleNode("c_" & lCol)
        If Not oTagNode Is Nothing Then
            SubGetXMLValueByIdx = oTagNode.InnerText
        Else
            SubGetXMLValueByIdx = ""
        End If

    End Function
End Class
