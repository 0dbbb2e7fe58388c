Option Strict Off
Option Explicit On

Imports CalvoBex

' SubMakeExecGroupScript stands in neither version of FunMakeFee; it is written here beside
' SubMakeExecItemScript for LoadFromFeeGroup.
Partial Public Class FunMakeFee

    ''' <summary>
    ''' Runs the fee group's own script (MTFeeGroup.FeeGroupScript) once, after the item scripts,
    ''' with oPara(0) = -1, oPara(1) the whole fee list and oPara(2) the parameter table, so it can
    ''' change any item. An empty script does nothing; a failing one is only written to the debug log.
    ''' </summary>
    Private Sub SubMakeExecGroupScript()
        Dim rs As ADODB.Recordset = SubParaSQL(G_objService, "Select FeeGroupScript From MTFeeGroup Where FeeGroupNo=?", strCurrFeeGrpNo)
        If rs.EOF Then Exit Sub
        Dim strScript As String = G_objService.SB_MyTrim(rs.Fields("FeeGroupScript").Value)
        If strScript.Length = 0 Then Exit Sub

        Dim oDTPara As New DataTable
        SubMakePara(oDTPara)
        Dim oPara() As Object = {-1, oFees, oDTPara}
        Dim oParaExtern() As Object = {New Fennoza.SysScript.SysBaseAjax}
        Dim objScript As New Fennoza.SysScript.SysScript(True)
        Try
            objScript.SourceCode = strScript
            objScript.Running(G_objService, oPara, oParaExtern)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ExecScript Error!  FeeGroup FeeGroupScript动态代码", "FeeGrpNo=" & strCurrFeeGrpNo & "   Msg=" & ex.Message)
        End Try
    End Sub
End Class
