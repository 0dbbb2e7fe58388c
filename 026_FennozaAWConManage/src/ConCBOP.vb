' Loads, saves and clears one operation record (ConMOP) together with two status records, one for
' the get side and one for the back side, as a single unit. SetService must succeed first, because
' it stores the connection in the shared G_objService and hands it to all three parts. Loading
' reads the operation first and then each status by the ID the operation holds. Saving a new
' operation writes the operation, then both statuses, then the operation again so it keeps their
' IDs. DoingIt then applies the loaded operation to its container record.
Imports CalvoBex

Public Class ConCBOP
    Private strErrorMsg As String                       '提示信息

    Private objOP As ConMOP
    Private objConGetStatus As ConMStatus               '出租状态
    Private objConBackStatus As ConMStatus              '归还生成

    Public ReadOnly Property Obj_ConOP() As ConMOP
        Get
            Return objOP
        End Get
    End Property

    Public ReadOnly Property Obj_ConGetStatus() As ConMStatus
        Get
            Return objConGetStatus
        End Get
    End Property

    Public ReadOnly Property Obj_ConBackStatus() As ConMStatus
        Get
            Return objConBackStatus
        End Get
    End Property

    '对象废东状态
    Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' A New operation reports New whatever the statuses hold; otherwise the result is
            ' Delete if any of the three parts is Delete, else Used; e.g. operation Used and back
            ' status Delete gives Delete.
            Dim bChg As Boolean
            If objOP.objStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
                Return objOP.objStatus
            End If
            bChg = False
            If objOP.objStatus = SysConst.SysObjStatusConstants.SysObjStatusDelete Then
                bChg = True
            End If
            If objConGetStatus.objStatus = SysConst.SysObjStatusConstants.SysObjStatusDelete Then
                bChg = True
            End If
            If objConBackStatus.objStatus = SysConst.SysObjStatusConstants.SysObjStatusDelete Then
                bChg = True
            End If
            If bChg Then
                Return SysConst.SysObjStatusConstants.SysObjStatusDelete
            Else
                Return SysConst.SysObjStatusConstants.SysObjStatusUsed
            End If
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The value is pushed to all three parts only when the operation's status differs, so
            ' statuses that drifted alone are left as they are when the operation already has the
            ' value.
            If Not objOP.objStatus = value Then
                objOP.objStatus = value
                objConGetStatus.objStatus = value
                objConBackStatus.objStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Sub New()

        objOP = New ConMOP
        objConGetStatus = New ConMStatus
        objConBackStatus = New ConMStatus
        SetDefaultNew()
    End Sub

    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' When there is no connection the service is not stored, and the parts keep whatever
        ' service they had.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
    End Function


    Public Function LoadFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo L1
        ' A negative key returns before anything is cleared; every other failure goes through L1,
        ' which empties all three parts and appends the error text.
        If lOrderBillKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lOrderBillKey) Then
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        ClearData()         '可应急，把错误数据清掉
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function SaveToDB() As Boolean
        SaveToDB = False
        ' For a new operation the statuses need its ID, so they are saved afterwards in
        ' AfterSaveNew.
        If objOP.objStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
            If objOP.SaveToDB Then
                AfterSaveNew()
                SaveToDB = True
            Else
                strErrorMsg = objOP.ErrorMessage
            End If
        Else
            ' The statuses are still written when the operation save fails; the result is True
            ' only if all three saves succeed, but only the operation's error message is kept.
            Dim bOK As Boolean = objOP.SaveToDB()
            If Not bOK Then strErrorMsg = objOP.ErrorMessage
            If Not objConGetStatus.SaveToDB(2, objOP.ConMOpID) Then bOK = False
            If Not objConBackStatus.SaveToDB(3, objOP.ConMOpID) Then bOK = False
            SaveToDB = bOK
        End If

        Return SaveToDB
    End Function
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo L0
        LoadDataFromDB = False
        If objOP.LoadFromDB(lOrderBillKey) Then
            ' The two status loads have their results ignored, so a missing status does not fail
            ' the load.
            objConGetStatus.LoadFromDB(objOP.GetConStatusID)
            objConBackStatus.LoadFromDB(objOP.BackConStatusID)
            LoadDataFromDB = True
        Else
            Exit Function
        End If


        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Sub ClearData()
        objOP.ClearData(False)          '清除数据缓冲
        objConGetStatus.ClearData(False)
        objConBackStatus.ClearData(False)

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub SetServiceOther()
        objOP.SetService(G_objService)
        objConGetStatus.SetService(G_objService)
        objConBackStatus.SetService(G_objService)

    End Sub

    Private Sub AfterSaveNew()
        ' Status type codes 2 and 3 are tied to the operation's new ID; each status ID is copied
        ' back only if that save worked, and the final re-save's result is not checked, so
        ' SaveToDB reports the first save alone.
        If objConGetStatus.SaveToDB(2, objOP.ConMOpID) Then
            objOP.GetConStatusID = objConGetStatus.ConMStatusID
        End If
        If objConBackStatus.SaveToDB(3, objOP.ConMOpID) Then
            objOP.BackConStatusID = objConBackStatus.ConMStatusID
        End If
        objOP.SaveToDB()
    End Sub

    Public Function DoingIt(ByVal lKey As Integer, ByVal lType As Integer, Optional ByVal bToOperate As Boolean = True, Optional ByVal bToMain As Boolean = True) As Boolean
        Dim lDay As Integer
        Dim obj As ConMCon
        ' An already loaded Used operation with the same key is reused; otherwise it is reloaded,
        ' and a failed load jumps to L0, returning False.
        If objOP.objStatus = SysConst.SysObjStatusConstants.SysObjStatusUsed And objOP.ConMOpID = lKey Then
        Else
            If Not LoadFromDB(lKey) Then GoTo L0
        End If
        obj = New ConMCon
        lDay = 0
        ' The day count comes from system values picked by operation type and lType: type 1 uses
        ' 20012 for lType 0 and 20013 otherwise, type 2 uses 20014 or 20015; any other type keeps
        ' 0.
        If objOP.ConOpType = 1 Then
            If lType = 0 Then
                lDay = CInt(G_objService.DB_GetSystemValue(20012))
            Else
                lDay = CInt(G_objService.DB_GetSystemValue(20013))
            End If
        End If
        If objOP.ConOpType = 2 Then
            If lType = 0 Then
                lDay = CInt(G_objService.DB_GetSystemValue(20014))
            Else
                lDay = CInt(G_objService.DB_GetSystemValue(20015))
            End If
        End If


        obj.SetService(G_objService)
        Dim objOperate As ConMOperate '
        objOperate = New ConMOperate
        If obj.LoadFromDB(objOP.ConMConID) Then
            ' The operator, date and time come from the get status when lType is 0 and from the
            ' back status otherwise.
            If lDay > 0 Then
                objOperate.SetService(G_objService)
                If lType = 0 Then
                    objOperate.OverOperate(True, obj.ConOperateID, lDay, "", True, objConGetStatus.OperatePersonNo, CStr(objConGetStatus.OperateDate), objConGetStatus.OperateTime, 1)
                Else
                    objOperate.OverOperate(True, obj.ConOperateID, lDay, "", True, objConBackStatus.OperatePersonNo, CStr(objConBackStatus.OperateDate), objConBackStatus.OperateTime, 1)
                End If
            End If
            ' When bToMain is set, the same chosen status is copied onto the container's own
            ' status ID.
            If bToMain Then
                If lType = 0 Then
                    objConGetStatus.CopyTo(obj.ConStatusID)
                Else
                    objConBackStatus.CopyTo(obj.ConStatusID)
                End If
            End If
            Return True
        End If
        ' Reached when the container record cannot be loaded; the function then returns False.
        Exit Function
L0:
    End Function

End Class
