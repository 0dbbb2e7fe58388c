' Runs a test spreadsheet import driven by a rule index and three parameters typed on the form,
' checks the loaded data for validity, and shows the data before and after processing side by side
' in two grids. Loading, validating and binding happen in that order within one button click.
Imports System.Web.HttpUtility
Imports Fennoza.SysDataImport
Imports Fennoza.SysSymbol

Public Class frmEDITest

    Private Sub BtnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLoad.Click
        Dim bReturn As Boolean
        Dim oExcelImp As New ExcelImp
        oExcelImp.IsTest = True
        Dim RuleIdx = CInt(g_objservice.SB_MyVal(txtEDIRuleIdx.Text))
        oExcelImp.SetService(g_objservice)

        ' All three parameter slots are filled before MakeLoadFile is called.
        oExcelImp.EDIPara(0) = txtPara1.Text
        oExcelImp.EDIPara(1) = txtPara2.Text
        oExcelImp.EDIPara(2) = txtPara3.Text

        bReturn = oExcelImp.MakeLoadFile(0, RuleIdx, txtFile.Text)
        If (bReturn = False) Then
            MsgBox(oExcelImp.ErrorMessage)
            Exit Sub
        End If
        ' Validation runs only after a successful load, so a failed load shows a single
        ' message box.
        bReturn = oExcelImp.MakeCheckValid
        If bReturn = False Then
            MsgBox(oExcelImp.ErrorMessage)
        End If

        ' Only a failed load exits early, so the grids are still bound after a failed validation,
        ' letting its results be inspected.
        Me.DataGridView1.DataSource = oExcelImp.m_oDataInit
        Me.DataGridView2.DataSource = oExcelImp.m_oDataEnd

    End Sub

    Private Sub frmEDITest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
