Imports System.Web.UI

Public Class DRPOutPreItemRec
    Inherits WelraVio.SysPageBase
    Public oWMSOutPreItem As New Fennoza.AWWMSMain.WMSOutPreItem
    Public oWMSOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain

    ''' <summary>
    ''' Stays -1 unless the OrderBillID request value converts to something else; the save and New
    ''' handlers read it to tie a line to its order bill.
    ''' </summary>
    Dim lOrderBillID As Integer = -1

    ''' <summary>
    ''' Key of the line being edited, read from MainKey on every request; a value of zero or less
    ''' means a new line, and every branch below tests it for that.
    ''' </summary>
    Dim lKey As Integer
    Dim lExpressID As Integer = -1

    ''' <summary>
    ''' Set to 1 after every save attempt, whether or not the save succeeded.
    ''' </summary>
    Public lOK As Integer = 0

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        oWMSOutPreItem.SetService(G_objService)
        ' Taken from the request here, but on a postback for an existing line it is replaced below
        ' by the ExpressID stored on that line.
        lExpressID = CInt(G_objService.SB_MyVal(Request("MyID")))

        lKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        lOrderBillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))

        ' On first display the line is loaded and shown; on postbacks it is only reloaded, so the
        ' values the user typed into the controls are not overwritten.
        If Not IsPostBack Then
            If lKey > 0 Then
                If oWMSOutPreItem.LoadFromDB(lKey) Then
                    ShowFrObj()
                    ' The lock on ready quantity is checked only on first display; PrvCheck below
                    ' applies the lock tied to the order header on every request.
                    If oWMSOutPreItem.ReadyItemQty > 0 Then
                        PageLockForm()
                    End If

                Else
                    ' On a failed load nothing is shown, and the error text is both kept and
                    ' written straight into the response.
                    m_strErrorMsg = "Load Data Error!" + oWMSOutPreItem.ErrorMessage
                    Response.Write(oWMSOutPreItem.ErrorMessage)
                End If
            Else
                ShowFrObj()
            End If
        Else

            If lKey > 0 Then
                If oWMSOutPreItem.LoadFromDB(lKey) Then
                    lExpressID = oWMSOutPreItem.ExpressID
                End If
            End If
        End If

        ' Runs on every request, after the branch above, so captions, key-up handlers and the
        ' material selector are set again on each postback.
        m_lInputChkIdx = 45601
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        nmOutPrePackageQty.AttEvents = "onkeyup|OnCheckAmount()"
        nmOutPreQtyPerPackage.AttEvents = "onkeyup|OnCheckAmount()"
        nmOutPreItemQty.AttEvents = "onkeyup|OnCheckAmount()"
        mtOutPreItemCargoNo.SelPara = "MTMaterialNo"
        nmOutPreItemPri.AttEvents = "onkeyup|OnCheckAmount()"
        ' Must run after the line is loaded, because it reads the line's OutPreMainID to find the
        ' order header.
        PrvCheck()

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If lKey > 0 Then
            ' The line is reloaded before the form values are copied onto it, so fields the form
            ' does not hold keep their stored values.
            If oWMSOutPreItem.LoadFromDB(lKey) Then
                SaveToObj()
                If oWMSOutPreItem.SaveToDB() Then
                    ' Order totals are recalculated only after a successful save, so a failed save
                    ' leaves them unchanged.
                    oWMSOutPreItem.CheckTotal(oWMSOutPreItem.OutPreItemID)
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusEdit
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oWMSOutPreItem.ObjStatus) & "Save Data Error!" + oWMSOutPreItem.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oWMSOutPreItem.ErrorMessage + "Key=" & lKey
            End If
        Else
            ' A new line takes its parent IDs from the request again, and each is assigned only
            ' when it is positive.
            lExpressID = CInt(G_objService.SB_MyVal(Request("MyID")))
            If lExpressID > 0 Then
                oWMSOutPreItem.ExpressID = lExpressID
            End If
            lOrderBillID = CInt(G_objService.SB_MyVal(Request("OrderBillID")))
            If lOrderBillID > 0 Then
                oWMSOutPreItem.OrderBillID = lOrderBillID
            End If

            SaveToObj()
            If oWMSOutPreItem.SaveToDB() Then
                oWMSOutPreItem.CheckTotal(oWMSOutPreItem.OutPreItemID)
            Else
                m_strErrorMsg = "Save Data Error!" + oWMSOutPreItem.ErrorMessage
            End If
        End If
        lOK = 1
    End Sub

    Private Sub ShowFrObj()

        ctOutPreItemTye.Value = oWMSOutPreItem.OutPreItemTye
        nmOutPreItemQty.Value = oWMSOutPreItem.OutPreItemQty
        nmOutPreItemPri.Value = oWMSOutPreItem.OutPreItemPri
        nmOutPreItemAmount.Value = oWMSOutPreItem.OutPreItemAmount
        mtOutPreItemCargoNo.Value = oWMSOutPreItem.OutPreItemCargoNo
        nmOutPreItemOutQty.Value = oWMSOutPreItem.OutPreItemOutQty
        nmOutPrePackageQty.Value = oWMSOutPreItem.OutPrePackageQty
        nmInStockPkgQty.Value = oWMSOutPreItem.InStockPkgQty
        nmInStockItemQty.Value = oWMSOutPreItem.InStockItemQty

        nmReadyPkgQty.Value = oWMSOutPreItem.ReadyPkgQty
        nmReadyItemQty.Value = oWMSOutPreItem.ReadyItemQty
        nmOutPreQtyPerPackage.Value = oWMSOutPreItem.OutPreQtyPerPackage

        txtOutPreItemColor.Value = oWMSOutPreItem.OutPreItemColor
        txtOutPreItemCode.Value = oWMSOutPreItem.OutPreItemCode
        txtOutPreItemHSCode.Value = oWMSOutPreItem.OutPreItemHSCode
        txtOutPreItemCargoModel.Value = oWMSOutPreItem.OutPreItemCargoModel
        txtOutPreItemDesc.Value = oWMSOutPreItem.OutPreItemDesc
        txtOutPreItemNote.Value = oWMSOutPreItem.OutPreItemNote
        txtOutPreItemStyleNo.Value = oWMSOutPreItem.OutPreItemStyleNo
        txtOutPreItemCodeNo.Value = oWMSOutPreItem.OutPreItemCodeNo
        txtPackageName.Value = oWMSOutPreItem.PackageName
    End Sub

    ''' <summary>
    ''' Copies the form back in the same field order ShowFrObj uses, so a field added to one should
    ''' be added to the other.
    ''' </summary>
    Private Sub SaveToObj()

        oWMSOutPreItem.OutPreItemTye = ctOutPreItemTye.Value
        oWMSOutPreItem.OutPreItemQty = nmOutPreItemQty.Value
        oWMSOutPreItem.OutPreItemPri = nmOutPreItemPri.Value
        ' The amount is stored as the field holds it and is not recalculated from quantity and
        ' price here.
        oWMSOutPreItem.OutPreItemAmount = nmOutPreItemAmount.Value
        oWMSOutPreItem.OutPreItemCargoNo = mtOutPreItemCargoNo.Value
        Dim rsTmp As ADODB.Recordset
        Dim Sqlstr As String

        ' Single quotes in the material number are doubled so that the number stays inside the SQL
        ' string literal.
        Sqlstr = "SELECT * FROM MTMaterial where MaterialNo='" & Replace(mtOutPreItemCargoNo.Value, "'", "''") & "' "
        rsTmp = G_objService.DB_ExecSelectSQL(Sqlstr, False)
        ' If no material matches, the cargo name keeps the value loaded from the database, or
        ' stays empty for a new line.
        If Not rsTmp.EOF Then
            oWMSOutPreItem.OutPreItemCargoName = G_objService.SB_MyTrim(rsTmp.Fields("MaterialNameC").Value)
        End If

        oWMSOutPreItem.OutPreItemOutQty = nmOutPreItemOutQty.Value

        oWMSOutPreItem.OutPrePackageQty = nmOutPrePackageQty.Value
        oWMSOutPreItem.InStockPkgQty = nmInStockPkgQty.Value
        oWMSOutPreItem.InStockItemQty = nmInStockItemQty.Value
        oWMSOutPreItem.ReadyPkgQty = nmReadyPkgQty.Value
        oWMSOutPreItem.ReadyItemQty = nmReadyItemQty.Value
        oWMSOutPreItem.OutPreQtyPerPackage = nmOutPreQtyPerPackage.Value
        oWMSOutPreItem.OutPreItemColor = txtOutPreItemColor.Value
        oWMSOutPreItem.OutPreItemCode = txtOutPreItemCode.Value
        oWMSOutPreItem.OutPreItemHSCode = txtOutPreItemHSCode.Value
        oWMSOutPreItem.OutPreItemCargoModel = txtOutPreItemCargoModel.Value

        oWMSOutPreItem.OutPreItemDesc = txtOutPreItemDesc.Value
        oWMSOutPreItem.OutPreItemNote = txtOutPreItemNote.Value
        oWMSOutPreItem.OutPreItemStyleNo = txtOutPreItemStyleNo.Value
        oWMSOutPreItem.OutPreItemCodeNo = txtOutPreItemCodeNo.Value
        oWMSOutPreItem.PackageName = txtPackageName.Value

    End Sub

    ''' <summary>
    ''' Locks the form once the order header has an OutMainID greater than zero, then applies the
    ''' page's permission checks to the line.
    ''' </summary>
    Private Sub PrvCheck()
        oWMSOutPreMain.SetService(G_objService)
        ' For a new line nothing has been loaded, so the header is looked up with the line
        ' object's default OutPreMainID.
        oWMSOutPreMain.LoadFromDB(oWMSOutPreItem.OutPreMainID)
        Dim nOutMainID As Integer
        nOutMainID = oWMSOutPreMain.OutMainID

        If nOutMainID > 0 Then
            PageLockForm()
        End If
        PageChkPrvObject(0, oWMSOutPreItem)
        PageChkPrvForm(0)
    End Sub

    Private Sub BtnNew_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNew.ServerClick
        ' Passes on the current ExpressID and OrderBillID, so the next blank line is tied to the
        ' same parents.
        PageAfterSaveInit(-1, "MyID=" & lExpressID & "&OrderBillID=" & lOrderBillID, 1)
    End Sub

End Class
