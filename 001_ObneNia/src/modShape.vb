Imports CalvoBex
Module modShape
    ''' <summary>
    ''' Builds the shape XML through a SysFormList bound to the given service, which fills oXML by
    ''' reference; any runtime error is logged under "Error" and the result is False.
    ''' </summary>
    Function G_GetShapeXML(ByVal G_objService As SysServer, ByRef oXML As Xml.XmlDocument, ByVal lShpIdx As Integer, ByVal bDetail As Boolean, ByVal strAttSQL As String) As Boolean
        On Error GoTo L0

        Dim objFrmList As New SysFormList()
        objFrmList.SetService(G_objService)
        If objFrmList.GetXMLShape(bDetail, lShpIdx, strAttSQL, oXML) = True Then
            Return True
        Else
            Return False
        End If
        Exit Function
L0:
        G_objService.Sys_WriteDebug("Error", ErrorToString)
        Return False
    End Function

    ''' <summary>
    ''' lType 0 reads PrvFormIdx from SysMonthGrp by MonthGrpIdx, and any other value reads it from
    ''' SysShpForm by ShapeFormIndex; e.g. lType=1 with lAnalysisIdx=12 queries ShapeFormIndex=12.
    ''' </summary>
    Public Function G_GetAyalysisPrvSQL(ByVal lType As Integer, ByVal G_objService As SysServer, ByVal lAnalysisIdx As Integer) As String
        Dim oRs As ADODB.Recordset
        G_GetAyalysisPrvSQL = ""
        If lType = 0 Then
            oRs = G_objService.DB_ExecSelectSQL("Select PrvFormIdx from SysMonthGrp Where MonthGrpIdx=" & lAnalysisIdx.ToString, False)
        Else
            oRs = G_objService.DB_ExecSelectSQL("Select PrvFormIdx from SysShpForm Where ShapeFormIndex=" & lAnalysisIdx.ToString, False)
        End If
        ' No row, or a PrvFormIdx that SB_MyVal turns into zero or less, yields an empty filter
        ' string.
        If oRs.EOF = False Then
            If G_objService.SB_MyVal(oRs.Fields(0).Value) > 0 Then
                Return G_objService.PV_GetFormAttSQL(oRs.Fields(0).Value)
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
End Module
