Imports System.Web.UI

Imports CalvoBex
Imports AWSvcMain
Partial Public Class TsFeeQuick
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The trimmed OBLID request value, used as the fee group number; it filters both the
    ''' MTFeeGroup lookup and the grid's rows.
    ''' </summary>
    Dim strKey As String
    ''' <summary>
    ''' Stays -1 when no MTFeeGroup row matches the key; otherwise it holds that row's FeeGroupType,
    ''' converted through SB_MyVal.
    ''' </summary>
    Public lMyFeeGroupType As Integer = -1

    Public Sub New()
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        strKey = G_objService.SB_MyTrim(Request("OBLID"))
        ' New grid rows start with CreditDebitType 1 and UnitType 12; column names are turned into
        ' indexes because the grid settings are indexed by position.
        CtlGridEdit1.ColDefault(CtlGridEdit1.CvtColNameToIdx("CreditDebitType")) = 1
        CtlGridEdit1.ColDefault(CtlGridEdit1.CvtColNameToIdx("UnitType")) = 12
        Dim sql As String
        ' Doubling apostrophes keeps a key such as O'B inside the SQL string literal; the grid
        ' filter below escapes it the same way.
        sql = "Select * from MTFeeGroup where FeeGroupNo='" & Replace(strKey, "'", "''") & "'"
        Dim oRs As ADODB.Recordset
        oRs = New ADODB.Recordset()
        oRs = G_objService.DB_ExecSelectSQL(sql, False)
        If (Not oRs.EOF) Then
            lMyFeeGroupType = CInt(G_objService.SB_MyVal(oRs.Fields("FeeGroupType").Value))
        End If
        ' The leading " and" means this text is appended to the grid's own query condition, so the
        ' grid shows only this group's fee lines.
        CtlGridEdit1.AttSQL = " and FeeGroupNo='" & Replace(strKey, "'", "''") & "'"
        Dim myAttStr As String
        ' Both unit columns get the same onchange script, filled with the row placeholder and both
        ' column indexes.
        myAttStr = "onchange|OnChangeUnit(%ROW%," & CtlGridEdit1.CvtColNameToIdx("UnitType") & "," & CtlGridEdit1.CvtColNameToIdx("UnitType1") & ")"
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("UnitType")) = myAttStr
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("UnitType1")) = myAttStr
        ' Twenty blank rows are offered for entering new fee lines.
        CtlGridEdit1.NewRowCount = 20
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub


    '每行(有费用代码的)存为该费用组的一条费用
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        For iRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("FeeTypeNo"))).Length = 0 Then Continue For
            Dim oItem As New AWSvcMain.TsInputFee
            oItem.SetService(G_objService)
            Dim lID As Integer = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("InputFeeID"))))
            If lID > 0 AndAlso Not oItem.LoadFromDB(lID) Then Continue For
            GridRowToObj(CtlGridEdit1, iRow, oItem)
            oItem.FeeGroupNo = strKey
            If Not oItem.SaveToDB() Then
                m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
                Exit Sub
            End If
        Next
    End Sub
End Class
