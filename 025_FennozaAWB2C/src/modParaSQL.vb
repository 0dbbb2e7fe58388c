Option Strict Off
Option Explicit On

Imports CalvoBex

''' <summary>
''' SQL with ? markers whose values travel as command parameters (bound in order) on the
''' service's own connection; used by B2CExpress.MakeUseStkCode.
''' </summary>
Module modParaSQL
    Friend Function SubParaSQL(ByVal G_objService As SysServer, ByVal strSQL As String, ByVal ParamArray oValues() As Object) As ADODB.Recordset
        Dim cmdTemp As New ADODB.Command
        cmdTemp.ActiveConnection = G_objService.DBConnection
        cmdTemp.CommandText = strSQL
        For Each oValue As Object In oValues
            cmdTemp.Parameters.Append(cmdTemp.CreateParameter("", ADODB.DataTypeEnum.adEmpty, ADODB.ParameterDirectionEnum.adParamInput, 0, oValue))
        Next
        Return cmdTemp.Execute()
    End Function
End Module
