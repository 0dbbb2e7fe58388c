Imports Fennoza.SysInterface
Partial Public Class TMSFreightRecord
    Inherits WelraVio.SysPageBase

    Private oWMSRailway As New DorneZo.WMSRailway
    ''' <summary>
    ''' Set to 1 once the save click has been handled, whether or not any record failed, so it marks that
    ''' a save pass ran rather than that it succeeded.
    ''' </summary>
    Public lok As Integer = 0
    ''' <summary>
    ''' Gathers one failure note per record whose SaveToDB returns False, each with that record's
    ''' ErrorMessage appended.
    ''' </summary>
    Public strMsg As String = ""
    ''' <summary>
    ''' Comma-separated list of row IDs; each item goes through CInt, so every entry must be an
    ''' integer string.
    ''' </summary>
    Private strRailwayID As String = ""

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Dim nCnt As Integer = 1
        If Not IsNumeric(txtGoodsTrafficRecordUnit.Value) Then
            strMsg &= " 数据保存失败！单位必须为数字。"
            lok = 1
            Exit Sub
        End If
        ' The loop index starts at 1, so item positions are read as 1-based.
        For nCnt = nCnt To G_objService.SB_SeperateGetCount(strRailwayID, ",")
            Dim streamrowid As Integer = CInt(G_objService.SB_SeperateGetItem(strRailwayID, nCnt, ","))
            ' Rows that fail to load are skipped without a message, and one oWMSRailway instance
            ' is reused for every row.
            If oWMSRailway.LoadFromDB(streamrowid) Then

                oWMSRailway.GoodsTrafficRecordCode = txtGoodsTrafficRecordCode.Value
                ' The unit text is checked as numeric before the loop, so CDec does not throw here.
                oWMSRailway.GoodsTrafficRecordUnit = CDec(txtGoodsTrafficRecordUnit.Value)
                oWMSRailway.GoodsTrafficRecordPersonNo = mtGoodsTrafficRecordPersonNo.Value
                oWMSRailway.GoodsTrafficRecordDate = dtGoodsTrafficRecordDate.Value

                If oWMSRailway.SaveToDB() = False Then
                    strMsg &= " 数据保存失败！" & oWMSRailway.ErrorMessage
                End If

            End If
        Next

        lok = 1

    End Sub


End Class
