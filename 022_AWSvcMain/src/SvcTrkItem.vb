''' <summary>
''' Maps one row of the SvcTrkItem table onto an in-memory object, with one private field per column
''' exposed through properties, and tracks through lObjStatus whether the object is new, loaded from
''' the database or edited since loading. The constructor runs ClearData through SetDefaultNew, so
''' every object starts with ID -1 and status NewObj. A connected service must be attached, for
''' example through SetService, because every database method works through G_objService. LoadFromDB
''' fills the fields through LoadDataFromDB and marks the object Loaded. Property setters call
''' ChangeObjStatus to turn Loaded into Changed, and SaveToDB then sends the statement from
''' GetInsertSQL or GetUpdateSQL according to that status. Failures come back as a False return plus
''' text appended to ErrorMessage rather than as exceptions.
''' </summary>
Public Class SvcTrkItem
        Inherits CalvoBex.SysBaseCargo
#Region "声明事件和变量"

        ''' <summary>
        ''' Drives SaveToDB's choice between insert, update and doing nothing. ClearData sets it to
        ''' NewObj, a successful load or save sets it to Loaded, and ChangeObjStatus moves Loaded to
        ''' Changed.
        ''' </summary>
        Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '对象的状态，
        ''' <summary>
        ''' Error handlers append to this text rather than replacing it, so messages from earlier
        ''' failures stay here until the caller resets them through ErrorMessage.
        ''' </summary>
        Private strErrorMsg As String 'class的实例表示的物件的错误信息。

        '根据strPrototype=SvcTrkItem.vbFields
        Private lTrkItemID As Int32 '编号
        ''' <summary>
        ''' ID-style fields such as this one are reset to -1 by ClearData, while quantity and flag
        ''' fields are reset to 0.
        ''' </summary>
        Private lTruckBillID As Int32 '外键
        Private lInPreItemID As Int32 '外键
        Private lTrkItemQty As Int32 '数量
        Private lOrderBillID As Int32 '外键
        Private strTrkItemNote As String '备注
        ''' <summary>
        ''' The two Decimal totals are written into SQL through CStr, unquoted, in both GetUpdateSQL
        ''' and GetInsertSQL.
        ''' </summary>
        Private cTrkItemTolWt As Decimal '总重量
        Private cTrkItemTolVol As Decimal '总体积
        Private strMakingPersonNo As String '外键
        ''' <summary>
        ''' Written into SQL as a quoted literal in the yyyy-MM-dd HH:mm:ss pattern, and read back
        ''' through the service's DB_MyDate helper.
        ''' </summary>
        Private dtMakingDate As DateTime '制单日期
        Private lItemPlanQty As Int32 '计划件数
        Private lItemPkgPlanQty As Int32 '计划包数
        Private lTrkItemPkgQty As Int32 '包数
        ''' <summary>
        ''' The field, the property and the table column all use this same spelling, and the SQL
        ''' builders name the column literally, so a rename has to touch all of them together.
        ''' </summary>
        Private lTrItemkDiffFlag As Int32 '多单标志
        Private lTrkItemFlag As Int32 '锁定标记
        ''' <summary>
        ''' Every String field is written inside single quotes after passing through
        ''' SB_FormatSQLString, and is read back through SB_MyTrim.
        ''' </summary>
        Private strTrkItemCargoNo As String '货号
        Private strTrkItemPackageNo As String '外键
        Private lTrkItemPlanQty As Int32 '件数
        Private strTrkLoadingProvinceNo As String '外键
        Private strTrkLoadingCityNo As String '外键
        Private strTrkLoadingAreaNo As String '外键
        Private strTrkLoadingDestination As String '装货地点
        Private strTrkDeliveryProvinceNo As String '外键
        Private strTrkDeliveryCityNo As String '外键
        Private strTrkDeliveryAreaNo As String '外键
        Private strTrkDeliveryDestination As String '送货地点
        Private strTrkItemCargoName As String '商品名称
        Private lConDetailID As Int32 '外键
        Private lTrkCargoItemID As Int32 '外键


#End Region

        ''' <summary>
        ''' Status is NewObj after construction, so a first SaveToDB inserts rather than updates.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            '对象新创建时设置默认值。
            SetDefaultNew()
        End Sub

        '设置连接的数据库
        Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
            ' Stores the service only when it reports a live connection. On False, any previously
            ' attached service stays in place unchanged.
            If objSvc.DB_IsConnect Then
                G_objService = objSvc
                Return True
            Else
                Return False
            End If
        End Function

        '对象的当前状态
        Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
            Get
                ' The setter below assigns the status directly, without ChangeObjStatus, so
                ' callers can force a state: setting Changed makes SaveToDB issue an update, and
                ' setting Loaded makes it write nothing.
                Return lObjStatus
            End Get
            Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
                ' Assigning the same status again has no effect.
                If lObjStatus <> Value Then
                    lObjStatus = Value
                End If
            End Set
        End Property


        '实例表示的物件的错误信息。
        Public Property ErrorMessage() As String
            Get
                ' The text returned here can hold several concatenated messages, because the
                ' handlers in LoadFromDB, SaveToDB, Delete and LoadDataFromDB all append to it.
                Return strErrorMsg
            End Get
            Set(ByVal Value As String)
                ' Setting this replaces the whole accumulated text. Assigning an empty string is
                ' the way to clear it between operations.
                strErrorMsg = Value
            End Set
        End Property

#Region "属性的设置与读取"

        '根据strPrototype=SvcTrkItem.vbProperty
        '编号
        Public Property TrkItemID() As Int32
            Get
                ' Unlike every other property, this setter assigns the key without calling
                ' ChangeObjStatus. Changing only the ID of a loaded object leaves it Loaded, so
                ' SaveToDB writes nothing, but the new ID becomes the Where target of the next
                ' update or keyless delete.
                Return lTrkItemID
            End Get
            Set(ByVal Value As Int32)
                '只有PrimaryKey和ForeignKey接收
                lTrkItemID = Value
            End Set
        End Property


        '外键
        Public Property TruckBillID() As Int32
            Get
                ' The remaining setters all follow one pattern: compare, assign, then call
                ' ChangeObjStatus, so the status only moves when a value actually differs.
                Return lTruckBillID
            End Get
            Set(ByVal Value As Int32)

                ' Example: after loading a row with TruckBillID 5, setting 5 leaves the status
                ' Loaded, while setting 6 stores 6 and turns the status into Changed.
                If lTruckBillID <> Value Then
                    lTruckBillID = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property InPreItemID() As Int32
            Get
                Return lInPreItemID
            End Get
            Set(ByVal Value As Int32)

                ' Any Int32 is accepted here. No check is made that the referenced row exists;
                ' that is left to the database when the statement runs.
                If lInPreItemID <> Value Then
                    lInPreItemID = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '数量
        Public Property TrkItemQty() As Int32
            Get
                Return lTrkItemQty
            End Get
            Set(ByVal Value As Int32)

                ' Negative or zero quantities are accepted as they are and written unchanged into
                ' the next insert or update.
                If lTrkItemQty <> Value Then
                    lTrkItemQty = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property OrderBillID() As Int32
            Get
                Return lOrderBillID
            End Get
            Set(ByVal Value As Int32)

                ' On a NewObj object, this call leaves the status NewObj, so edits made before the
                ' first save still lead to an insert.
                If lOrderBillID <> Value Then
                    lOrderBillID = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '备注
        Public Property TrkItemNote() As String
            Get
                Return strTrkItemNote
            End Get
            Set(ByVal Value As String)

                ' VB string comparison treats Nothing and an empty string as equal, so replacing
                ' an empty note with Nothing does not mark the object Changed.
                If strTrkItemNote <> Value Then
                    strTrkItemNote = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '总重量
        Public Property TrkItemTolWt() As Decimal
            Get
                Return cTrkItemTolWt
            End Get
            Set(ByVal Value As Decimal)

                ' Decimal equality compares by value, so changing 1.0 to 1.00 counts as no change
                ' and does not alter the status.
                If cTrkItemTolWt <> Value Then
                    cTrkItemTolWt = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '总体积
        Public Property TrkItemTolVol() As Decimal
            Get
                Return cTrkItemTolVol
            End Get
            Set(ByVal Value As Decimal)

                ' Same compare-then-flag rule as the weight total. The stored volume is written
                ' into SQL through CStr.
                If cTrkItemTolVol <> Value Then
                    cTrkItemTolVol = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property MakingPersonNo() As String
            Get
                Return strMakingPersonNo
            End Get
            Set(ByVal Value As String)

                ' The stored text is escaped by SB_FormatSQLString only when the SQL is built,
                ' never here in the setter.
                If strMakingPersonNo <> Value Then
                    strMakingPersonNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '制单日期
        Public Property MakingDate() As DateTime
            Get
                Return dtMakingDate
            End Get
            Set(ByVal Value As DateTime)

                ' The DateTime comparison is exact, so two values that differ only in milliseconds
                ' still count as a change, even though the SQL format keeps whole seconds only.
                If dtMakingDate <> Value Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '计划件数
        Public Property ItemPlanQty() As Int32
            Get
                Return lItemPlanQty
            End Get
            Set(ByVal Value As Int32)

                ' ItemPlanQty, ItemPkgPlanQty, TrkItemPkgQty and TrkItemPlanQty are independent
                ' fields, each written to its own column, with no rule here tying one to another.
                If lItemPlanQty <> Value Then
                    lItemPlanQty = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '计划包数
        Public Property ItemPkgPlanQty() As Int32
            Get
                Return lItemPkgPlanQty
            End Get
            Set(ByVal Value As Int32)

                ' ClearData resets this to zero, like the other quantity fields.
                If lItemPkgPlanQty <> Value Then
                    lItemPkgPlanQty = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '包数
        Public Property TrkItemPkgQty() As Int32
            Get
                Return lTrkItemPkgQty
            End Get
            Set(ByVal Value As Int32)

                ' Stored and written as an integer count. No relation to the planned package count
                ' is enforced.
                If lTrkItemPkgQty <> Value Then
                    lTrkItemPkgQty = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '多单标志
        Public Property TrItemkDiffFlag() As Int32
            Get
                Return lTrItemkDiffFlag
            End Get
            Set(ByVal Value As Int32)

                ' Any integer is stored. The setter places no restriction on which flag values are
                ' allowed.
                If lTrItemkDiffFlag <> Value Then
                    lTrItemkDiffFlag = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '锁定标记
        Public Property TrkItemFlag() As Int32
            Get
                Return lTrkItemFlag
            End Get
            Set(ByVal Value As Int32)

                ' The lock flag is only stored and saved here. Nothing in this class reads it to
                ' block edits or saves.
                If lTrkItemFlag <> Value Then
                    lTrkItemFlag = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '货号
        Public Property TrkItemCargoNo() As String
            Get
                Return strTrkItemCargoNo
            End Get
            Set(ByVal Value As String)

                ' As with every String property, the value is kept as given, and trimming happens
                ' only when loading through SB_MyTrim.
                If strTrkItemCargoNo <> Value Then
                    strTrkItemCargoNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkItemPackageNo() As String
            Get
                Return strTrkItemPackageNo
            End Get
            Set(ByVal Value As String)

                ' A string key, so ClearData resets it to an empty string rather than to -1.
                If strTrkItemPackageNo <> Value Then
                    strTrkItemPackageNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '件数
        Public Property TrkItemPlanQty() As Int32
            Get
                Return lTrkItemPlanQty
            End Get
            Set(ByVal Value As Int32)

                ' This is a separate column from ItemPlanQty. Both are written on every save,
                ' whichever of them changed.
                If lTrkItemPlanQty <> Value Then
                    lTrkItemPlanQty = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkLoadingProvinceNo() As String
            Get
                Return strTrkLoadingProvinceNo
            End Get
            Set(ByVal Value As String)

                ' Province, city and area codes are stored independently. Nothing here checks that
                ' a city belongs to the chosen province.
                If strTrkLoadingProvinceNo <> Value Then
                    strTrkLoadingProvinceNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkLoadingCityNo() As String
            Get
                Return strTrkLoadingCityNo
            End Get
            Set(ByVal Value As String)

                ' Follows the same compare-then-flag rule as the province code above.
                If strTrkLoadingCityNo <> Value Then
                    strTrkLoadingCityNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkLoadingAreaNo() As String
            Get
                Return strTrkLoadingAreaNo
            End Get
            Set(ByVal Value As String)

                ' Same pattern as the other loading region codes.
                If strTrkLoadingAreaNo <> Value Then
                    strTrkLoadingAreaNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '装货地点
        Public Property TrkLoadingDestination() As String
            Get
                Return strTrkLoadingDestination
            End Get
            Set(ByVal Value As String)

                ' Free-text address. Quotes inside it are handled by SB_FormatSQLString when the
                ' SQL is built.
                If strTrkLoadingDestination <> Value Then
                    strTrkLoadingDestination = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkDeliveryProvinceNo() As String
            Get
                Return strTrkDeliveryProvinceNo
            End Get
            Set(ByVal Value As String)

                ' The delivery codes mirror the loading codes and likewise are not checked against
                ' each other.
                If strTrkDeliveryProvinceNo <> Value Then
                    strTrkDeliveryProvinceNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkDeliveryCityNo() As String
            Get
                Return strTrkDeliveryCityNo
            End Get
            Set(ByVal Value As String)

                ' Same compare-then-flag rule as the delivery province code.
                If strTrkDeliveryCityNo <> Value Then
                    strTrkDeliveryCityNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkDeliveryAreaNo() As String
            Get
                Return strTrkDeliveryAreaNo
            End Get
            Set(ByVal Value As String)

                ' Same pattern as the other delivery region codes.
                If strTrkDeliveryAreaNo <> Value Then
                    strTrkDeliveryAreaNo = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '送货地点
        Public Property TrkDeliveryDestination() As String
            Get
                Return strTrkDeliveryDestination
            End Get
            Set(ByVal Value As String)

                ' Free-text address, escaped only at SQL-building time.
                If strTrkDeliveryDestination <> Value Then
                    strTrkDeliveryDestination = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '商品名称
        Public Property TrkItemCargoName() As String
            Get
                Return strTrkItemCargoName
            End Get
            Set(ByVal Value As String)

                ' Follows the same compare-then-flag rule as the other String properties.
                If strTrkItemCargoName <> Value Then
                    strTrkItemCargoName = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property ConDetailID() As Int32
            Get
                Return lConDetailID
            End Get
            Set(ByVal Value As Int32)

                ' ClearData resets this to -1, like the other integer key fields.
                If lConDetailID <> Value Then
                    lConDetailID = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


        '外键
        Public Property TrkCargoItemID() As Int32
            Get
                Return lTrkCargoItemID
            End Get
            Set(ByVal Value As Int32)

                ' This is the last column in both the update and insert column lists, so it
                ' carries no trailing comma in the SQL builders.
                If lTrkCargoItemID <> Value Then
                    lTrkCargoItemID = Value
                    ChangeObjStatus()
                End If
            End Set
        End Property


#End Region

#Region "数据库的操作函数"

        ''' <summary>
        ''' A negative key, including the default -1, means "reload the row named by the current
        ''' TrkItemID".
        ''' </summary>
        Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

            On Error GoTo ErrorHandler
            ' After ClearData the current ID is -1, so calling this with no key on a fresh object
            ' falls through to the next check and returns False.
            If lKey < 0 Then lKey = lTrkItemID

            ' This early exit sets no error text and leaves the current field values untouched,
            ' unlike the failures further down, which clear them.
            If lKey < 0 Then Return False
            LoadFromDB = False

            ' If no service was ever attached, reading G_objService raises an error, which On
            ' Error sends to the handler, and that clears the data.
            If G_objService.DB_IsConnect Then
                ' LoadDataFromDB returns False with fields untouched when no row matches the key,
                ' and this branch then clears them through the handler.
                If LoadDataFromDB(lKey) Then
                    lTrkItemID = lKey
                    LoadFromDB = True
                Else
                    GoTo ErrorHandler
                End If
            Else
                '没有连接数据库
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If
            ' The status becomes Loaded only after the row was read, so later setters can mark it
            ' Changed.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Loaded


            Exit Function

' ClearData here resets every field, the ID to -1 and the status to NewObj, so a failed load
' always leaves an empty new object rather than a mix of old and new values.
ErrorHandler:
            '清除原数据，放置垃圾数据
            Call ClearData()
            strErrorMsg = strErrorMsg & ErrorToString()

            Return False
        End Function

        ''' <summary>
        ''' Turns this object into an unsaved copy of a stored row. It keeps the field values but
        ''' sets the ID to -1 and the status to NewObj, so the next SaveToDB inserts a new row with
        ''' a new key.
        ''' </summary>
        Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

            If lKey < 0 Then lKey = lTrkItemID

            If lKey < 0 Then
                Return False
            ElseIf lKey = lTrkItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Loaded Then
                lTrkItemID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
                Return True
            End If

            ' When LoadFromDB fails, its handler has already cleared the fields, so a failed copy
            ' leaves an empty NewObj object and returns False.
            If LoadFromDB(lKey) Then
                lTrkItemID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
                Return True
            Else
                Return False
            End If


        End Function

        ''' <summary>
        ''' Dispatches on lObjStatus: NewObj inserts, Changed updates, and Loaded returns True
        ''' without touching the database.
        ''' </summary>
        Public Function SaveToDB() As Boolean

            On Error GoTo ErrorHandler

            Dim strSql As String

            If G_objService.DB_IsConnect Then
                Select Case lObjStatus
                    Case CalvoBex.SysConst.SysObjStatusConstants.NewObj
                        strSql = GetInsertSQL()
                        '执行添加语句
                        lTrkItemID = G_objService.DB_GetInsertID(strSql, False)
                        ' On failure the status stays NewObj, so calling SaveToDB again tries
                        ' another insert.
                        If lTrkItemID > 0 Then
                            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Loaded
                            SaveToDB = True
                        Else
                            strErrorMsg = "新增数据错误!"
                            GoTo ErrorHandler
                        End If
                    Case CalvoBex.SysConst.SysObjStatusConstants.Changed
                        ' The update rewrites every column except the key, for the row whose
                        ' TrkItemID equals the current field.
                        strSql = GetUpdateSQL()
                        If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Loaded
                            SaveToDB = True
                        Else
                            strErrorMsg = "更新数据错误!"
                            GoTo ErrorHandler
                        End If
                    ' An unchanged loaded object needs no statement, so this case counts as
                    ' success.
                    Case CalvoBex.SysConst.SysObjStatusConstants.Loaded
                        SaveToDB = True
                    ' Any other status, such as Copied, is rejected with an error message.
                    Case Else
                        strErrorMsg = "当前对象状态错误!"
                        GoTo ErrorHandler
                End Select
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If

            Exit Function

' Unlike LoadFromDB, this handler keeps the in-memory values, so the caller can correct the
' problem and retry the save.
ErrorHandler:
            strErrorMsg = strErrorMsg & ErrorToString()
            Return False

        End Function

        ''' <summary>
        ''' A negative key, including the default -1, targets the row named by the current
        ''' TrkItemID.
        ''' </summary>
        Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean

            On Error GoTo ErrorHandler

            Dim strSql As String

            If lKey < 0 Then lKey = lTrkItemID

            ' This message replaces, rather than appends to, any earlier error text, and the
            ' database is not contacted.
            If lKey < 0 Then
                Delete = False
                strErrorMsg = "请输入编号!"
                Exit Function
            End If
            Delete = False

            If G_objService.DB_IsConnect Then
                ' The key is concatenated directly as a number, and the delete may target a row
                ' other than the one this object holds.
                strSql = "Delete From SvcTrkItem Where TrkItemID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    ' On success the object is treated as not stored. The ClearData call below
                    ' then wipes its fields, even when the deleted key was another row's.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHandler
                End If
                Delete = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrorHandler
            End If
            ' Reached only after a successful delete, so a failed delete leaves the fields as they
            ' were.
            Call ClearData()
            Exit Function

ErrorHandler:
            strErrorMsg = strErrorMsg & ErrorToString()
            Return False

        End Function


        ''' <summary>
        ''' Reads one row by key into the fields. It returns False without changing any field when
        ''' no row matches, and is used only by LoadFromDB, which sets the status.
        ''' </summary>
        Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean

            On Error GoTo ErrorHandler

            Dim objRes As ADODB.Recordset

            ' The select has no ordering, so only the first row returned is read, and the key
            ' column is expected to be unique.
            objRes = G_objService.DB_ExecSelectSQL("Select * From SvcTrkItem Where TrkItemID = " & CStr(lKey), False)
            ' Closing before the early exit releases the recordset even for a missing row.
            If objRes.EOF Then objRes.Close() : LoadDataFromDB = False : Exit Function
            ' True is set before the copying starts. Any error while reading a column jumps to the
            ' handler, which overwrites the result with False.
            LoadDataFromDB = True

            '根据strPrototype=SvcTrkItem.vbLoadDB

            lTrkItemID = G_objService.SB_MyVal(objRes.Fields("TrkItemID").Value)
            ' Each column is read by name, so a renamed or missing column raises an error, and the
            ' fields read before it keep their new values.
            lTruckBillID = G_objService.SB_MyVal(objRes.Fields("TruckBillID").Value)
            lInPreItemID = G_objService.SB_MyVal(objRes.Fields("InPreItemID").Value)
            lTrkItemQty = G_objService.SB_MyVal(objRes.Fields("TrkItemQty").Value)
            lOrderBillID = G_objService.SB_MyVal(objRes.Fields("OrderBillID").Value)
            ' String columns go through SB_MyTrim, number columns through SB_MyVal, and the date
            ' column through DB_MyDate.
            strTrkItemNote = G_objService.SB_MyTrim(objRes.Fields("TrkItemNote").Value)
            cTrkItemTolWt = G_objService.SB_MyVal(objRes.Fields("TrkItemTolWt").Value)
            cTrkItemTolVol = G_objService.SB_MyVal(objRes.Fields("TrkItemTolVol").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(objRes.Fields("MakingPersonNo").Value)
            dtMakingDate = G_objService.DB_MyDate(objRes.Fields("MakingDate").Value)
            lItemPlanQty = G_objService.SB_MyVal(objRes.Fields("ItemPlanQty").Value)
            lItemPkgPlanQty = G_objService.SB_MyVal(objRes.Fields("ItemPkgPlanQty").Value)
            lTrkItemPkgQty = G_objService.SB_MyVal(objRes.Fields("TrkItemPkgQty").Value)
            lTrItemkDiffFlag = G_objService.SB_MyVal(objRes.Fields("TrItemkDiffFlag").Value)
            lTrkItemFlag = G_objService.SB_MyVal(objRes.Fields("TrkItemFlag").Value)
            strTrkItemCargoNo = G_objService.SB_MyTrim(objRes.Fields("TrkItemCargoNo").Value)
            strTrkItemPackageNo = G_objService.SB_MyTrim(objRes.Fields("TrkItemPackageNo").Value)
            lTrkItemPlanQty = G_objService.SB_MyVal(objRes.Fields("TrkItemPlanQty").Value)
            strTrkLoadingProvinceNo = G_objService.SB_MyTrim(objRes.Fields("TrkLoadingProvinceNo").Value)
            strTrkLoadingCityNo = G_objService.SB_MyTrim(objRes.Fields("TrkLoadingCityNo").Value)
            strTrkLoadingAreaNo = G_objService.SB_MyTrim(objRes.Fields("TrkLoadingAreaNo").Value)
            strTrkLoadingDestination = G_objService.SB_MyTrim(objRes.Fields("TrkLoadingDestination").Value)
            strTrkDeliveryProvinceNo = G_objService.SB_MyTrim(objRes.Fields("TrkDeliveryProvinceNo").Value)
            strTrkDeliveryCityNo = G_objService.SB_MyTrim(objRes.Fields("TrkDeliveryCityNo").Value)
            strTrkDeliveryAreaNo = G_objService.SB_MyTrim(objRes.Fields("TrkDeliveryAreaNo").Value)
            strTrkDeliveryDestination = G_objService.SB_MyTrim(objRes.Fields("TrkDeliveryDestination").Value)
            strTrkItemCargoName = G_objService.SB_MyTrim(objRes.Fields("TrkItemCargoName").Value)
            lConDetailID = G_objService.SB_MyVal(objRes.Fields("ConDetailID").Value)
            lTrkCargoItemID = G_objService.SB_MyVal(objRes.Fields("TrkCargoItemID").Value)
            ' Closed only on the success path here. The handler closes it on the error path.
            objRes.Close()


            Exit Function

ErrorHandler:
            strErrorMsg = strErrorMsg & ErrorToString()
            ' The recordset is closed only if it exists and is still open, so the handler can run
            ' whether the error came before or after it opened.
            If Not objRes Is Nothing AndAlso objRes.State <> ADODB.ObjectStateEnum.adStateClosed Then objRes.Close()
            Return False
        End Function

        ''' <summary>
        ''' Builds an update statement that sets all 28 non-key columns from the current fields,
        ''' whichever changed, and targets the row whose TrkItemID equals lTrkItemID.
        ''' </summary>
        Friend Function GetUpdateSQL() As String

            Dim strSql As String

            '根据strPrototype=SvcTrkItem.vbUpdate
            strSql = "Update SvcTrkItem Set "
            strSql = strSql & "TruckBillID=" & CStr(lTruckBillID) & ","
            strSql = strSql & "InPreItemID=" & CStr(lInPreItemID) & ","
            strSql = strSql & "TrkItemQty=" & CStr(lTrkItemQty) & ","
            strSql = strSql & "OrderBillID=" & CStr(lOrderBillID) & ","
            ' String values are wrapped in single quotes after passing through SB_FormatSQLString.
            ' Numeric values are written bare through CStr.
            strSql = strSql & "TrkItemNote='" & G_objService.SB_FormatSQLString(strTrkItemNote) & "',"
            strSql = strSql & "TrkItemTolWt=" & CStr(cTrkItemTolWt) & ","
            strSql = strSql & "TrkItemTolVol=" & CStr(cTrkItemTolVol) & ","
            strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
            ' Uses a 24-hour pattern, so afternoon times are written unambiguously and fractional
            ' seconds are dropped.
            strSql = strSql & "MakingDate='" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
            strSql = strSql & "ItemPlanQty=" & CStr(lItemPlanQty) & ","
            strSql = strSql & "ItemPkgPlanQty=" & CStr(lItemPkgPlanQty) & ","
            strSql = strSql & "TrkItemPkgQty=" & CStr(lTrkItemPkgQty) & ","
            strSql = strSql & "TrItemkDiffFlag=" & CStr(lTrItemkDiffFlag) & ","
            strSql = strSql & "TrkItemFlag=" & CStr(lTrkItemFlag) & ","
            strSql = strSql & "TrkItemCargoNo='" & G_objService.SB_FormatSQLString(strTrkItemCargoNo) & "',"
            strSql = strSql & "TrkItemPackageNo='" & G_objService.SB_FormatSQLString(strTrkItemPackageNo) & "',"
            strSql = strSql & "TrkItemPlanQty=" & CStr(lTrkItemPlanQty) & ","
            strSql = strSql & "TrkLoadingProvinceNo='" & G_objService.SB_FormatSQLString(strTrkLoadingProvinceNo) & "',"
            strSql = strSql & "TrkLoadingCityNo='" & G_objService.SB_FormatSQLString(strTrkLoadingCityNo) & "',"
            strSql = strSql & "TrkLoadingAreaNo='" & G_objService.SB_FormatSQLString(strTrkLoadingAreaNo) & "',"
            strSql = strSql & "TrkLoadingDestination='" & G_objService.SB_FormatSQLString(strTrkLoadingDestination) & "',"
            strSql = strSql & "TrkDeliveryProvinceNo='" & G_objService.SB_FormatSQLString(strTrkDeliveryProvinceNo) & "',"
            strSql = strSql & "TrkDeliveryCityNo='" & G_objService.SB_FormatSQLString(strTrkDeliveryCityNo) & "',"
            strSql = strSql & "TrkDeliveryAreaNo='" & G_objService.SB_FormatSQLString(strTrkDeliveryAreaNo) & "',"
            strSql = strSql & "TrkDeliveryDestination='" & G_objService.SB_FormatSQLString(strTrkDeliveryDestination) & "',"
            strSql = strSql & "TrkItemCargoName='" & G_objService.SB_FormatSQLString(strTrkItemCargoName) & "',"
            strSql = strSql & "ConDetailID=" & CStr(lConDetailID) & ","
            ' The last assignment has no trailing comma. Adding a column after it means moving the
            ' comma as well.
            strSql = strSql & "TrkCargoItemID=" & CStr(lTrkCargoItemID) & ""
            ' The key is never part of the Set list, so this statement cannot change a row's key.
            strSql = strSql & " Where TrkItemID=" & CStr(lTrkItemID)
            GetUpdateSQL = strSql

        End Function

        ''' <summary>
        ''' Builds the insert statement. TrkItemID is left out because SaveToDB takes the new key
        ''' from DB_GetInsertID.
        ''' </summary>
        Friend Function GetInsertSQL() As String

            Dim strSql As String

            '根据strPrototype=SvcTrkItem.vbInsert
            strSql = "Insert Into SvcTrkItem ("

            strSql = strSql & "TruckBillID,"
            strSql = strSql & "InPreItemID,"
            strSql = strSql & "TrkItemQty,"
            strSql = strSql & "OrderBillID,"
            strSql = strSql & "TrkItemNote,"
            strSql = strSql & "TrkItemTolWt,"
            strSql = strSql & "TrkItemTolVol,"
            strSql = strSql & "MakingPersonNo,"
            strSql = strSql & "MakingDate,"
            strSql = strSql & "ItemPlanQty,"
            strSql = strSql & "ItemPkgPlanQty,"
            strSql = strSql & "TrkItemPkgQty,"
            strSql = strSql & "TrItemkDiffFlag,"
            strSql = strSql & "TrkItemFlag,"
            strSql = strSql & "TrkItemCargoNo,"
            strSql = strSql & "TrkItemPackageNo,"
            strSql = strSql & "TrkItemPlanQty,"
            strSql = strSql & "TrkLoadingProvinceNo,"
            strSql = strSql & "TrkLoadingCityNo,"
            strSql = strSql & "TrkLoadingAreaNo,"
            strSql = strSql & "TrkLoadingDestination,"
            strSql = strSql & "TrkDeliveryProvinceNo,"
            strSql = strSql & "TrkDeliveryCityNo,"
            strSql = strSql & "TrkDeliveryAreaNo,"
            strSql = strSql & "TrkDeliveryDestination,"
            strSql = strSql & "TrkItemCargoName,"
            strSql = strSql & "ConDetailID,"
            strSql = strSql & "TrkCargoItemID"
            ' The column list above and the value list below must stay in the same order. Both
            ' contain 28 entries, matched position by position.
            strSql = strSql & ") Values("
            strSql = strSql & CStr(lTruckBillID) & ","
            strSql = strSql & CStr(lInPreItemID) & ","
            strSql = strSql & CStr(lTrkItemQty) & ","
            strSql = strSql & CStr(lOrderBillID) & ","
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkItemNote) & "',"
            strSql = strSql & CStr(cTrkItemTolWt) & ","
            strSql = strSql & CStr(cTrkItemTolVol) & ","
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
            ' Same quoted date format as in GetUpdateSQL.
            strSql = strSql & "'" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
            strSql = strSql & CStr(lItemPlanQty) & ","
            strSql = strSql & CStr(lItemPkgPlanQty) & ","
            strSql = strSql & CStr(lTrkItemPkgQty) & ","
            strSql = strSql & CStr(lTrItemkDiffFlag) & ","
            strSql = strSql & CStr(lTrkItemFlag) & ","
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkItemCargoNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkItemPackageNo) & "',"
            strSql = strSql & CStr(lTrkItemPlanQty) & ","
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkLoadingProvinceNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkLoadingCityNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkLoadingAreaNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkLoadingDestination) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkDeliveryProvinceNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkDeliveryCityNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkDeliveryAreaNo) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkDeliveryDestination) & "',"
            strSql = strSql & "'" & G_objService.SB_FormatSQLString(strTrkItemCargoName) & "',"
            strSql = strSql & CStr(lConDetailID) & ","
            ' The last value has no trailing comma, matching the last column name above.
            strSql = strSql & CStr(lTrkCargoItemID) & ""
            strSql = strSql & ")"
            GetInsertSQL = strSql

        End Function
#End Region

        ''' <summary>
        ''' Returns every field to its empty state with status NewObj. IDs become -1, so keyless
        ''' LoadFromDB, CopyFromDB and Delete calls refuse to act; quantities and flags become 0,
        ''' strings become empty, and the date gets a fixed placeholder value.
        ''' </summary>
        Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
            '根据strPrototype=SvcTrkItem.vbClear
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
            lTrkItemID = -1
            lTruckBillID = -1
            lInPreItemID = -1
            lTrkItemQty = 0
            lOrderBillID = -1
            strTrkItemNote = ""
            cTrkItemTolWt = 0
            cTrkItemTolVol = 0
            strMakingPersonNo = ""
            ' This placeholder date is what SaveToDB writes for an object whose MakingDate was
            ' never set.
            dtMakingDate = CDate("1900-01-01")
            lItemPlanQty = 0.0#
            lItemPkgPlanQty = 0.0#
            lTrkItemPkgQty = 0.0#
            lTrItemkDiffFlag = 0
            lTrkItemFlag = 0
            strTrkItemCargoNo = ""
            strTrkItemPackageNo = ""
            lTrkItemPlanQty = 0.0#
            strTrkLoadingProvinceNo = ""
            strTrkLoadingCityNo = ""
            strTrkLoadingAreaNo = ""
            strTrkLoadingDestination = ""
            strTrkDeliveryProvinceNo = ""
            strTrkDeliveryCityNo = ""
            strTrkDeliveryAreaNo = ""
            strTrkDeliveryDestination = ""
            strTrkItemCargoName = ""
            ' The two remaining foreign-key style IDs also return to -1, in step with the others
            ' above.
            lConDetailID = -1
            lTrkCargoItemID = -1

        End Sub

        ''' <summary>
        ''' Called only from the constructor, so every new object starts in the state ClearData
        ''' defines.
        ''' </summary>
        Private Sub SetDefaultNew()
            Call ClearData()
        End Sub

        ''' <summary>
        ''' Only Loaded moves to Changed. NewObj stays NewObj so the first save still inserts,
        ''' Changed stays Changed, and Copied stays Copied, which SaveToDB then rejects as an
        ''' invalid status.
        ''' </summary>
        Private Sub ChangeObjStatus()
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NewObj
                Case CalvoBex.SysConst.SysObjStatusConstants.Changed
                Case CalvoBex.SysConst.SysObjStatusConstants.Loaded
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Changed
                Case CalvoBex.SysConst.SysObjStatusConstants.Copied
            End Select
        End Sub

    End Class
