' Looks up one master-data record and returns all of its fields as a single XML element. Page_Load
' reads MTType, KeyNo and Para from the query string. MTType, and Para for object records, picks a
' hand-written query; any other type falls back to a table and key field supplied by G_objService.
' When a row is found, MakeXML writes the XML and ends the response; otherwise the body is empty.
' The credit and contact helpers build their own queries and share only G_objService.
Imports CalvoBex.SysConst
Imports CalvoBex.Sys
Imports CalvoBex.SysWrapper
Imports CalvoBex.MTWrapper
Imports ADODB
Imports System
Imports System.Data.SqlClient

Imports System.Web.UI
Imports System.Web

Imports System.Web.UI.WebControls
Partial Public Class GetDataMTDtl
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Set in Init, which runs before Load, so the flag is in place before any load handling.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        m_bCheckLogin = True
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim lMTType As Integer
        Dim strNo As String
        Dim lPara As Integer
        ' Convert.ToInt32 turns a missing parameter into 0. Non-numeric text throws a
        ' FormatException; the same holds for Para.
        lMTType = Convert.ToInt32(Request.QueryString("MTType"))
        ' Single quotes are doubled so the key can sit inside a quoted SQL literal; O'Neil becomes
        ' O''Neil.
        strNo = Replace(Request.QueryString("KeyNo"), "'", "''")

        lPara = Convert.ToInt32(Request.QueryString("Para"))

        '将ADO记录集读入
        Dim rs As Recordset
        Dim strSql As String

        ' strSql stays empty only when MTType is MT_OBJECT and Para is not 0, 1, 2 or 900. In that
        ' case no query runs.
        strSql = ""

        Select Case lMTType
            Case MaintainTypeConstants.MT_MTEMPLOYEE
                '人员基本资料
                strSql = "Select * From MTEmployee where ValidFlag =1 And EmployeeNo='" & strNo & "'"
            Case MaintainTypeConstants.NC_STRouteExe
                '集装箱
                strSql = "Select * From ConMTContainer Where ContainerCode='" & strNo & "'"
            ' Both goods types share this query. The comma join keeps a material only if its
            ' WMSPackageID matches a package, so a material without a package returns no row and
            ' no XML.
            Case MaintainTypeConstants.MT_GOODS, MaintainTypeConstants.WMS_Goods
                strSql = "Select MTMaterial.*"
                strSql = strSql & ",WMSMTPackage.PackageNameC, WMSMTPackage.PackageNameE, WMSMTPackage.PackageStyle, WMSMTPackage.MinCount, WMSMTPackage.PalletCount, WMSMTPackage.WTCount"
                strSql = strSql & ",WMSMTPackage.WidCount,WMSMTPackage.HeiCount,WMSMTPackage.LenCount,WMSMTPackage.PackageColor,WMSMTPackage.PickFlag,WMSMTPackage.UnitPrice"
                strSql = strSql & ",WMSMTPackage.VOLCount,WMSMTPackage.NetWTCount"
                strSql = strSql & " From WMSMTPackage,MTMaterial Where WMSMTPackage.WMSPackageID=MTMaterial.WMSPackageID and MTMaterial.MaterialNo='" & strNo & "'"
            Case MaintainTypeConstants.ZWD_CargoNo
                ' *= is SQL Server's legacy left outer join syntax, so a cargo row is kept even
                ' when a province, city or area code has no match. Only CargoNo.* is selected, so
                ' the lookup tables add no columns.
                strSql = strSql & " Select CargoNo.* From MTProvince As MTaLoadingProvinceNo,MTCity As MTaLoadingCityNo,MTArea As MTaLoadingAreaNo,MTProvince As MTaDeliveryProvinceNo,MTCity As MTaDeliveryCityNo,MTArea As MTaDeliveryAreaNo,MTMaterial As CargoNo "
                strSql = strSql & " Where CargoNo.MTaLoadingProvinceNo *= MTaLoadingProvinceNo.ProvinceNo And CargoNo.MTaLoadingCityNo *= MTaLoadingCityNo.CityNo And CargoNo.MTaLoadingAreaNo *= MTaLoadingAreaNo.AreaNo And "
                strSql = strSql & "   CargoNo.MTaDeliveryProvinceNo *= MTaDeliveryProvinceNo.ProvinceNo And CargoNo.MTaDeliveryCityNo *= MTaDeliveryCityNo.CityNo And CargoNo.MTaDeliveryAreaNo *= MTaDeliveryAreaNo.AreaNo   "
                strSql = strSql & " and  CargoNo.MaterialNo ='" & strNo & "'"
            Case MaintainTypeConstants.ZWD_AreaNo
                strSql = "select   MTArea.* from MTArea  where  MTArea.AreaNo ='" & strNo & "'"
            Case MaintainTypeConstants.MT_Vehicle
                ' The left join matches employees by ClassNo against VehicleNameC and can return
                ' several rows; top 1 keeps one.
                strSql = "select top 1  MTVehicle.*,MTEmployee.EmployeeNameC,MTEmployee.Mobile,MTEmployee.IDCode from MTVehicle left join MTEmployee on MTEmployee.ClassNo=MTVehicle.VehicleNameC where MTVehicle.VehicleNo='" & strNo & "' "
            Case CalvoBex.SysConst.MaintainTypeConstants.MT_OBJECT
                ' Para picks the variant: 0 returns the plain object row, 1 a contact summary, 2
                ' address and country, and 900 billing info keyed by the same KeyNo.
                Select Case lPara
                    Case 0
                        strSql = "Select * from MTObject  Where MTObject.ObjectNo='" & strNo & "'"
                    Case 1
                        '20110126客户信息提示
                        strSql = " select top 1 MTObject.ObjectNo, isnull(MTContact.ContactNo,'') as ContactNo, isnull(MTContact.ContactNameC,'') as ContactNameC,"
                        strSql = strSql & "isnull(MTLiner.LinerNameC,'') LinerNameC,isnull(MTLiner.LinerNo,'') LinerNo"
                        strSql = strSql & ",isnull(MTContact.EMail,'') EMail,isnull(MTContact.FaxCode1,'') FaxCode1,isnull(MTContact.Mobile,'') Mobile"
                        strSql = strSql & ",isnull(kf.InnerEmployeeNo,'') as kfNo,isnull(kf.ContactNameC,'') as kfNameC,isnull(kf.Mobile,'') as kfMoble,isnull(kf.EMail,'') as kfEmail"
                        ' RTRIM(No) + '/' + Name gives "No/Name". Under the default
                        ' null-concatenation setting, a missing department makes the whole
                        ' expression NULL, and isnull then yields ''.
                        strSql = strSql & " ,isnull(xs.InnerEmployeeNo,'') as xsNo,isnull(xs.ContactNameC,'') as xsNameC, isnull(RTRIM(xsDe.DepartmentNo) +'/' + xsDe.DepartmentNameC,'') as xsDepartmentNo"
                        strSql = strSql & ",isnull(cz.InnerEmployeeNo,'') as czNo,isnull(cz.ContactNameC,'') as czNameC, isnull(RTRIM(czDe.DepartmentNo) +'/' + czDe.DepartmentNameC,'') as czDepartmentNo"
                        strSql = strSql & " ,isnull(bg.InnerEmployeeNo,'') as bgNo,isnull(bg.ContactNameC,'') as bgNamc,"
                        strSql = strSql & " dz.ObjAddressID,dz.AddressName,dz.DeliverAddress,MTContact.WorkTel1,MTProject.ProjectNameC,MTProject.ProjectNo"
                        ' Here ISNULL wraps only FeeGroupNo. When no fee group joins,
                        ' FeeGroupNameC is still NULL, so the whole expression is NULL.
                        strSql = strSql & " ,ISNULL(MTFeeGroup.FeeGroupNo,'')+'/'+ MTFeeGroup.FeeGroupNameC as FeeGroupNameC"
                        strSql = strSql & " from MTObject"
                        strSql = strSql & " left join MTContact on MTContact.ObjectNo = MTObject.ObjectNo and MTContact.InnerContactType =1 and MTContact.ValidFlag =1"
                        strSql = strSql & " left join MTContact as kf on  kf.ObjectNo = MTObject.ObjectNo and kf.InnerContactType =0 and kf.RoleType=0 and kf.ValidFlag =1"
                        strSql = strSql & " left join MTContact as xs on xs.ObjectNo = MTObject.ObjectNo and xs.InnerContactType =0 and xs.RoleType=1 and xs.ValidFlag =1"
                        strSql = strSql & " left join MTEmployee as xsEm on xsEm.EmployeeNo = xs.InnerEmployeeNo"
                        strSql = strSql & " left join MTDepartment as xsDe on xsDe.DepartmentNo = xsEm.DepartmentNo "
                        strSql = strSql & " left join MTContact as cz on cz.ObjectNo = MTObject.ObjectNo and cz.InnerContactType =0 and cz.RoleType=2 and cz.ValidFlag =1"
                        strSql = strSql & " left join MTEmployee as czEm on czEm.EmployeeNo = cz.InnerEmployeeNo"
                        strSql = strSql & " left join MTDepartment as czDe on czDe.DepartmentNo = czEm.DepartmentNo "
                        strSql = strSql & " left join MTContact as bg on bg.ObjectNo = MTObject.ObjectNo and bg.InnerContactType =0 and bg.RoleType=3 and bg.ValidFlag =1"
                        strSql = strSql & " left join TsObjAddress as dz on dz.ObjectNo = MTObject.ObjectNo "
                        strSql = strSql & " left join MTProject  on MTProject.ObjectNo = MTObject.ObjectNo "
                        strSql = strSql & " left join MTLiner on MTLiner.LinerNo = MTObject.AgentNo "
                        strSql = strSql & " left Join MTFeeGroup On MTObject.ObjectNo = MTFeeGroup.CustomerNo "
                        strSql = strSql & " where MTObject.ObjectNo='" & strNo & "'"
                    Case 2
                        ' Grouping by ObjectNo with max(case ...) folds all the object's addresses
                        ' into one row and takes the greatest non-empty address and country
                        ' values. The inner join to TsObjAddress returns nothing for an object
                        ' without addresses.
                        strSql = "SELECT  distinct  MTObject.ObjectNo,"
                        strSql = strSql & "DeliverAddress= max(case when DeliverAddress<>''" & vbTab & "then  DeliverAddress else '' end), "
                        strSql = strSql & "gjNo=max(case when CoutryNo<>''" & vbTab & "then  CoutryNo else '' end), "
                        strSql = strSql & "gjNameC=max(case when CountryNameC<>''" & vbTab & "then  CountryNameC else '' end) "
                        strSql = strSql & "from TsObjAddress ,MTObject,MTCountry where TsObjAddress.ObjectNo=MTObject.ObjectNo "
                        strSql = strSql & " and MTObject.CoutryNo*=MTCountry.CountryNo and MTObject.ObjectNo='" & strNo & "' "
                        strSql = strSql & "Group By MTObject.ObjectNo"
                    Case 900
                        strSql = "Select * from SvcBillingInfo  Where BillingInfoNo='" & strNo & "'"
                End Select
            Case MaintainTypeConstants.MT_CITY
                strSql = ""
                ' vbNewLine and vbTab only lay out the SQL text; the server reads them as
                ' whitespace. The inner join drops a valid city whose province is missing.
                strSql = strSql & vbNewLine & "Select "
                strSql = strSql & vbNewLine & vbTab & "MTCity.CityNo,"
                strSql = strSql & vbNewLine & vbTab & "MTCity.RemberCode,"
                strSql = strSql & vbNewLine & vbTab & "MTCity.CityNameC,"
                strSql = strSql & vbNewLine & vbTab & "MTCity.CityNameE,"
                strSql = strSql & vbNewLine & vbTab & "MTProvince.ProvinceNo,"
                strSql = strSql & vbNewLine & vbTab & "MTProvince.ProvinceNameC "
                strSql = strSql & vbNewLine & "From "
                strSql = strSql & vbNewLine & vbTab & "MTCity Inner join MTProvince On MTCity.ProvinceNo=MTProvince.ProvinceNo"
                strSql = strSql & vbNewLine & "Where"
                strSql = strSql & vbNewLine & "    MTCity.ValidFlag=1 And MTCity.CityNo='" & strNo & "'"

            Case MaintainTypeConstants.MT_AREA
                strSql = ""
                ' Same layout as the city query. An area appears only if both its city and that
                ' city's province exist.
                strSql = strSql & vbNewLine & "Select"
                strSql = strSql & vbNewLine & vbTab & "MTArea.AreaNo,MTArea.RemberCode,MTArea.AreaNameC,MTArea.AreaNameE"
                strSql = strSql & vbNewLine & vbTab & ",MTCity.CityNo,MTCity.CityNameC,MTProvince.ProvinceNo,MTProvince.ProvinceNameC"
                strSql = strSql & vbNewLine & "From "
                strSql = strSql & vbNewLine & vbTab & "MTArea Inner join MTCity On MTArea.CityNo=MTCity.CityNo"
                strSql = strSql & vbNewLine & vbTab & "Inner join MTProvince On MTCity.ProvinceNo=MTProvince.ProvinceNo"
                strSql = strSql & vbNewLine & "Where"
                strSql = strSql & vbNewLine & "    MTArea.ValidFlag = 1 And MTArea.AreaNo='" & strNo & "'"

            Case MaintainTypeConstants.MT_CONTACT
                strSql = "Select * From MTContact where ValidFlag =1 And ContactNo ='" & strNo & "'"
            Case MaintainTypeConstants.MT_IMDG
                ' Matches by substring. A key of "12" finds any UnIndex containing 12, and top 1
                ' returns just one of the matches. % and _ in the key also act as wildcards,
                ' because only quotes are escaped.
                strSql = "Select top 1 * From TsIMDG where  UnIndex like '%" & strNo & "%'"
            Case MaintainTypeConstants.ObjAddress
                ' An address can have several contacts; top 1 keeps the first joined row, with the
                ' address, link and contact columns side by side.
                strSql = "select top 1 * "
                strSql = strSql & " from TsObjAddress "
                strSql = strSql & " left join TsObjAddressContact on TsObjAddressContact.TsObjAddressID=TsObjAddress.ObjAddressID  "
                strSql = strSql & " left join MTContact on  TsObjAddressContact.ContactNo=MTContact.ContactNo  "
                strSql = strSql & " where TsObjAddress.ValidFlag =1 And TsObjAddress.ObjAddressID='" & strNo & "'"
            Case CalvoBex.SysConst.MaintainTypeConstants.MT_ObjAddressContact
                strSql = "Select TsObjAddressContactID,ContactName,ContactMail,ContactTel"
                strSql = strSql & "  From TsObjAddressContact Where TsObjAddressContactID='" & strNo & "'"
            Case Else
                ' Any type not listed, including 0 from a missing MTType, is resolved through the
                ' table name and key field that G_objService gives for lMTType.
                strSql = "Select * From " & G_objService.MT_GetMaintainFieldName(lMTType, MT_FieldType.MTFieldTableName) & _
                         " Where " & G_objService.MT_GetMaintainFieldName(lMTType, MT_FieldType.MTFieldKeyID) & "='" & strNo & "'"
        End Select
        ' An empty recordset writes nothing, so the client gets an empty body rather than an empty
        ' XML element.
        If Len(strSql) > 0 Then

            rs = G_objService.DB_ExecSelectSQL(strSql, False)
            If Not rs.EOF Then
                Call MakeXML(rs, lMTType)
            End If

        End If
        ' Reached only when nothing was written. On success MakeXML has already ended the
        ' response, and Response.End stops the request by aborting the thread.
        Response.End()

    End Sub

    ''' <summary>
    ''' Each field becomes a child element named after its column, so every column name must be a
    ''' valid XML name or CreateElement throws. Extra lookup elements follow for two types.
    ''' </summary>
    Private Sub MakeXML(ByRef rs As Recordset, ByVal lMTType As Integer)
        '把选中的记录的所有域生成XML
        Dim xd As New System.Xml.XmlDocument
        Dim i As Integer
        Dim xe As System.Xml.XmlElement
        Dim xc As System.Xml.XmlElement
        Dim strFieldNo As String = ""
        xe = xd.CreateElement("XMLDataDtl")
        For i = 0 To rs.Fields.Count - 1
            xc = xd.CreateElement(rs.Fields(i).Name)
            xc.InnerText = G_objService.SB_MyTrim(rs.Fields(i).Value)
            xe.AppendChild(xc)
        Next

        ' Needs a SectionNo field in the recordset, or the Fields lookup fails. With SectionNo
        ' "S1" the element reads "S1/" followed by the section's content; an empty code gives an
        ' empty element.
        If lMTType = MaintainTypeConstants.MT_EMPLOYEE Then
            xc = xd.CreateElement("SectionName")
            strFieldNo = G_objService.SB_MyTrim(rs.Fields("SectionNo").Value)
            ' The section lookup runs here for the debug log and again below, so it is called
            ' twice for each employee record.
            G_objService.Sys_WriteDebug("YYY", G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_SECTION, strFieldNo))
            If strFieldNo.Length > 0 Then
                xc.InnerText = strFieldNo & "/" & G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_SECTION, strFieldNo)
            Else
                xc.InnerText = ""
            End If
            xe.AppendChild(xc)
        End If
        ' Adds ProvinceName, CityName and AreaName, each as "code/name" from MT_GetFieldContent.
        ' For example, ProvinceNo "32" gives "32/" plus that province's content. Empty codes give
        ' empty elements, and the three fields must exist in the joined row.
        If lMTType = MaintainTypeConstants.ObjAddress Then
            '出发省市区名称
            xc = xd.CreateElement("ProvinceName")
            strFieldNo = G_objService.SB_MyTrim(rs.Fields("ProvinceNo").Value)
            If strFieldNo.Length > 0 Then
                xc.InnerText = strFieldNo & "/" & G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_PROVINCE, strFieldNo)
            Else
                xc.InnerText = ""
            End If
            xe.AppendChild(xc)

            xc = xd.CreateElement("CityName")
            strFieldNo = G_objService.SB_MyTrim(rs.Fields("CityNo").Value)
            If strFieldNo.Length > 0 Then
                xc.InnerText = strFieldNo & "/" & G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_CITY, strFieldNo)
            Else
                xc.InnerText = ""
            End If
            xe.AppendChild(xc)

            xc = xd.CreateElement("AreaName")
            strFieldNo = G_objService.SB_MyTrim(rs.Fields("AreaNo").Value)
            If strFieldNo.Length > 0 Then
                xc.InnerText = strFieldNo & "/" & G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_AREA, strFieldNo)
            Else
                xc.InnerText = ""
            End If
            xe.AppendChild(xc)
        End If

        xd.AppendChild(xe)

        ' Headers are set only on this path. Expires 0 keeps the client from caching, and Buffer
        ' False sends the output as it is written.
        Response.Charset = "gb2312"
        Response.ContentType = "text/xml"
        Response.Expires = 0
        Response.Buffer = False
        Response.Write(xd.OuterXml)
        Response.End()
    End Sub

    ''' <summary>
    ''' Returns "" when lDebit is below 1, which also keeps the percentage from dividing by zero, or
    ''' when usage is within the limit. Otherwise it builds HTML lines for the limit, usage, excess
    ''' and percentage. With lDebit 1000 and lUsed 1250, the excess is 250 and 250/1000 = 0.25,
    ''' rounded to 4 places and times 100, gives "25%".
    ''' </summary>
    Private Function GetCustomerDebit(ByVal strObjNo As String, ByVal lDebit As Integer) As String
        Dim lUsed As Integer
        Dim strTemp As String

        If lDebit < 1 Then
            GetCustomerDebit = ""
            Exit Function
        End If

        lUsed = GetCreditUse(strObjNo)

        If lUsed > lDebit Then
            strTemp = G_objService.DB_GetFieldCaption(50240000) & lDebit.ToString & "<BR>"
            strTemp = strTemp & G_objService.DB_GetFieldCaption(50240001) & lUsed.ToString & "<BR>"
            strTemp = strTemp & G_objService.DB_GetFieldCaption(50240002) & (lUsed - lDebit).ToString & "<BR>"
            strTemp = strTemp & G_objService.DB_GetFieldCaption(50240003) & Math.Round(((lUsed - lDebit) / lDebit), 4) * 100 & "%"
            GetCustomerDebit = strTemp
        Else
            GetCustomerDebit = ""
        End If
    End Function

    ''' <summary>
    ''' Sums FeeAmount for the customer's fee rows with AccountType 0 and CreditDebitType 1 on
    ''' accounts whose OverFlag is 0. CInt rounds to the nearest integer and throws above the Int32
    ''' range. Any exception, including that one, returns 0.
    ''' </summary>
    Private Function GetCreditUse(ByVal strCustomerNo As String) As Integer
        Dim rsTemp As ADODB.Recordset
        Dim strSql As String
        Try
            strSql = "Select Sum(FeeAmount) From SvcOrderFee,SvcAccount " & _
                    "Where SvcOrderFee.AccountID=SvcAccount.AccountID And SvcOrderFee.AccountType=0 " & _
                    "And SvcOrderFee.CreditDebitType=1 And SvcAccount.OverFlag=0 " & _
                    "And (SvcOrderFee.FeeObjectNo='" & Replace(strCustomerNo, "'", "''") & "')"
            rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
            If Not rsTemp.EOF Then
                GetCreditUse = CInt(G_objService.SB_MyVal(rsTemp.Fields(0).Value))
            Else
                GetCreditUse = 0
            End If
        Catch ex As Exception
            GetCreditUse = 0
        End Try

    End Function

    ''' <summary>
    ''' If exactly one valid contact exists, it returns that contact. Otherwise it returns the first
    ''' one in recordset order with DeleteFlag 1, formatted as "ContactNo/ContactNameC", or "" if
    ''' none qualifies.
    ''' </summary>
    Private Function GetDefaultContact(ByVal strObjectNo As String) As String
        Dim strSql As String
        Dim rsTemp As ADODB.Recordset
        Dim strResult As String

        strResult = ""

        rsTemp = New ADODB.RecordsetClass

        strSql = "Select ContactNo,ContactNameC,ContactNameE,DeleteFlag " & " from MTContact where ValidFlag=1 And ObjectNo='" & Replace(strObjectNo, "'", "''") & "'"
        ' A static cursor is requested so RecordCount holds the real row count; the count test
        ' below depends on it.
        G_objService.DB_GetRecordSet(rsTemp, strSql, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        If rsTemp.RecordCount = 1 Then
            strResult = G_objService.SB_MyTrim(rsTemp.Fields("ContactNo").Value) & "/" & G_objService.SB_MyTrim(rsTemp.Fields("ContactNameC").Value)
        Else
            While Not rsTemp.EOF
                If G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value) = 1 Then
                    strResult = G_objService.SB_MyTrim(rsTemp.Fields("ContactNo").Value) & "/" & G_objService.SB_MyTrim(rsTemp.Fields("ContactNameC").Value)
                    Exit While
                End If
                rsTemp.MoveNext()
            End While
        End If
        GetDefaultContact = strResult
    End Function

End Class
