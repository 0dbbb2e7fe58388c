' Groups a container record (ConMCon) with its import and export records, its import and export
' operations, its current operation and its status, and loads, saves, deletes and services them as
' a unit. LoadFromDB reads the container first and then each part by the ID it stores. On the
' first-save path, SaveToDB saves the container, then AfterSaveNew creates the operation and
' status and, where system values allow, the import, the export and their operations, and saves
' the container again to keep their IDs. SetService must come before any database work, because
' every part and GetPortRegionNo use G_objService.
Option Explicit On
Option Strict On
Public Class ConCBMain
    ''' <summary>
    ''' Load failures append to this text, while SaveToDB and Delete overwrite it.
    ''' </summary>
    Private strErrorMsg As String
    Private objConMain As ConMCon
    Private objImport As ConCBImEx
    Private objExport As ConCBImEx
    Private objImOP As ConCBOP
    Private objExOP As ConCBOP
    Private objOperate As ConMOperate
    Private objConStatus As ConMStatus
    '

    Public ReadOnly Property Obj_ConMain() As ConMCon
        Get
            Obj_ConMain = objConMain
        End Get
    End Property
    Public ReadOnly Property Obj_Import() As ConCBImEx
        Get
            Obj_Import = objImport
        End Get
    End Property
    Public ReadOnly Property Obj_Export() As ConCBImEx
        Get
            Obj_Export = objExport
        End Get
    End Property
    Public ReadOnly Property Obj_ImOP() As ConCBOP
        Get
            Obj_ImOP = objImOP
        End Get
    End Property
    Public ReadOnly Property Obj_ExOP() As ConCBOP
        Get
            Obj_ExOP = objExOP
        End Get
    End Property
    Public ReadOnly Property Obj_ConStatus() As ConMStatus
        Get
            Obj_ConStatus = objConStatus
        End Get
    End Property
    Public ReadOnly Property Obj_Operate() As ConMOperate
        Get
            Obj_Operate = objOperate
        End Get
    End Property
    '
    Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Dim bTest As Boolean
            ' Follows the same rule as ConCBImEx: a SysObjStatusDel container wins, otherwise the
            ' result is Add if the container or any of the six parts reports Add, and System if
            ' none does. For objImport and objExport this reads their combined status; for
            ' example, all System except an Add objExOP gives Add.
            If objConMain.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                objStatus = objConMain.objStatus
            Else
                bTest = False
                If objConMain.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objImport.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objExport.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objImOP.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objExOP.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objOperate.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If objConStatus.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd Then bTest = True
                If bTest Then
                    objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusAdd
                Else
                    objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusSystem
                End If
            End If
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The value is pushed only when the container's own status differs. For the import and
            ' export wrappers it passes through their own setter, which makes the same check.
            If objConMain.objStatus <> Value Then
                objConMain.objStatus = Value
                objImport.objStatus = Value
                objExport.objStatus = Value
                objImOP.objStatus = Value
                objExOP.objStatus = Value
                objOperate.objStatus = Value
                objConStatus.objStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '
    Public Sub New()
        objConMain = New ConMCon
        objImport = New ConCBImEx
        objExport = New ConCBImEx
        objImOP = New ConCBOP
        objExOP = New ConCBOP
        objOperate = New ConMOperate
        objConStatus = New ConMStatus
        SetDefaultNew()
    End Sub
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetServiceOther()
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Function LoadFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo EndError
        ' A negative key fails at once, without clearing data or setting a message; Delete is
        ' stricter and also refuses 0.
        If lOrderBillKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        'Server Start OK ?
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            '
            If LoadDataFromDB(lOrderBillKey) Then
                LoadFromDB = True
            Else
                GoTo EndError
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EndError
        End If
        Exit Function
' Any failure clears the container and all parts, then appends the ErrorToString() text.
EndError:
        'Set Default Clear
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    Public Function SaveToDB() As Boolean
        'ver 1.0.18.225 delete for bug on 2008-01-14
        If objConMain.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
            ' The region stays empty when the container code is empty, and then no query is run.
            Dim strPortRegionNo As String = ""
            If Len(objConMain.ContainerCode) > 0 Then
                strPortRegionNo = GetPortRegionNo(objConMain.ContainerCode)
            End If
            If objConMain.SaveToDB Then
                'if the objimex  is new add will set other flg
                AfterSaveNew(strPortRegionNo)
                SaveToDB = True
            Else
                strErrorMsg = objConMain.ErrorMessage
                Exit Function
            End If
        Else 'ver 1.0.18.225 start add for bug on 2008-01-14
            'first false  [0:not new]
            Dim bOK As Boolean = objConMain.SaveToDB()
            ' Only the container's failure message is kept. Each save below sits to the left of
            ' And, which does not short-circuit in VB, so every part is still saved after a
            ' failure, and bOK stays False once any save has failed.
            If Not bOK Then strErrorMsg = objConMain.ErrorMessage
            'Save
            '
            bOK = objImport.SaveToDB() And bOK
            bOK = objExport.SaveToDB() And bOK
            'Con status saveing
            If objImOP.Obj_ConOP.objStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                ' Operations still new (SysObjStatusDel) are skipped. Import and export are always passed to their
                ' own SaveToDB, which checks their status itself.
                bOK = objImOP.SaveToDB() And bOK
            End If
            ' As with the import operation above, a SysObjStatusDel export operation is not passed
            ' to its SaveToDB.
            If objExOP.Obj_ConOP.objStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDel Then
                bOK = objExOP.SaveToDB() And bOK
            End If
            ' The status is saved with type 0 against ConMConID, unlike the type 1 that ConCBImEx
            ' uses for its status records.
            bOK = objConStatus.SaveToDB(0, objConMain.ConMConID) And bOK
            'ver 1.0.18.225 end
            If Not bOK Then Exit Function
            SaveToDB = True
        End If

        SaveToDB = True
    End Function
    Public Function CopyFromDB(ByVal bNewOBL As Boolean, Optional ByVal lBillKey As Integer = -1) As Boolean
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Keys below 1 are refused with a message before anything is loaded.
        If lKey < 1 Then
            strErrorMsg = "Key Error!"
            Delete = False
            Exit Function
        Else
            ' The container is reloaded unless this object already holds the requested one in
            ' System status.
            If objConMain.objStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusSystem And _
                        objConMain.ConMConID = lKey Then
            Else
                If Not LoadFromDB(lKey) Then
                    ' This fixed text replaces whatever LoadFromDB appended.
                    strErrorMsg = "Load From DB Error!"
                    Delete = False
                    GoTo EndError
                End If
            End If

        End If
        'Delet Imex        
        'operate have not remove
        'delete export operate
        objExOP.Obj_ConOP.Delete(-1)
        'delete import operate
        objImOP.Obj_ConOP.Delete(-1)
        'delete import
        objImport.Obj_ConMImEx.Delete(-1)
        'delete export
        objExport.Obj_ConMImEx.Delete(-1)
        '
        Delete = objConMain.Delete(-1)
' The parts are deleted with -1 in this order: export operation, import operation, import record,
' export record, then the container last. Only the container's result is returned, and a failed
' load jumps here with the result left False.
EndError:
    End Function
    '
    Private Function LoadDataFromDB(ByVal lOrderBillKey As Integer) As Boolean
        On Error GoTo EndError
        '
        LoadDataFromDB = False
        ' Only the container load decides the result. The parts are loaded by the IDs it stores,
        ' and the results of those loads are ignored.
        If objConMain.LoadFromDB(lOrderBillKey) Then
            objImport.LoadFromDB(objConMain.ImportID)
            objExport.LoadFromDB(objConMain.ExportID)
            objImOP.LoadFromDB(objConMain.ImOPID)
            objExOP.LoadFromDB(objConMain.ExOPID)
            objOperate.LoadFromDB(objConMain.ConOperateID)
            objConStatus.LoadFromDB(objConMain.ConStatusID)
            LoadDataFromDB = True
        Else
            Exit Function
        End If
        Exit Function
EndError:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False

    End Function
    '
    Public Sub ClearData()
        ' Clears the container and every part, but leaves strErrorMsg and the service unchanged.
        objConMain.ClearData()
        objImport.ClearData()
        objExport.ClearData()
        objImOP.ClearData()
        objExOP.ClearData()
        objOperate.ClearData()
        objConStatus.ClearData()
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    Private Sub SetServiceOther()
        objConMain.SetService(G_objService)
        objImport.SetService(G_objService)
        objExport.SetService(G_objService)
        objImOP.SetService(G_objService)
        objExOP.SetService(G_objService)
        objOperate.SetService(G_objService)
        objConStatus.SetService(G_objService)
    End Sub
    '
    Private Sub AfterSaveNew(ByVal strPortRegionNo As String)
        'Set Operate
        If objOperate.SaveToDB(0, objConMain.ConMConID) Then objConMain.ConOperateID = objOperate.ConMOperateID
        'set Status
        If Len(objConStatus.PortRegionNo) = 0 Then objConStatus.PortRegionNo = strPortRegionNo
        ' Like the operate ID above, the status ID is written back only when its save succeeds.
        ' The looked-up region fills PortRegionNo only when it is empty, so a status that already
        ' has a region keeps it.
        If objConStatus.SaveToDB(0, objConMain.ConMConID) Then objConMain.ConStatusID = objConStatus.ConMStatusID
        '
        'Set import
        If Convert.ToInt32(G_objService.DB_GetSystemValue(20003)) > 0 Then
            ' The import is created only when system value 20003 is above 0, and it is linked to
            ' the new container with type 1, which ConCBImEx.DoingIt maps to system value 20011.
            ' Its save goes through ConCBImEx.SaveToDB, so the import's own status decides whether
            ' it also runs its first-save steps.
            objImport.Obj_ConMImEx.ConMConID = objConMain.ConMConID
            'ver 1.0.17.104 add for s_obl for flow
            objImport.Obj_ConMImEx.ConImExType = 1
            'ver 1.0.17.104 end
            If objImport.SaveToDB Then objConMain.ImportID = objImport.Obj_ConMImEx.ConMImExID
        End If
        '
        'set export
        If Convert.ToInt32(G_objService.DB_GetSystemValue(20004)) > 0 Then
            ' The export follows the same rule, using system value 20004 and type 2.
            objExport.Obj_ConMImEx.ConMConID = objConMain.ConMConID
            objExport.Obj_ConMImEx.ConImExType = 2
            If objExport.SaveToDB Then objConMain.ExportID = objExport.Obj_ConMImEx.ConMImExID
        End If
        '
        'set import operate
        If Convert.ToInt32(G_objService.DB_GetSystemValue(20001)) > 0 Then
            ' The import operation is created only when system value 20001 is above 0, with type
            ' 1; its ID is written back only on a successful save.
            objImOP.Obj_ConOP.ConMConID = objConMain.ConMConID
            objImOP.Obj_ConOP.ConOpType = 1
            If objImOP.SaveToDB Then objConMain.ImOPID = objImOP.Obj_ConOP.ConMOpID
        End If
        'set export operate
        If Convert.ToInt32(G_objService.DB_GetSystemValue(20002)) > 0 Then
            ' The export operation uses system value 20002 and type 2, following the same
            ' write-back rule.
            objExOP.Obj_ConOP.ConMConID = objConMain.ConMConID
            objExOP.Obj_ConOP.ConOpType = 2
            If objExOP.SaveToDB Then objConMain.ExOPID = objExOP.Obj_ConOP.ConMOpID
        End If
        ' The container is saved again so that the IDs written back above are stored.
        objConMain.SaveToDB()
    End Sub
    'Doing it import /export
    Public Function DoingIt(ByVal lKey As Integer, ByVal lType As Integer, _
                                                Optional ByVal bToOperate As Boolean = True, _
                                                Optional ByVal bToMain As Boolean = True, Optional ByVal bToMT As Boolean = True) As Boolean
    End Function
    Private Function GetPortRegionNo(ByVal strContainerCode As String) As String            'ver 1.0.18.201 add
        Dim stateSql As String
        Dim objRs As ADODB.Recordset
        ' Single quotes in the code are doubled, so a code such as AB'C becomes 'AB''C' in the SQL
        ' text. The join follows ConMCon.ConStatusID to ConMStatus and keeps only container rows
        ' whose ConManageID is above 0.
        stateSql = "Select PortRegionNo from ConMTContainer," & _
                    "ConMCon,ConMStatus Where ConMCon.ConStatusID=ConMStatus.ConMStatusID " & _
                    "And ConMTContainer.ConManageID=ConMCon.ConMConID And " & _
                    "ConMTContainer.ConManageID>0 And (ConMTContainer.ContainerCode='" & Replace(strContainerCode, "'", "''") & "')"
        objRs = G_objService.DB_ExecSelectSQL(stateSql, False)
        ' The first row's first field is returned after trimming by SB_MyTrim. When there is no
        ' row, the result is an empty string, and the status is then left with no region.
        If Not objRs.EOF Then
            GetPortRegionNo = G_objService.SB_MyTrim(objRs.Fields(0).Value)
        Else
            GetPortRegionNo = ""
        End If
        objRs.Close()
    End Function                  'ver 1.0.18.201 add
End Class
