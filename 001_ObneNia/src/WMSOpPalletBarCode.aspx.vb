' Handles a pallet-to-location barcode scan on each request. The location barcode is matched
' first, and only a location with status 0 accepts a pallet whose barcode exists. On success the
' pallet records the location and its clear details, the location moves to status 100 with its old
' pallet kept as the previous one, and both inputs are emptied. Failures are reported through
' m_strErrorMsg.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports WelraVio
Imports WelraVio.CustomControls
Imports Fennoza.AWWMSMain
Public Class WMSOpPalletBarCode
    Inherits SysPageBase
    Public lInItemID As Integer
    Public oPallet As New WMSPallet
    Public oMTLocation As New MTLocation
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        '在此处放置初始化页所使用的代码
        InitializeComponent()
        m_bCheckLogin = True
    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        oPallet.SetService(G_objService)
        oMTLocation.SetService(G_objService)
        ' Runs on every request, including the first. With empty inputs the BarCode<>'' condition
        ' matches no row, so nothing changes.
        Call BarCode()
    End Sub

    Public Sub BarCode()
        Dim rs As ADODB.Recordset
        ' Only the first 12 characters of the location scan are used. Single quotes are doubled so
        ' the text stays inside the SQL literal, e.g. O'1 becomes O''1.
        rs = G_objService.DB_ExecSelectSQL("Select *  From MTLocation Where BarCode<>'' and BarCode='" & Replace(Left(txtLocationNoBarCode.Value, 12), "'", "''") & "'", False)
        If rs.EOF = False Then
            oMTLocation.SetService(G_objService)
            If oMTLocation.LoadFromDB(rs.Fields("LocationNo").Value) = True Then
                If oMTLocation.LCStatus = 0 Then
                    Dim rsd As ADODB.Recordset
                    rsd = G_objService.DB_ExecSelectSQL("Select *  From WMSPallet Where PalletBarCode<>''  and PalletBarCode='" & Replace(txtPallerBarCode.Value, "'", "''") & "'", False)
                    If rsd.EOF = False Then
                        oPallet.SetService(G_objService)
                        If oPallet.LoadFromDB(rsd.Fields("PalletID").Value) = True Then
                            oPallet.LocationNo = rs.Fields("LocationNo").Value
                            oPallet.ClearFlag = 1
                            oPallet.ClearDate = Now()
                            oPallet.ClearPersonNo = G_objService.LG_GetParaStr(101)
                            If oPallet.SaveToDB() = True Then
                                oMTLocation.LCStatus = 100
                                ' The old pallet is copied before PalletID is overwritten;
                                ' swapping these lines would store the new pallet in both fields.
                                oMTLocation.PrePalletID = oMTLocation.PalletID
                                oMTLocation.PalletID = oPallet.PalletID
                                oMTLocation.SaveToDB()
                                txtPallerBarCode.Value = ""
                                txtLocationNoBarCode.Value = ""
                            End If
                        End If
                    Else
                        m_strErrorMsg = "托盘条形码不存在"
                    End If
                Else
                    m_strErrorMsg = "库位已被占用，请重新扫描"
                End If
            End If
        End If
    End Sub
End Class
