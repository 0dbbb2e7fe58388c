Imports Fennoza.CalvoBex
Imports AWWMSMain
Imports Fennoza.AWWMSMain
Partial Public Class WMSOPStkFeeAllMake
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the number returned by MakeAllCustomer. It stays 0 until the button handler runs.
    ''' </summary>
    Public lTotalCount As Integer = 0
    ''' <summary>
    ''' Becomes True only after MakeAllCustomer has returned without throwing.
    ''' </summary>
    Public bOK As Boolean = False
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
        ' The default warehouse comes from a parameter that the service looks up.
        mtWarehouseNo.Value = G_objService.LG_GetParaStr(110)
        Dim dtTmp As Date
        ' Goes back Today.Day - 1 days. For a today that is the 15th, that is 14 days back,
        ' which is the 1st of the current month.
        dtTmp = DateAdd(DateInterval.Day, -1 * Today.Day + 1, Today)
        ' Then steps back one month, which gives the 1st of the previous month.
        dtTmp = DateAdd(DateInterval.Month, -1, dtTmp)

        dtFeeFromDate.Value = dtTmp
        ' One month after the start date, less one day. Starting from the 1st of a month, this
        ' lands on the last day of that month, so the range covers the whole month.
        dtFeeToDate.Value = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, dtTmp))
        End If

        '操作按钮的赋值
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)  '生成全部仓租费
        ' The caption of the button comes from field 7004008 and its tooltip from field 7004009,
        ' both looked up through the service.
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)   '生成账号下所有客户的仓储费
    End Sub
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Dim oObj As New WMSOPStkFeeMake
        Dim strSQLWMSIn As String, strSQLWMSOut As String
        ' The fee maker gets the page's service before anything else is called on it.
        oObj.SetService(G_objService)
        ' Only the warehouse filter is passed, so each fragment is either the warehouse condition
        ' or an empty string when no warehouse is chosen.
        strSQLWMSIn = GetQrySQLWMSIn("", mtWarehouseNo.Value, "", "", "", "", "")
        strSQLWMSOut = GetQrySQLWMSOut("", mtWarehouseNo.Value, "", "", "", "", "")

        ' The chosen date range and the two filter fragments go to the fee maker, and its return
        ' value is kept as the total.
        lTotalCount = oObj.MakeAllCustomer(0, dtFeeFromDate.Value, dtFeeToDate.Value, strSQLWMSIn, strSQLWMSOut)
        bOK = True
    End Sub
    ''' <summary>
    ''' Builds extra SQL conditions for the inbound tables. Every condition starts with " and ", so
    ''' the result can be appended after an existing WHERE clause. Empty arguments are skipped, and
    ''' if all are empty the result is an empty string.
    ''' </summary>
    Private Function GetQrySQLWMSIn(strCustomerNo As String, strWarehouseNo As String,
                                       strMaterialNo As String, strCargoCodeNo As String, strCargoStyleNo As String,
                                       strCargoName As String, strItemCodeNo As String) As String
        Dim strRet As String = ""
        If strCustomerNo.Length > 0 Then
            '** 客户号
            strRet = strRet & " and WMSInMain.InCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        End If
        If strWarehouseNo.Length > 0 Then
            strRet = strRet & " and WMSInMain.WareHouseNo='" & Replace(strWarehouseNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strRet = strRet & " and WMSInItem.InItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        If strCargoName.Length > 0 Then
            ' The % on both sides makes this match any material name that contains the given text.
            strRet = strRet & " and WMSItCNo.MaterialNameC like '%" & Replace(strCargoName, "'", "''") & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strRet = strRet & " and WMSInItem.InItemCargoNo='" & Replace(strCargoCodeNo, "'", "''") & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strRet = strRet & " and WMSInItem.InItemStyleNo='" & Replace(strCargoStyleNo, "'", "''") & "'"
        End If
        If strItemCodeNo.Length > 0 Then
            strRet = strRet & " and WMSInItem.InItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strRet = strRet & " and WMSInItem.InItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        Return strRet
    End Function
    ''' <summary>
    ''' Same construction as GetQrySQLWMSIn, but against the outbound tables and columns. Keep the
    ''' two functions in step when a filter changes.
    ''' </summary>
    Private Function GetQrySQLWMSOut(strCustomerNo As String, strWarehouseNo As String,
                                       strMaterialNo As String, strCargoCodeNo As String, strCargoStyleNo As String,
                                       strCargoName As String, strItemCodeNo As String) As String
        Dim strRet As String = ""
        If strCustomerNo.Length > 0 Then
            '** 客户号
            strRet = strRet & " and WMSOutMain.OutCustomerNo='" & Replace(strCustomerNo, "'", "''") & "'"
        End If
        If strWarehouseNo.Length > 0 Then
            strRet = strRet & " and WMSOutMain.WareHouseNo='" & Replace(strWarehouseNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strRet = strRet & " and WMSOutItem.OutItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        If strCargoName.Length > 0 Then
            strRet = strRet & " and WMSItCNo.MaterialNameC like '%" & Replace(strCargoName, "'", "''") & "%'"
        End If
        If strCargoCodeNo.Length > 0 Then
            strRet = strRet & " and WMSOutItem.OutItemCargoNo='" & Replace(strCargoCodeNo, "'", "''") & "'"
        End If
        If strCargoStyleNo.Length > 0 Then
            strRet = strRet & " and WMSOutItem.OutItemStyleNo='" & Replace(strCargoStyleNo, "'", "''") & "'"
        End If
        If strItemCodeNo.Length > 0 Then
            strRet = strRet & " and WMSOutItem.OutItemCodeNo='" & Replace(strItemCodeNo, "'", "''") & "'"
        End If
        If strMaterialNo.Length > 0 Then
            strRet = strRet & " and WMSOutItem.OutItemCargoNo='" & Replace(strMaterialNo, "'", "''") & "'"
        End If
        Return strRet
    End Function

End Class
