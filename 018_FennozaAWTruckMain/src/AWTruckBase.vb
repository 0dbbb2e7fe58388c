' Maps transport records onto database tables by reflection. Each class deriving from TrkBaseObj
' names its table, its own public properties are taken as the table's columns, and the Integer
' property named table + "ID" is the key. The base class builds the Select, Insert, Update and
' Delete statements from those properties and sends every value as a positional ADO parameter.
' ObjStatus decides between insert and update: ClearData and Delete leave an object new, while
' LoadFromDB and a successful SaveToDB mark it loaded. TruckBaseModule adds lookups of parent IDs
' and the creation of a car bill for an order.
Namespace Global.Fennoza.AWTruckBase

    ''' <summary>
    ''' 运输基础物件：物件即表 strTable 的一行，主键 strTable &amp; "ID"（自增）；子类声明的公共属性即表的列（属性名 = 列名）。
    ''' ClearData 后为新建：SaveToDB 插入并取回 ID；LoadFromDB 后 SaveToDB 更新该行。
    ''' </summary>
    Public MustInherit Class TrkBaseObj
        Inherits CalvoBex.SysBaseCargo

        ''' <summary>
        ''' One property list per concrete class, shared by all instances and threads so that
        ''' reflection runs once per type. Every access goes through SyncLock.
        ''' </summary>
        Private Shared ReadOnly m_Cols As New Dictionary(Of Type, System.Reflection.PropertyInfo())
        ''' <summary>
        ''' Fixed by the subclass constructor; it also gives the key column name, as "TrkPallet"
        ''' gives "TrkPalletID".
        ''' </summary>
        Private ReadOnly strTable As String
        ''' <summary>
        ''' SysObjStatusNew makes SaveToDB insert; every other value makes it update.
        ''' </summary>
        Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        ''' <summary>
        ''' Holds the message of the last failure. Successful calls do not clear it.
        ''' </summary>
        Private strErrorMsg As String = ""

        ''' <summary>
        ''' ClearData runs here, before the subclass constructor body, so every new object starts
        ''' with empty values, key -1 and the new status.
        ''' </summary>
        Protected Sub New(ByVal strMyTable As String)
            strTable = strMyTable
            ClearData()
        End Sub

        ''' <summary>
        ''' A Nothing service is not tested here, and calling DB_IsConnect on it throws. An
        ''' unconnected service is refused and leaves G_objService unchanged.
        ''' </summary>
        Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
            If objSvc.DB_IsConnect Then
                G_objService = objSvc
                Return True
            End If
            Return False
        End Function

        Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
            Get
                Return lObjStatus
            End Get
            Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
                lObjStatus = Value
            End Set
        End Property

        Public Property ErrorMessage() As String
            Get
                Return strErrorMsg
            End Get
            Set(ByVal Value As String)
                strErrorMsg = Value
            End Set
        End Property

        '表的列：TrkBaseObj 的直接子类声明的属性
        Private Function Cols() As System.Reflection.PropertyInfo()
            ' Walks up from the runtime type to the class that derives directly from TrkBaseObj. A
            ' further subclass therefore maps to the same columns, and its extra properties are
            ' not treated as columns. The loop ends because TrkBaseObj is MustInherit, so every
            ' instance's type descends from it.
            Dim t As Type = Me.GetType()
            Do While t.BaseType IsNot GetType(TrkBaseObj)
                t = t.BaseType
            Loop
            SyncLock m_Cols
                ' DeclaredOnly keeps out inherited members such as ObjStatus and ErrorMessage, so
                ' only the subclass's own public instance properties become columns.
                If Not m_Cols.ContainsKey(t) Then m_Cols(t) = t.GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.DeclaredOnly)
                Return m_Cols(t)
            End SyncLock
        End Function

        Private Function KeyCol() As System.Reflection.PropertyInfo
            ' Finds the key by name, so every subclass must declare it; TrkCarBill, for example,
            ' declares TrkCarBillID.
            Return Array.Find(Cols(), Function(p) p.Name = strTable & "ID")
        End Function

        ''' <summary>
        ''' Values become parameters in list order, so oValues must follow the order of the ? marks
        ''' in strSQL.
        ''' </summary>
        Private Function SubExec(ByVal strSQL As String, ByVal oValues As List(Of Object)) As ADODB.Recordset
            Dim cmd As New ADODB.Command
            cmd.ActiveConnection = G_objService.DBConnection
            cmd.CommandText = strSQL
            For Each v As Object In oValues
                If TypeOf v Is String Then
                    ' Strings go as Unicode text, and the +1 gives even an empty string a size of
                    ' 1.
                    cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(v) + 1, v))
                ElseIf TypeOf v Is Date Then
                    cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, v))
                ElseIf TypeOf v Is Decimal Then
                    cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDecimal, ADODB.ParameterDirectionEnum.adParamInput, 0, v))
                Else
                    cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, v))
                End If
            Next
            ' Statements that return no rows still come back as a Recordset, which those callers
            ' ignore.
            Return cmd.Execute()
        End Function

        Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
            ' With no argument the current key is used. After ClearData that key is -1, so loading
            ' a new object fails here without a query.
            If lKey < 0 Then lKey = KeyCol.GetValue(Me)
            If lKey < 0 Then Return False
            Try
                ' The key is passed as a parameter; only the table name, which comes from the
                ' subclass constructor, is concatenated.
                Dim rs As ADODB.Recordset = SubExec("Select * From " & strTable & " Where " & strTable & "ID=?", New List(Of Object) From {lKey})
                ' No matching row is reported as not found and leaves the properties unchanged.
                If rs.EOF Then
                    strErrorMsg = "未找到数据!"
                    Return False
                End If
                For Each p As System.Reflection.PropertyInfo In Cols()
                    ' Reads the field named like the property. A property with no matching column
                    ' makes this throw, which ends in the Catch with False and the exception
                    ' message.
                    Dim v As Object = rs.Fields(p.Name).Value
                    If p.PropertyType Is GetType(String) Then
                        p.SetValue(Me, G_objService.SB_MyTrim(v))
                    ElseIf p.PropertyType Is GetType(Date) Then
                        ' A NULL or non-date value becomes 1900-01-01, the same empty date
                        ' ClearData uses.
                        p.SetValue(Me, If(IsDate(v), CDate(v), CDate("1900-01-01")))
                    Else
                        ' Numbers go through SB_MyVal and are then converted to the property's own
                        ' type, Integer or Decimal.
                        p.SetValue(Me, Convert.ChangeType(G_objService.SB_MyVal(v), p.PropertyType))
                    End If
                Next
                ' Marks the object as loaded so that the next SaveToDB updates this row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad
                Return True
            Catch ex As Exception
                strErrorMsg = ex.Message
                Return False
            End Try
        End Function

        Public Function SaveToDB() As Boolean
            Dim strSQL As String = ""
            Dim oValues As New List(Of Object)
            Dim pKey As System.Reflection.PropertyInfo = KeyCol()
            Try
                For Each p As System.Reflection.PropertyInfo In Cols()
                    If p IsNot pKey Then
                        ' For a new object the list holds bare names, "A,B,C". Otherwise each name
                        ' gets "=?", giving "A=?,B=?,C=?". The key is always left out, because the
                        ' database fills it.
                        strSQL = strSQL & If(oValues.Count = 0, "", ",") & p.Name & If(lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew, "", "=?")
                        oValues.Add(p.GetValue(Me))
                    End If
                Next
                If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew Then
                    ' Example for TrkCarLiner, with six non-key columns: "SET NOCOUNT ON;Insert
                    ' Into TrkCarLiner (...) Values (?,?,?,?,?,?);Select SCOPE_IDENTITY()".
                    ' NOCOUNT keeps the insert from returning a row count first, so the recordset
                    ' that comes back holds the new ID.
                    strSQL = "SET NOCOUNT ON;Insert Into " & strTable & " (" & strSQL & ") Values (" & String.Join(",", Enumerable.Repeat("?", oValues.Count)) & ");Select SCOPE_IDENTITY()"
                    ' SCOPE_IDENTITY returns a numeric value, and CInt turns it into the Integer
                    ' key.
                    pKey.SetValue(Me, CInt(SubExec(strSQL, oValues).Fields(0).Value))
                Else
                    ' The key value goes last so that it fills the final ? in the Where clause.
                    oValues.Add(pKey.GetValue(Me))
                    ' Every status other than SysObjStatusNew takes this path, including statuses
                    ' set from outside through ObjStatus.
                    SubExec("Update " & strTable & " Set " & strSQL & " Where " & pKey.Name & "=?", oValues)
                End If
                ' After an insert the object holds its new ID, so marking it loaded makes a second
                ' SaveToDB update that row instead of inserting again.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusFromLoad
                Return True
            Catch ex As Exception
                strErrorMsg = ex.Message
                Return False
            End Try
        End Function

        Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
            ' Same key rule as LoadFromDB: no argument means the current key, and a new object's
            ' -1 is rejected with a message.
            If lKey < 0 Then lKey = KeyCol.GetValue(Me)
            If lKey < 0 Then
                strErrorMsg = "请输入删除编号!"
                Return False
            End If
            Try
                SubExec("Delete From " & strTable & " Where " & strTable & "ID=?", New List(Of Object) From {lKey})
                ' The object is reset to a new, empty record whether or not lKey was its own key,
                ' so saving it afterwards inserts a fresh row.
                ClearData()
                Return True
            Catch ex As Exception
                strErrorMsg = ex.Message
                Return False
            End Try
        End Function

        '新建：字符串为空，数值为 0，日期为 1900-01-01，ID 为 -1
        Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
            ' Empties every column by type: "" for strings, 1900-01-01 for dates and 0 for Integer
            ' and Decimal.
            For Each p As System.Reflection.PropertyInfo In Cols()
                If p.PropertyType Is GetType(String) Then
                    p.SetValue(Me, "")
                ElseIf p.PropertyType Is GetType(Date) Then
                    p.SetValue(Me, CDate("1900-01-01"))
                Else
                    p.SetValue(Me, Convert.ChangeType(0, p.PropertyType))
                End If
            Next
            ' Set after the loop so the key ends at -1 rather than the 0 the loop gave it.
            ' LoadFromDB and Delete treat -1 as no record.
            KeyCol.SetValue(Me, -1)
            ' The new status makes the next SaveToDB insert.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        End Sub

    End Class

    ''' <summary>
    ''' Every public property below is one column of TrkCarBill. Adding a property therefore needs
    ''' the same column in the table, and its type must be String, Date, Decimal or Integer.
    ''' </summary>
    Public Class TrkCarBill
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkCarBill")
        End Sub
        Public Property TrkCarBillID As Integer
        Public Property OrderBillID As Integer
        Public Property CarBillSiteNo As String
        Public Property CarBillType As Integer
        Public Property CarBillStatus As Integer
        Public Property CarBillInnerType As Integer
        Public Property CarAirSeaType As Integer
        Public Property CarBillOpType As Integer
        Public Property CarBillNote As String
        Public Property CarOverFlag As Integer
        Public Property CarOverDate As Date
        Public Property CarOverPersonNo As String
        Public Property CarBillFlowNo As String
        Public Property CarBillCode As String
        Public Property CarBillBarCode As String
        Public Property CarBillLinerNo As String
        Public Property CarBillLinerType As Integer
        Public Property DepartmentNo As String
        Public Property OpNo As String
        Public Property TruckCarrierNo As String
        Public Property TruckContact As String
        Public Property TruckTel As String
        Public Property TruckEmail As String
        Public Property CarCode As String
        Public Property CarTypeNo As Integer
        Public Property CarBodyCode As String
        Public Property CarSealCode As String
        Public Property LocLoadNo As String
        Public Property LocDestNo As String
        Public Property DriverNo As String
        Public Property DriverMobile As String
        Public Property SubDriverNo As String
        Public Property EscortNo As String
        Public Property CarPreOutStkDate As Date
        Public Property GPSLocation As String
        Public Property CarPreDepartDate As Date
        Public Property CarActDepartDate As Date
        Public Property CarPreArrDate As Date
        Public Property CarActArrDate As Date
        Public Property TimeLimitCount As Decimal
        Public Property DistanceStd As Decimal
        Public Property DistanceReal As Decimal
        Public Property MeterStart As Decimal
        Public Property MeterEnd As Decimal
        Public Property OilStd As Decimal
        Public Property OilReal As Decimal
        Public Property CarTotalQty As Decimal
        Public Property CarTotalWT As Decimal
        Public Property CarTotalVol As Decimal
        Public Property CarTotalPkg As Decimal
        Public Property MakingPersonNo As String
        Public Property MakingDate As Date
        Public Property StowageFlag As Integer
        Public Property StowagePersonNo As String
        Public Property StowageDate As Date
        Public Property UseHourCount As Decimal
        Public Property CarRoadType As Integer
        Public Property CostFeeGrpNo As String
        Public Property CarType As Integer
        Public Property DriverName1 As String
        Public Property DriverName2 As String
        Public Property LoadAddress As String
        Public Property DestAddress As String
        Public Property OPDate As Date
        Public Property OPNote As String
        Public Property CarBillBadQty As Decimal
        Public Property CarBillBadVol As Decimal
        Public Property CarBillBadWT As Decimal
        Public Property CarBillSignQty As Decimal
        Public Property CarBillSignVol As Decimal
        Public Property CarBillSignWT As Decimal
        Public Property CarBillSmallQty As Decimal
        Public Property CarBillSmallVol As Decimal
        Public Property CarBillSmallWT As Decimal
        Public Property ReceiptCode As String
        Public Property ReceiptDate As Date
        Public Property ReceiptNote As String
        Public Property ReceiptPersonNo As String
        Public Property ReceiptType As Integer
        Public Property TrkCarFromCity As String
        Public Property TrkCarToCity As String
    End Class

    ''' <summary>
    ''' Rows linked to a car bill through TrkCarBillID, under the same column rules as TrkCarBill.
    ''' </summary>
    Public Class TrkCarLiner
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkCarLiner")
        End Sub
        Public Property TrkCarLinerID As Integer
        Public Property LinerkSiteType As Integer
        Public Property LinerSiteIdx As Integer
        Public Property LinerSiteNo As String
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property TrkCarBillID As Integer
    End Class

    ''' <summary>
    ''' Check rows for one car bill, linked through TrkCarBillID. The flags are plain Integer
    ''' columns.
    ''' </summary>
    Public Class TrkCarVerify
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkCarVerify")
        End Sub
        Public Property TrkCarVerifyID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property TrkCarBillID As Integer
        Public Property VeriAirPathFlag As Integer
        Public Property VeriBreakFlag As Integer
        Public Property VeriCareFlag As Integer
        Public Property VeriCarriageFlag As Integer
        Public Property VeriCircuitFlag As Integer
        Public Property VeriDriverFlag As Integer
        Public Property VeriEngineFlag As Integer
        Public Property VeriEquipFlag As Integer
        Public Property VeriFireFlag As Integer
        Public Property VeriGPSFlag As Integer
        Public Property VeriNote As String
        Public Property VeriPaperFlag As Integer
        Public Property VeriPartsFlag As Integer
        Public Property VeriSafeBeltFlag As Integer
        Public Property VeriSiteNo As String
        Public Property VeriTrunFlag As Integer
        Public Property VeriTyreFlag As Integer
    End Class

    ''' <summary>
    ''' Maps only the key and TrkCargoItemID, so no other column of this table is read or written.
    ''' </summary>
    Public Class TrkCargoBarCode
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkCargoBarCode")
        End Sub
        Public Property TrkCargoBarCodeID As Integer
        Public Property TrkCargoItemID As Integer
    End Class

    ''' <summary>
    ''' Linked to an order through OrderBillID. As in every class here, its Date properties read
    ''' 1900-01-01 when the column holds no date.
    ''' </summary>
    Public Class TrkCargoItem
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkCargoItem")
        End Sub
        Public Property TrkCargoItemID As Integer
        Public Property ActConsignee As String
        Public Property AddressContact As String
        Public Property AddressMobile As String
        Public Property AddressName As String
        Public Property AddressNote As String
        Public Property AddressTel As String
        Public Property AddressType As Integer
        Public Property AreaNo As String
        Public Property CargoItemAmount As Decimal
        Public Property CargoItemBadQty As Decimal
        Public Property CargoItemBadVol As Decimal
        Public Property CargoItemBadWT As Decimal
        Public Property CargoItemCodeNo As String
        Public Property CargoItemGetQty As Decimal
        Public Property CargoItemHei As Decimal
        Public Property CargoItemLen As Decimal
        Public Property CargoItemNote As String
        Public Property CargoItemOverQty As Decimal
        Public Property CargoItemPackage As String
        Public Property CargoItemPerVol As Decimal
        Public Property CargoItemPerWT As Decimal
        Public Property CargoItemPkgQty As Decimal
        Public Property CargoItemPlanQty As Decimal
        Public Property CargoItemPri As Decimal
        Public Property CargoItemQty As Decimal
        Public Property CargoItemRow As Integer
        Public Property CargoItemSignDate As Date
        Public Property CargoItemSignQty As Decimal
        Public Property CargoItemSignVol As Decimal
        Public Property CargoItemSignWT As Decimal
        Public Property CargoItemSmallQty As Decimal
        Public Property CargoItemSmallVol As Decimal
        Public Property CargoItemSmallWT As Decimal
        Public Property CargoItemStyleNo As String
        Public Property CargoItemType As Integer
        Public Property CargoItemVol As Decimal
        Public Property CargoItemWagonArriveType As Integer
        Public Property CargoItemWid As Decimal
        Public Property CargoItemWT As Decimal
        Public Property CityNo As String
        Public Property Consignee As String
        Public Property ConsigneeTel As String
        Public Property DangerousLevel As String
        Public Property DeliverAddress As String
        Public Property ItemActShipperName As String
        Public Property ItemShipper As String
        Public Property ItemShipperTel As String
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property MaterialNumbers As String
        Public Property ObjectNo As String
        Public Property OrderBillID As Integer
        Public Property OtherNote As String
        Public Property PageNumber As Integer
        Public Property ProvinceNo As String
        Public Property RailwayID As Integer
        Public Property RailWayStationDate As Date
        Public Property TrkCargoName As String
        Public Property TrkCargoNo As String
        Public Property UnNo As String
        Public Property ValidFlag As Integer
    End Class

    ''' <summary>
    ''' Linked to an order through OrderBillID; TrkPalletDtl rows point back to it through
    ''' TrkPalletID.
    ''' </summary>
    Public Class TrkPallet
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkPallet")
        End Sub
        Public Property TrkPalletID As Integer
        Public Property CheckDate As Date
        Public Property CheckFlag As Integer
        Public Property CheckPersonNo As String
        Public Property LocationNo As String
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property OrderBillID As Integer
        Public Property OverDate As Date
        Public Property OverFlag As Integer
        Public Property OverPersonNo As String
        Public Property PalletBarCode As String
        Public Property PalletCargoNames As String
        Public Property PalletCargoNos As String
        Public Property PalletCode As String
        Public Property PalletFlowCode As String
        Public Property PalletPcsQty As Decimal
        Public Property PalletVolQty As Decimal
        Public Property PalletWTQty As Decimal
    End Class

    ''' <summary>
    ''' Ties a pallet to a cargo item by their IDs, with the quantities for that pair.
    ''' </summary>
    Public Class TrkPalletDtl
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkPalletDtl")
        End Sub
        Public Property TrkPalletDtlID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property PalletDtlPkgQty As Decimal
        Public Property PalletDtlQty As Decimal
        Public Property TrkCargoItemID As Integer
        Public Property TrkPalletID As Integer
    End Class

    ''' <summary>
    ''' Declares only its key, so LoadFromDB reads nothing beyond the ID.
    ''' </summary>
    Public Class TrkScore
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkScore")
        End Sub
        Public Property TrkScoreID As Integer
    End Class

    ''' <summary>
    ''' Linked to an order through OrderBillID; SubGetStockItemOBLID reaches that link from a
    ''' TrkStockItem row.
    ''' </summary>
    Public Class TrkStock
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkStock")
        End Sub
        Public Property TrkStockID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property OrderBillID As Integer
        Public Property StockCompanyNo As String
        Public Property StockFlowNo As String
        Public Property StockInDate As Date
        Public Property StockInQty As Decimal
        Public Property StockInVol As Decimal
        Public Property StockInWT As Decimal
        Public Property StockOutQty As Decimal
        Public Property StockOutVol As Decimal
        Public Property StockOutWT As Decimal
        Public Property StockSiteIdx As Integer
        Public Property StockSiteNo As String
        Public Property StockSiteType As Integer
    End Class

    ''' <summary>
    ''' Declares only its key, so no other column of this table is mapped.
    ''' </summary>
    Public Class TrkStockBarCode
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkStockBarCode")
        End Sub
        Public Property TrkStockBarCodeID As Integer
    End Class

    ''' <summary>
    ''' Ties a stock entry to a cargo item, a stock item and a transport item by their IDs.
    ''' StockDtlInOutType takes TrkConst_StockType values.
    ''' </summary>
    Public Class TrkStockDetail
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkStockDetail")
        End Sub
        Public Property TrkStockDetailID As Integer
        Public Property FromStockDetailID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property StickDtlSmallQty As Decimal
        Public Property StockCvtFlag As Integer
        Public Property StockDtlBadQty As Decimal
        Public Property StockDtlBadVol As Decimal
        Public Property StockDtlBadWT As Decimal
        Public Property StockDtlInOutType As Integer
        Public Property StockDtlQty As Decimal
        Public Property StockDtlSmallVol As Decimal
        Public Property StockDtlSmallWT As Decimal
        Public Property StockDtlType As Integer
        Public Property StockDtlVol As Decimal
        Public Property StockDtlWT As Decimal
        Public Property TrkCargoItemID As Integer
        Public Property TrkStockID As Integer
        Public Property TrkStockItemID As Integer
        Public Property TrkTransItemID As Integer
    End Class

    ''' <summary>
    ''' TrkStockID links each item to its TrkStock row, which is the join SubGetStockItemOBLID
    ''' follows.
    ''' </summary>
    Public Class TrkStockItem
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkStockItem")
        End Sub
        Public Property TrkStockItemID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property StockItemBadInQty As Decimal
        Public Property StockItemBadInQWT As Decimal
        Public Property StockItemBadInVol As Decimal
        Public Property StockItemInQty As Decimal
        Public Property StockItemInVol As Decimal
        Public Property StockItemInWT As Decimal
        Public Property StockItemOutQty As Decimal
        Public Property StockItemOutVol As Decimal
        Public Property StockItemOutWT As Decimal
        Public Property StockItemSmallQty As Decimal
        Public Property StockItemSmallVol As Decimal
        Public Property StockItemSmallWT As Decimal
        Public Property StockItemStkType As Integer
        Public Property TrkCargoItemID As Integer
        Public Property TrkStockID As Integer
    End Class

    ''' <summary>
    ''' TraceFromType takes OBLTraceFromConstants values; the trace points at both an order and a
    ''' car bill.
    ''' </summary>
    Public Class TrkTrace
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkTrace")
        End Sub
        Public Property TrkTraceID As Integer
        Public Property CurrCBLStatus As Integer
        Public Property CurrOBLStatus As Integer
        Public Property GPSFromType As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property MakingWX As String
        Public Property OrderBillID As Integer
        Public Property ShowDate As Date
        Public Property TraceAddress As String
        Public Property TraceFromType As Integer
        Public Property TraceNote As String
        Public Property TraceVisType As Integer
        Public Property TrcLatitude As Decimal
        Public Property TrcLongitude As Decimal
        Public Property TrkCarBillID As Integer
    End Class

    ''' <summary>
    ''' TrkCarBillID is the link SubGetTransItemCarBillID reads for an item of this bill.
    ''' </summary>
    Public Class TrkTransBill
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkTransBill")
        End Sub
        Public Property TrkTransBillID As Integer
        Public Property CarBillID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property OrderBillID As Integer
        Public Property TansBillBadWT As Decimal
        Public Property TransBillArriQty As Decimal
        Public Property TransBillArriVol As Decimal
        Public Property TransBillArriWT As Decimal
        Public Property TransBillFlowNo As String
        Public Property TransBillQty As Decimal
        Public Property TransBillSmallWT As Decimal
        Public Property TransBillStatus As Integer
        Public Property TransBillType As Integer
        Public Property TransBillVol As Decimal
        Public Property TransBillWT As Decimal
        Public Property TransDepartDate As Date
        Public Property TransSiteNo As String
        Public Property TrkCarBillID As Integer
    End Class

    ''' <summary>
    ''' TrkTransBillID links each item to its transport bill.
    ''' </summary>
    Public Class TrkTransItem
        Inherits TrkBaseObj
        Public Sub New()
            MyBase.New("TrkTransItem")
        End Sub
        Public Property TrkTransItemID As Integer
        Public Property MakingDate As Date
        Public Property MakingPersonNo As String
        Public Property TransArriQty As Decimal
        Public Property TransArriVol As Decimal
        Public Property TransArriWT As Decimal
        Public Property TransItemBadQty As Decimal
        Public Property TransItemBadVol As Decimal
        Public Property TransItemBadWT As Decimal
        Public Property TransItemQty As Decimal
        Public Property TransItemSignQty As Decimal
        Public Property TransItemSignVol As Decimal
        Public Property TransItemSignWT As Decimal
        Public Property TransItemSmallQty As Decimal
        Public Property TransItemSmallVol As Decimal
        Public Property TransItemSmallWT As Decimal
        Public Property TransItemVol As Decimal
        Public Property TransItemWT As Decimal
        Public Property TrkCargoItemID As Integer
        Public Property TrkTransBillID As Integer
    End Class

    '库存明细出入库类型（TrkStockDetail.StockDtlInOutType）
    Public Enum TrkConst_StockType
        ''' <summary>
        ''' 0 is stock in and 1 is stock out; these values are stored in StockDtlInOutType.
        ''' </summary>
        Stock_TypeIn = 0                '入库
        Stock_TypeOut = 1               '出库
    End Enum

    '轨迹来源（TrkTrace.TraceFromType）
    Public Enum OBLTraceFromConstants
        TraceManual = 1                 '用户动作
    End Enum

    ''' <summary>
    ''' 运输公用过程
    ''' </summary>
    Public Module TruckBaseModule

        '库存货物所属订单ID（未找到为 -1）
        Public Function SubGetStockItemOBLID(ByVal G_objService As CalvoBex.SysServer, ByVal lMyTrkStockItemID As Integer) As Integer
            ' Joins the stock item to its stock row to reach the order. CInt keeps the
            ' concatenated ID numeric, and an unknown item gives -1.
            Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select TrkStock.OrderBillID From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And TrkStockItem.TrkStockItemID=" & CInt(lMyTrkStockItemID), False)
            If rs.EOF Then Return -1
            Return G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        End Function

        '运输货物所在运单ID（未找到为 -1）
        Public Function SubGetTransItemCarBillID(ByVal G_objService As CalvoBex.SysServer, ByVal lMyTrkTransItemID As Integer) As Integer
            ' Follows transport item to transport bill to car bill. An unknown item gives -1.
            Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select TrkTransBill.TrkCarBillID From TrkTransItem,TrkTransBill Where TrkTransItem.TrkTransBillID=TrkTransBill.TrkTransBillID And TrkTransItem.TrkTransItemID=" & CInt(lMyTrkTransItemID), False)
            If rs.EOF Then Return -1
            Return G_objService.SB_MyVal(rs.Fields("TrkCarBillID").Value)
        End Function

        '按订单生成新运单，返回 TrkCarBillID（失败为 -1）
        Public Function SubMakeCarBillFromOBL(ByVal G_objService As CalvoBex.SysServer, ByVal lMyOrderBillID As Integer, ByVal lMyCarBillType As Integer) As Integer
            Dim objCarBill As New Fennoza.AWTruckMain.TrkCarBill
            objCarBill.SetService(G_objService)
            objCarBill.OrderBillID = lMyOrderBillID
            objCarBill.CarBillType = lMyCarBillType
            ' Department and user numbers come from parameters 100 and 101, the numbers SysWords
            ' lists; the same user fills both operator and maker.
            objCarBill.DepartmentNo = G_objService.LG_GetParaStr(100)
            objCarBill.OpNo = G_objService.LG_GetParaStr(101)
            objCarBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objCarBill.MakingDate = Now
            objCarBill.OPDate = Now
            ' The bill's ID is returned only when SaveToDB succeeds. Otherwise the result is -1
            ' and no error text is passed on.
            If objCarBill.SaveToDB() Then Return objCarBill.TrkCarBillID
            Return -1
        End Function

    End Module

End Namespace
