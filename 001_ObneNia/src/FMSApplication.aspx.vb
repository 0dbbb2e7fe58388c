Imports ADODB
Imports AWSysMonthGrp.SysMonthGrp
Partial Public Class FMSApplication
    Inherits WelraVio.SysPageBase

    Public oac As New DorneZo.svcApplication
    Public apctionDate As String = ""
    Public lOK As Integer
    Public ltype As Integer = 0
    Public lKey As Integer

    ''' <summary>
    ''' Page_Load is added to the Load event here in code rather than with a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    '保存申请:表格中每一行(修改栏位、原值、新值)存为一条申请，同一批申请的申请时间相同
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim dtApply As Date = Now
        Dim lCol As Integer = CtlGridEdit1.CvtColNameToIdx("Fieldtype")
        lOK = 1
        For lRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, lCol)).Length > 0 Then
                oac = New DorneZo.svcApplication
                oac.SetService(G_objService)
                oac.OHtype = G_objService.SB_MyVal(ctOHtype.Value)
                oac.masterCode = txtMasterCode.Value
                oac.ApplyPerSonNo = IIf(mtApplyPerSonNo.Value = "", G_objService.LG_GetParaStr(101), mtApplyPerSonNo.Value)
                oac.ApplyDate = dtApply
                oac.Fieldtype = G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, lCol))
                oac.Oldvalue = G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, CtlGridEdit1.CvtColNameToIdx("Oldvalue")))
                oac.Newvalue = G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, CtlGridEdit1.CvtColNameToIdx("Newvalue")))
                If Not oac.SaveToDB() Then
                    lOK = 0
                    m_strErrorMsg = "Save Data Error!" & oac.ErrorMessage
                End If
            End If
        Next
        apctionDate = dtApply.ToString("yyyy-MM-dd HH:mm:ss")
        dtApplyDate.Value = dtApply
    End Sub

    ''' <summary>
    ''' Checks the current user's rank, finds the bill key from the entered code, stamps the
    ''' confirmation on the application rows, then opens the matching bill page in a new window.
    ''' </summary>
    Private Sub BtnTJ_ServerClick(sender As Object, e As EventArgs) Handles BtnTJ.ServerClick


        ' Lists employees whose Position matches the pattern and who are in the same user group as
        ' the current user (parameter 101).
        Dim lSql As String = " select MTEmployee.EmployeeNo from MTEmployee,SysSetUserGroup where MTEmployee.EmployeeNo =SysSetUserGroup.EmployeeNo and Position like '%经理%' and UserGroupNo =(select UserGroupNo from SysSetUserGroup where EmployeeNo='" & G_objService.LG_GetParaStr(101) & "') "
        Dim orso As Recordset = G_objService.DB_ExecSelectSQL(lSql, False)
        Dim lNum As Integer = 0
        If orso.EOF = False Then
            ' lNum counts listed employees other than the current user, so it equals RecordCount
            ' only when the user is not in the list. For example, with 3 rows and the user absent,
            ' lNum is 3; with no rows, both are 0.
            For i = 0 To orso.RecordCount - 1
                If G_objService.SB_MyTrim(orso.Fields("EmployeeNo").Value) <> G_objService.LG_GetParaStr(101) Then

                    lNum = lNum + 1
                End If
                orso.MoveNext()
            Next
        End If
        ' When the user is not in the list, the action is refused unless the user number is one of
        ' the three fixed ones.
        If lNum = orso.RecordCount And G_objService.LG_GetParaStr(101) <> "OPR01" And G_objService.LG_GetParaStr(101) <> "OPR02" And G_objService.LG_GetParaStr(101) <> "Admin" Then

            Response.Write("<script>alert('级别不够，请联系相应的操作人员来进行相应的数据操作！');</script>")
        Else
            Dim quSQl As String = ""
            ' Value 0 looks up a house bill by masterCode. Any other value looks up a master bill
            ' whose carrier code and DR code, each with leading spaces trimmed, joined equal the
            ' input. For example, "784" and "12345678" match "78412345678".
            If ctOHtype.Value = 0 Then
                ltype = 0
                quSQl = "select * from svchbill where masterCode='" + Replace(txtMasterCode.Value, "'", "''") + "'"
                Dim rsO As Recordset = G_objService.DB_ExecSelectSQL(quSQl, False)
                ' The key is read from the first returned row.
                If rsO.EOF Then
                    Response.Write("<script>alert('未找到对应的单据！');</script>")
                    Exit Sub
                End If
                lKey = rsO.Fields("HBillID").Value
            Else
                ltype = 1
                quSQl = "select * from svcorderbill where (ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode))='" + Replace(txtMasterCode.Value, "'", "''") + "'"
                Dim rsO As Recordset = G_objService.DB_ExecSelectSQL(quSQl, False)
                If rsO.EOF Then
                    Response.Write("<script>alert('未找到对应的单据！');</script>")
                    Exit Sub
                End If
                lKey = rsO.Fields("OrderbillID").Value
            End If
            apctionDate = Request("apctionDate")

            ' Every application row whose ApplyDate equals the posted apctionDate gets the current
            ' user as confirmer and the present time as confirm date.
            G_objService.DB_ExecUpdateSQL("Update Svcapplication set confirmPerSonNO='" & G_objService.LG_GetParaStr(101) & "',confirmDate='" & Now() & "' where ApplyDate='" & Replace(apctionDate, "'", "''") & "'", False)
            ' The Type passed is the reverse of ltype: a house bill opens with Type=1 and a master
            ' bill with Type=0.
            If ltype = 0 Then
                Dim sd As String = "?Type=1&MainKey=" & lKey
                Response.Write("<script>window.open('../CargoFMS/FMSJumpSQ.aspx" + sd + "','','left=0,top=0,width='+(screen.availWidth+8)+',height='+(screen.availHeight+8)+',toolbar=2,location=2,directories=2,status=2,menubar=2,scrollbars=2,resizable=2,copyhistory=2');</script>")
            ElseIf ltype = 1 Then
                Dim sd As String = "?Type=0&MainKey=" & lKey
                Response.Write("<script>window.open('../CargoFMS/FMSJumpSQ.aspx" + sd + "','','left=0,top=0,width='+(screen.availWidth+8)+',height='+(screen.availHeight+8)+',toolbar=2,location=2,directories=2,status=2,menubar=2,scrollbars=2,resizable=2,copyhistory=2');</script>")

            End If

        End If
    End Sub
End Class
