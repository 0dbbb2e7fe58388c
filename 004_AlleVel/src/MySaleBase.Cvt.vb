' Turns one sales lead into a business object: LoadFromDB fills the lead's fields, and the
' customer number is checked for being non-empty and for being absent from MTObject. Only then is
' one row inserted from those fields. Every refusal or runtime error appends text to strErrorMsg
' and returns False, so messages from earlier calls stay in front.
Option Strict Off
Option Explicit On

Imports CalvoBex

Partial Public Class MySaleBase

    ''' <summary>
    ''' 销售客户转为业务对象: the lead lKey becomes one MTObject row, its customer number as ObjectNo.
    ''' A lead with no customer number, or whose number is already an object, is refused.
    ''' </summary>
    Public Function CvtToObject(ByVal lKey As Integer) As Boolean
        Dim oCmd As ADODB.Command

        ' Any runtime error from here on, such as a failed connection, query or insert, jumps to
        ' L1; Return True ends the success path before L1 is reached.
        On Error GoTo L1

        If Not LoadFromDB(lKey) Then
            strErrorMsg = strErrorMsg & "销售客户不存在!"
            Return False
        End If
        If strSaleCustomerNo.Length = 0 Then
            strErrorMsg = strErrorMsg & "客户编号不能为空!"
            Return False
        End If

        oCmd = New ADODB.Command
        oCmd.ActiveConnection = G_objService.DBConnection
        oCmd.CommandText = "Select ObjectNo From MTObject Where ObjectNo=?"
        oCmd.Parameters.Append(oCmd.CreateParameter("ObjectNo", ADODB.DataTypeEnum.adVarWChar, , 200, strSaleCustomerNo))
        ' A non-empty result means a row already has this ObjectNo, so the lead is refused before
        ' any insert.
        If Not oCmd.Execute().EOF Then
            strErrorMsg = strErrorMsg & "业务对象[" & strSaleCustomerNo & "]已存在!"
            Return False
        End If

        oCmd = New ADODB.Command
        oCmd.ActiveConnection = G_objService.DBConnection
        ' ValidFlag and DeleteFlag are written as the literals 1 and 0. The thirteen ? markers
        ' take the appended parameters by position, so their order must follow the column list.
        oCmd.CommandText = "Insert Into MTObject (ObjectNo,ObjectNameC,RemberCode,Address,LinkMan1,Tel1,ObjectNote,SalesNo,DepartmentNo,ObjProvinceNo,City,ValidFlag,DeleteFlag,MakingPersonNo,MakingDate) Values (?,?,?,?,?,?,?,?,?,?,?,1,0,?,?)"
        oCmd.Parameters.Append(oCmd.CreateParameter("ObjectNo", ADODB.DataTypeEnum.adVarWChar, , 200, strSaleCustomerNo))
        oCmd.Parameters.Append(oCmd.CreateParameter("ObjectNameC", ADODB.DataTypeEnum.adVarWChar, , 500, strSaleCustomerName))
        oCmd.Parameters.Append(oCmd.CreateParameter("RemberCode", ADODB.DataTypeEnum.adVarWChar, , 200, strSaleRemberCode))
        oCmd.Parameters.Append(oCmd.CreateParameter("Address", ADODB.DataTypeEnum.adVarWChar, , 500, strSaleAddress))
        oCmd.Parameters.Append(oCmd.CreateParameter("LinkMan1", ADODB.DataTypeEnum.adVarWChar, , 200, strSalePIC))
        oCmd.Parameters.Append(oCmd.CreateParameter("Tel1", ADODB.DataTypeEnum.adVarWChar, , 200, strSaleTEL))
        oCmd.Parameters.Append(oCmd.CreateParameter("ObjectNote", ADODB.DataTypeEnum.adVarWChar, , , strSaleCustomerNote))
        oCmd.Parameters.Append(oCmd.CreateParameter("SalesNo", ADODB.DataTypeEnum.adVarWChar, , 200, strSalesNo))
        oCmd.Parameters.Append(oCmd.CreateParameter("DepartmentNo", ADODB.DataTypeEnum.adVarWChar, , 200, strDepartmentNo))
        oCmd.Parameters.Append(oCmd.CreateParameter("ObjProvinceNo", ADODB.DataTypeEnum.adVarWChar, , 200, strProvinceNo))
        oCmd.Parameters.Append(oCmd.CreateParameter("City", ADODB.DataTypeEnum.adVarWChar, , 200, strCityNo))
        ' The making person is the logged-in user number, session parameter 101
        ' (Parameter.lngUserNo).
        oCmd.Parameters.Append(oCmd.CreateParameter("MakingPersonNo", ADODB.DataTypeEnum.adVarWChar, , 200, G_objService.LG_GetParaStr(Parameter.lngUserNo)))
        oCmd.Parameters.Append(oCmd.CreateParameter("MakingDate", ADODB.DataTypeEnum.adDate, , , Now()))
        oCmd.Execute()
        Return True
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
End Class
