' Holds one PriceAir row in memory as 110 typed fields plus the key PriAirID, and moves it between
' memory and the database through the service object that SetService stores. LoadFromDB and
' CopyFromDB fill the fields through the private LoadDataFromDB reader. SaveToDB picks
' GetInsertSQL or GetUpdateSQL by lObjStatus, and Delete builds its own statement. The property
' setters, ChangeObjStatus and ClearData keep lObjStatus and the two keys in step, and every
' public database call reads that shared state. A successful SetService has to come before any of
' these calls, because all of them go through G_objService.
Option Strict Off
Option Explicit On
Imports CalvoBex.Comman
''' <summary>
''' Keeps one PriceAir row in memory. lObjStatus decides what SaveToDB does: New inserts, Modify
''' updates, Load does nothing. A property setter turns Load into Modify when a value actually
''' changes. Loading, copying, clearing and deleting set the status directly.
''' </summary>
Public Class PriceAir
    Inherits CalvoBex.SysBaseCargo

    ' 定义属性变量
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error paths append to this text and no method of this class empties it. Messages from
    ''' earlier failed calls stay in front of the newer ones.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' A value of -1 means the object has no database row yet. It is set from the loaded key or
    ''' from the key returned by an insert.
    ''' </summary>
    Dim lPriAirID As Integer
    ''' <summary>
    ''' A value of -1 after ClearData. The record is inserted with whatever value it holds, and the
    ''' value is also written into each access log entry.
    ''' </summary>
    Dim lPriceID As Integer
    ''' <summary>
    ''' The fourteen weight fields from cWeiMinCount to cWeiMore6000Count line up by name with the
    ''' fourteen Up, fourteen Down and fourteen Note fields below, from Min through More6000. Each
    ''' field keeps the same relative position in the load, update, insert and clear lists, so the
    ''' insert column list and value list stay aligned.
    ''' </summary>
    Dim cWeiMinCount As Decimal
    Dim cWeiLess45Count As Decimal
    Dim cWeiLess100Count As Decimal
    Dim cWeiLess250Count As Decimal
    Dim cWeiLess300Count As Decimal
    Dim cWeiLess500Count As Decimal
    Dim cWeiLess700Count As Decimal
    Dim cWeiLess1000Count As Decimal
    Dim cWeiLess2000Count As Decimal
    Dim cWeiMore2000Count As Decimal
    Dim cWeiMore3000Count As Decimal
    Dim cWeiMore4000Count As Decimal
    Dim cWeiMore5000Count As Decimal
    Dim cWeiMore6000Count As Decimal
    ''' <summary>
    ''' cMinUp and cMinDown open the Up and Down groups together. The remaining Up fields run
    ''' through cMore6000Up, and the Down fields resume at cLess45Down, so cMinDown sits apart from
    ''' the rest of its group in every list in this class.
    ''' </summary>
    Dim cMinUp As Decimal
    Dim cMinDown As Decimal
    Dim cLess45Up As Decimal
    Dim cLess100Up As Decimal
    Dim cLess250Up As Decimal
    Dim cLess300Up As Decimal
    Dim cLess500Up As Decimal
    Dim cLess700Up As Decimal
    Dim cLess1000Up As Decimal
    Dim cLess2000Up As Decimal
    Dim cMore2000Up As Decimal
    Dim cMore3000Up As Decimal
    Dim cMore4000Up As Decimal
    Dim cMore5000Up As Decimal
    Dim cMore6000Up As Decimal
    ''' <summary>
    ''' The Down fields from cLess45Down to cMore6000Down come right after the last Up field in the
    ''' declarations and in every SQL and load list. Moving one of them in only one list shifts the
    ''' insert values against their columns.
    ''' </summary>
    Dim cLess45Down As Decimal
    Dim cLess100Down As Decimal
    Dim cLess250Down As Decimal
    Dim cLess300Down As Decimal
    Dim cLess500Down As Decimal
    Dim cLess700Down As Decimal
    Dim cLess1000Down As Decimal
    Dim cLess2000Down As Decimal
    Dim cMore2000Down As Decimal
    Dim cMore3000Down As Decimal
    Dim cMore4000Down As Decimal
    Dim cMore5000Down As Decimal
    Dim cMore6000Down As Decimal
    ''' <summary>
    ''' The note strings and strOFNote are the only text columns of the row. ClearData, which the
    ''' constructor runs, sets them to an empty string, so they hold Nothing only if a caller
    ''' assigns Nothing through a property.
    ''' </summary>
    Dim strMinNote As String
    Dim strLess45Note As String
    Dim strLess100Note As String
    Dim strLess250Note As String
    Dim strLess300Note As String
    Dim strLess500Note As String
    Dim strLess700Note As String
    Dim strLess1000Note As String
    Dim strLess2000Note As String
    Dim strMore2000Note As String
    Dim strMore3000Note As String
    Dim strMore4000Note As String
    Dim strMore5000Note As String
    Dim strMore6000Note As String
    ''' <summary>
    ''' cOF20 through cDOCFee form a group of fourteen amounts that every list places between the
    ''' last note and strOFNote.
    ''' </summary>
    Dim cOF20 As Decimal
    Dim cOF40 As Decimal
    Dim cOF45 As Decimal
    Dim cKB20 As Decimal
    Dim cKB40 As Decimal
    Dim cKB45 As Decimal
    Dim cKBDisCount As Decimal
    Dim cTHC20 As Decimal
    Dim cTHC40 As Decimal
    Dim cTHC45 As Decimal
    Dim cBKF20 As Decimal
    Dim cBKF40 As Decimal
    Dim cBKF45 As Decimal
    Dim cDOCFee As Decimal
    ''' <summary>
    ''' strOFNote is the one note outside the weight groups. It sits between cDOCFee and cDisChg20
    ''' in every list and is quoted like the other notes in both SQL builders.
    ''' </summary>
    Dim strOFNote As String
    Dim cDisChg20 As Decimal
    Dim cDisChg40 As Decimal
    Dim cDisChg40H As Decimal
    ''' <summary>
    ''' The twenty fields from cOF20GP to cOFD45HQ repeat the same four suffixes, 20GP, 40GP, 40HQ
    ''' and 45HQ, for the plain OF prefix and for the OFA, OFB, OFC and OFD prefixes, in that order
    ''' in every list.
    ''' </summary>
    Dim cOF20GP As Decimal
    Dim cOF40GP As Decimal
    Dim cOF40HQ As Decimal
    Dim cOF45HQ As Decimal
    Dim cOFA20GP As Decimal
    Dim cOFA40GP As Decimal
    Dim cOFA40HQ As Decimal
    Dim cOFA45HQ As Decimal
    Dim cOFB20GP As Decimal
    Dim cOFB40GP As Decimal
    Dim cOFB40HQ As Decimal
    Dim cOFB45HQ As Decimal
    Dim cOFC20GP As Decimal
    Dim cOFC40GP As Decimal
    Dim cOFC40HQ As Decimal
    Dim cOFC45HQ As Decimal
    Dim cOFD20GP As Decimal
    Dim cOFD40GP As Decimal
    Dim cOFD40HQ As Decimal
    Dim cOFD45HQ As Decimal
    ''' <summary>
    ''' The thirteen LF fields come next, and the two CarF fields close every list. cCarF40 is the
    ''' last column in the update and insert text, so it is the one entry written without a trailing
    ''' comma.
    ''' </summary>
    Dim cLFTotal20 As Decimal
    Dim cLFTotal40 As Decimal
    Dim cLFBK20 As Decimal
    Dim cLFBK40 As Decimal
    Dim cLFTHC20 As Decimal
    Dim cLFTHC40 As Decimal
    Dim cLFSEC20 As Decimal
    Dim cLFSEC40 As Decimal
    Dim cLFCON20 As Decimal
    Dim cLFCON40 As Decimal
    Dim cLFECON As Decimal
    Dim cLFEDI As Decimal
    Dim cLFDOC As Decimal
    Dim cCarF20 As Decimal
    Dim cCarF40 As Decimal


    ''' <summary>
    ''' ClearData leaves a new object in New status with both keys at -1, so saving it without a
    ''' load inserts a row.
    ''' </summary>
    Public Sub New()

        ' 设置默认的字段值
        Call SetDefaultNew()

    End Sub
#Region "Property Definition"

    ' 关联数据对象和获取绑定的对象信息
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is kept only while it reports a connection. Otherwise G_objService keeps its
        ' previous value and False is returned.
        If objSvc.DB_IsConnect = True Then
            ' This is the only assignment to G_objService in the class, and every load, save and
            ' delete here goes through it.
            G_objService = objSvc
            Return True
        Else
            ' A disconnected service is rejected without replacing the stored one, so a service
            ' stored by an earlier successful call stays in use.
            Return False
        End If
    End Function

    ' 对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' The setter assigns the status directly and never calls ChangeObjStatus. Setting Load
            ' makes SaveToDB skip the write. Setting New makes the next save insert a new row.
            ' Setting None makes SaveToDB fail with the status error.
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is stored as given and no value is checked. For example, setting Modify
            ' on an object whose lPriAirID is -1 makes the next SaveToDB run an update whose Where
            ' clause reads PriAirID=-1.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Messages are joined with no separator between them. A missing connection message,
            ' for example, is followed directly by any runtime error text added in the same
            ' handler.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' 运价记录编号
    Public Property PriAirID() As Integer
        Get
            ' The key reads -1 after construction, ClearData, a successful Delete, a copy or a
            ' failed load. After a successful load it holds the key that was loaded, and after a
            ' successful insert it holds the key the database returned.
            PriAirID = lPriAirID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not mark the object as modified. A changed
            ' key is used only when some other change or a status change triggers a save. Then the
            ' update's Where clause targets the new key.
            lPriAirID = Value
        End Set
    End Property

    ' 船公司报价编号
    Public Property PriceID() As Integer
        Get
            ' The value is written to the PriceID column by both SQL builders and passed to
            ' GetAccLogSQL by updates and deletes.
            PriceID = lPriceID
        End Get
        Set(ByVal Value As Integer)
            ' The value is compared before it is marked as changed, so assigning the same value
            ' again leaves a loaded object in Load status and a save writes nothing.
            If lPriceID <> Value Then
                lPriceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' All amount properties follow one rule. A different value is stored and passed to
    ''' ChangeObjStatus. An equal value changes nothing.
    ''' </summary>
    Public Property WeiMinCount() As Decimal
        Get
            WeiMinCount = cWeiMinCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros, so assigning 1.50 over a stored 1.5 is no
            ' change. The field keeps 1.5, the status stays as it was, and later SQL text still
            ' shows 1.5.
            If cWeiMinCount <> Value Then
                cWeiMinCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 0001-0045
    Public Property WeiLess45Count() As Decimal
        Get
            WeiLess45Count = cWeiLess45Count
        End Get
        Set(ByVal Value As Decimal)
            ' No setter checks ranges. A negative or zero amount is stored and compared like any
            ' other, and it reaches the SQL text as it is, for example WeiLess45Count=-3.
            If cWeiLess45Count <> Value Then
                cWeiLess45Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess100Count() As Decimal
        Get
            WeiLess100Count = cWeiLess100Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess100Count <> Value Then
                cWeiLess100Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess250Count() As Decimal

        Get
            WeiLess250Count = cWeiLess250Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess250Count <> Value Then
                cWeiLess250Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess300Count() As Decimal

        Get
            WeiLess300Count = cWeiLess300Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess300Count <> Value Then
                cWeiLess300Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess500Count() As Decimal


        Get
            WeiLess500Count = cWeiLess500Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess500Count <> Value Then
                cWeiLess500Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess700Count() As Decimal


        Get
            WeiLess700Count = cWeiLess700Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess700Count <> Value Then
                cWeiLess700Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess1000Count() As Decimal

        Get
            WeiLess1000Count = cWeiLess1000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess1000Count <> Value Then
                cWeiLess1000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiLess2000Count() As Decimal

        Get
            WeiLess2000Count = cWeiLess2000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiLess2000Count <> Value Then
                cWeiLess2000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiMore2000Count() As Decimal

        Get
            WeiMore2000Count = cWeiMore2000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore2000Count <> Value Then
                cWeiMore2000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiMore3000Count() As Decimal
        Get
            WeiMore3000Count = cWeiMore3000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore3000Count <> Value Then
                cWeiMore3000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiMore4000Count() As Decimal
        Get
            WeiMore4000Count = cWeiMore4000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore4000Count <> Value Then
                cWeiMore4000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiMore5000Count() As Decimal
        Get
            WeiMore5000Count = cWeiMore5000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore5000Count <> Value Then
                cWeiMore5000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeiMore6000Count() As Decimal
        Get
            WeiMore6000Count = cWeiMore6000Count
        End Get
        Set(ByVal Value As Decimal)
            If cWeiMore6000Count <> Value Then
                cWeiMore6000Count = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MinUp() As Decimal
        Get
            MinUp = cMinUp
        End Get
        Set(ByVal Value As Decimal)
            ' A change on a New object leaves it New. After CopyFromDB, for example, assigning
            ' MinUp = 12.5 stores 12.5 and keeps New status, so the next SaveToDB inserts a new
            ' row carrying 12.5 and leaves the source row unchanged.
            If cMinUp <> Value Then
                cMinUp = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MinDown() As Decimal
        Get
            MinDown = cMinDown
        End Get
        Set(ByVal Value As Decimal)
            ' On a loaded object the first different value moves the status to Modify. Setting
            ' MinDown back to its loaded value afterwards does not return the status to Load, so
            ' the save still sends an update.
            If cMinDown <> Value Then
                cMinDown = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less45Up() As Decimal
        Get
            Less45Up = cLess45Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess45Up <> Value Then
                cLess45Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less100Up() As Decimal
        Get
            Less100Up = cLess100Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess100Up <> Value Then
                cLess100Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less250Up() As Decimal

        Get
            Less250Up = cLess250Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess250Up <> Value Then
                cLess250Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less300Up() As Decimal
        Get
            Less300Up = cLess300Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess300Up <> Value Then
                cLess300Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less500Up() As Decimal
        Get
            Less500Up = cLess500Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess500Up <> Value Then
                cLess500Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less700Up() As Decimal

        Get
            Less700Up = cLess700Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess700Up <> Value Then
                cLess700Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less1000Up() As Decimal

        Get
            Less1000Up = cLess1000Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess1000Up <> Value Then
                cLess1000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less2000Up() As Decimal
        Get
            Less2000Up = cLess2000Up
        End Get
        Set(ByVal Value As Decimal)
            If cLess2000Up <> Value Then
                cLess2000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More2000Up() As Decimal
        Get
            More2000Up = cMore2000Up
        End Get
        Set(ByVal Value As Decimal)
            If cMore2000Up <> Value Then
                cMore2000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More3000Up() As Decimal
        Get
            More3000Up = cMore3000Up
        End Get
        Set(ByVal Value As Decimal)
            If cMore3000Up <> Value Then
                cMore3000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More4000Up() As Decimal
        Get
            More4000Up = cMore4000Up
        End Get
        Set(ByVal Value As Decimal)
            If cMore4000Up <> Value Then
                cMore4000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More5000Up() As Decimal
        Get
            More5000Up = cMore5000Up
        End Get
        Set(ByVal Value As Decimal)
            If cMore5000Up <> Value Then
                cMore5000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More6000Up() As Decimal
        Get
            More6000Up = cMore6000Up
        End Get
        Set(ByVal Value As Decimal)
            If cMore6000Up <> Value Then
                cMore6000Up = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less45Down() As Decimal

        Get
            Less45Down = cLess45Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess45Down <> Value Then
                cLess45Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less100Down() As Decimal
        Get
            Less100Down = cLess100Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess100Down <> Value Then
                cLess100Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less250Down() As Decimal

        Get
            Less250Down = cLess250Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess250Down <> Value Then
                cLess250Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less300Down() As Decimal
        Get
            Less300Down = cLess300Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess300Down <> Value Then
                cLess300Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less500Down() As Decimal
        Get
            Less500Down = cLess500Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess500Down <> Value Then
                cLess500Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less700Down() As Decimal
        Get
            Less700Down = cLess700Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess700Down <> Value Then
                cLess700Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less1000Down() As Decimal
        Get
            Less1000Down = cLess1000Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess1000Down <> Value Then
                cLess1000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less2000Down() As Decimal
        Get
            Less2000Down = cLess2000Down
        End Get
        Set(ByVal Value As Decimal)
            If cLess2000Down <> Value Then
                cLess2000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More2000Down() As Decimal
        Get
            More2000Down = cMore2000Down
        End Get
        Set(ByVal Value As Decimal)
            If cMore2000Down <> Value Then
                cMore2000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More3000Down() As Decimal
        Get
            More3000Down = cMore3000Down
        End Get
        Set(ByVal Value As Decimal)
            If cMore3000Down <> Value Then
                cMore3000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More4000Down() As Decimal
        Get
            More4000Down = cMore4000Down
        End Get
        Set(ByVal Value As Decimal)
            If cMore4000Down <> Value Then
                cMore4000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More5000Down() As Decimal
        Get
            More5000Down = cMore5000Down
        End Get
        Set(ByVal Value As Decimal)
            If cMore5000Down <> Value Then
                cMore5000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More6000Down() As Decimal
        Get
            More6000Down = cMore6000Down
        End Get
        Set(ByVal Value As Decimal)
            If cMore6000Down <> Value Then
                cMore6000Down = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MinNote() As String
        Get
            MinNote = strMinNote
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to an empty string, so assigning
            ' Nothing to an empty note does not mark the object as modified.
            If strMinNote <> Value Then
                strMinNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less45Note() As String
        Get
            Less45Note = strLess45Note
        End Get
        Set(ByVal Value As String)
            ' A note is stored exactly as given. Only LoadDataFromDB passes values through
            ' SB_MyTrim, so text assigned here can differ from what a later reload returns if
            ' SB_MyTrim alters it.
            If strLess45Note <> Value Then
                strLess45Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less100Note() As String
        Get
            Less100Note = strLess100Note
        End Get
        Set(ByVal Value As String)
            If strLess100Note <> Value Then
                strLess100Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less250Note() As String
        Get
            Less250Note = strLess250Note
        End Get
        Set(ByVal Value As String)
            If strLess250Note <> Value Then
                strLess250Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less300Note() As String
        Get
            Less300Note = strLess300Note
        End Get
        Set(ByVal Value As String)
            If strLess300Note <> Value Then
                strLess300Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less500Note() As String
        Get
            Less500Note = strLess500Note
        End Get
        Set(ByVal Value As String)
            If strLess500Note <> Value Then
                strLess500Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less700Note() As String
        Get
            Less700Note = strLess700Note
        End Get
        Set(ByVal Value As String)
            If strLess700Note <> Value Then
                strLess700Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less1000Note() As String
        Get
            Less1000Note = strLess1000Note
        End Get
        Set(ByVal Value As String)
            If strLess1000Note <> Value Then
                strLess1000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Less2000Note() As String
        Get
            Less2000Note = strLess2000Note
        End Get
        Set(ByVal Value As String)
            If strLess2000Note <> Value Then
                strLess2000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More2000Note() As String
        Get
            More2000Note = strMore2000Note
        End Get
        Set(ByVal Value As String)
            If strMore2000Note <> Value Then
                strMore2000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More3000Note() As String

        Get
            More3000Note = strMore3000Note
        End Get
        Set(ByVal Value As String)
            If strMore3000Note <> Value Then
                strMore3000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More4000Note() As String
        Get
            More4000Note = strMore4000Note
        End Get
        Set(ByVal Value As String)
            If strMore4000Note <> Value Then
                strMore4000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More5000Note() As String
        Get
            More5000Note = strMore5000Note
        End Get
        Set(ByVal Value As String)
            If strMore5000Note <> Value Then
                strMore5000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property More6000Note() As String
        Get
            More6000Note = strMore6000Note
        End Get
        Set(ByVal Value As String)
            If strMore6000Note <> Value Then
                strMore6000Note = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF20() As Decimal
        Get
            OF20 = cOF20
        End Get
        Set(ByVal Value As Decimal)
            ' Like every amount setter, this one compares before it stores. Repeated assignments
            ' of one value from a bound control therefore mark a loaded object as modified at most
            ' once.
            If cOF20 <> Value Then
                cOF20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF40() As Decimal
        Get
            OF40 = cOF40
        End Get
        Set(ByVal Value As Decimal)
            If cOF40 <> Value Then
                cOF40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF45() As Decimal
        Get
            OF45 = cOF45
        End Get
        Set(ByVal Value As Decimal)
            If cOF45 <> Value Then
                cOF45 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property KB20() As Decimal
        Get
            KB20 = cKB20
        End Get
        Set(ByVal Value As Decimal)
            If cKB20 <> Value Then
                cKB20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property KB40() As Decimal
        Get
            KB40 = cKB40
        End Get
        Set(ByVal Value As Decimal)
            If cKB40 <> Value Then
                cKB40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property KB45() As Decimal
        Get
            KB45 = cKB45
        End Get
        Set(ByVal Value As Decimal)
            If cKB45 <> Value Then
                cKB45 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property KBDisCount() As Decimal
        Get
            KBDisCount = cKBDisCount
        End Get
        Set(ByVal Value As Decimal)
            If cKBDisCount <> Value Then
                cKBDisCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property THC20() As Decimal
        Get
            THC20 = cTHC20
        End Get
        Set(ByVal Value As Decimal)
            If cTHC20 <> Value Then
                cTHC20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property THC40() As Decimal
        Get
            THC40 = cTHC40
        End Get
        Set(ByVal Value As Decimal)
            If cTHC40 <> Value Then
                cTHC40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property THC45() As Decimal
        Get
            THC45 = cTHC45
        End Get
        Set(ByVal Value As Decimal)
            If cTHC45 <> Value Then
                cTHC45 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BKF20() As Decimal
        Get
            BKF20 = cBKF20
        End Get
        Set(ByVal Value As Decimal)
            If cBKF20 <> Value Then
                cBKF20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BKF40() As Decimal
        Get
            BKF40 = cBKF40
        End Get
        Set(ByVal Value As Decimal)
            If cBKF40 <> Value Then
                cBKF40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BKF45() As Decimal
        Get
            BKF45 = cBKF45
        End Get
        Set(ByVal Value As Decimal)
            If cBKF45 <> Value Then
                cBKF45 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DOCFee() As Decimal
        Get
            DOCFee = cDOCFee
        End Get
        Set(ByVal Value As Decimal)
            If cDOCFee <> Value Then
                cDOCFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFNote() As String
        Get
            OFNote = strOFNote
        End Get
        Set(ByVal Value As String)
            ' OFNote follows the same compare-then-mark rule as the weight notes, and an empty
            ' string and Nothing count as equal here too.
            If strOFNote <> Value Then
                strOFNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DisChg20() As Decimal
        Get
            DisChg20 = cDisChg20
        End Get
        Set(ByVal Value As Decimal)
            If cDisChg20 <> Value Then
                cDisChg20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DisChg40() As Decimal
        Get
            DisChg40 = cDisChg40
        End Get
        Set(ByVal Value As Decimal)
            If cDisChg40 <> Value Then
                cDisChg40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DisChg40H() As Decimal
        Get
            DisChg40H = cDisChg40H
        End Get
        Set(ByVal Value As Decimal)
            If cDisChg40H <> Value Then
                cDisChg40H = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF20GP() As Decimal
        Get
            OF20GP = cOF20GP
        End Get
        Set(ByVal Value As Decimal)
            If cOF20GP <> Value Then
                cOF20GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF40GP() As Decimal
        Get
            OF40GP = cOF40GP
        End Get
        Set(ByVal Value As Decimal)
            If cOF40GP <> Value Then
                cOF40GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF40HQ() As Decimal
        Get
            OF40HQ = cOF40HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOF40HQ <> Value Then
                cOF40HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OF45HQ() As Decimal
        Get
            OF45HQ = cOF45HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOF45HQ <> Value Then
                cOF45HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFA20GP() As Decimal
        Get
            OFA20GP = cOFA20GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFA20GP <> Value Then
                cOFA20GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFA40GP() As Decimal
        Get
            OFA40GP = cOFA40GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFA40GP <> Value Then
                cOFA40GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFA40HQ() As Decimal
        Get
            OFA40HQ = cOFA40HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFA40HQ <> Value Then
                cOFA40HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFA45HQ() As Decimal
        Get
            OFA45HQ = cOFA45HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFA45HQ <> Value Then
                cOFA45HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFB20GP() As Decimal
        Get
            OFB20GP = cOFB20GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFB20GP <> Value Then
                cOFB20GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFB40GP() As Decimal
        Get
            OFB40GP = cOFB40GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFB40GP <> Value Then
                cOFB40GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFB40HQ() As Decimal
        Get
            OFB40HQ = cOFB40HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFB40HQ <> Value Then
                cOFB40HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFB45HQ() As Decimal
        Get
            OFB45HQ = cOFB45HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFB45HQ <> Value Then
                cOFB45HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFC20GP() As Decimal
        Get
            OFC20GP = cOFC20GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFC20GP <> Value Then
                cOFC20GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFC40GP() As Decimal
        Get
            OFC40GP = cOFC40GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFC40GP <> Value Then
                cOFC40GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFC40HQ() As Decimal
        Get
            OFC40HQ = cOFC40HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFC40HQ <> Value Then
                cOFC40HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFC45HQ() As Decimal

        Get
            OFC45HQ = cOFC45HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFC45HQ <> Value Then
                cOFC45HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFD20GP() As Decimal
        Get
            OFD20GP = cOFD20GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFD20GP <> Value Then
                cOFD20GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFD40GP() As Decimal
        Get
            OFD40GP = cOFD40GP
        End Get
        Set(ByVal Value As Decimal)
            If cOFD40GP <> Value Then
                cOFD40GP = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFD40HQ() As Decimal
        Get
            OFD40HQ = cOFD40HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFD40HQ <> Value Then
                cOFD40HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OFD45HQ() As Decimal
        Get
            OFD45HQ = cOFD45HQ
        End Get
        Set(ByVal Value As Decimal)
            If cOFD45HQ <> Value Then
                cOFD45HQ = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFTotal20() As Decimal
        Get
            LFTotal20 = cLFTotal20
        End Get
        Set(ByVal Value As Decimal)
            If cLFTotal20 <> Value Then
                cLFTotal20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFTotal40() As Decimal
        Get
            LFTotal40 = cLFTotal40
        End Get
        Set(ByVal Value As Decimal)
            If cLFTotal40 <> Value Then
                cLFTotal40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFBK20() As Decimal
        Get
            LFBK20 = cLFBK20
        End Get
        Set(ByVal Value As Decimal)
            If cLFBK20 <> Value Then
                cLFBK20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFBK40() As Decimal
        Get
            LFBK40 = cLFBK40
        End Get
        Set(ByVal Value As Decimal)
            If cLFBK40 <> Value Then
                cLFBK40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFTHC20() As Decimal
        Get
            LFTHC20 = cLFTHC20
        End Get
        Set(ByVal Value As Decimal)
            If cLFTHC20 <> Value Then
                cLFTHC20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFTHC40() As Decimal
        Get
            LFTHC40 = cLFTHC40
        End Get
        Set(ByVal Value As Decimal)
            If cLFTHC40 <> Value Then
                cLFTHC40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFSEC20() As Decimal
        Get
            LFSEC20 = cLFSEC20
        End Get
        Set(ByVal Value As Decimal)
            If cLFSEC20 <> Value Then
                cLFSEC20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFSEC40() As Decimal
        Get
            LFSEC40 = cLFSEC40
        End Get
        Set(ByVal Value As Decimal)
            If cLFSEC40 <> Value Then
                cLFSEC40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFCON20() As Decimal
        Get
            LFCON20 = cLFCON20
        End Get
        Set(ByVal Value As Decimal)
            If cLFCON20 <> Value Then
                cLFCON20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFCON40() As Decimal
        Get
            LFCON40 = cLFCON40
        End Get
        Set(ByVal Value As Decimal)
            If cLFCON40 <> Value Then
                cLFCON40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFECON() As Decimal
        Get
            LFECON = cLFECON
        End Get
        Set(ByVal Value As Decimal)
            If cLFECON <> Value Then
                cLFECON = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFEDI() As Decimal
        Get
            LFEDI = cLFEDI
        End Get
        Set(ByVal Value As Decimal)
            If cLFEDI <> Value Then
                cLFEDI = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LFDOC() As Decimal
        Get
            LFDOC = cLFDOC
        End Get
        Set(ByVal Value As Decimal)
            If cLFDOC <> Value Then
                cLFDOC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarF20() As Decimal
        Get
            CarF20 = cCarF20
        End Get
        Set(ByVal Value As Decimal)
            If cCarF20 <> Value Then
                cCarF20 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarF40() As Decimal
        Get
            CarF40 = cCarF40
        End Get
        Set(ByVal Value As Decimal)
            If cCarF40 <> Value Then
                cCarF40 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    ' 读取数据库的记录
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' 装载数据
        On Error GoTo L1

        ' When no key is given, the current record's key is used. If that is also -1, False is
        ' returned with no message and the data is left as it was. A key of 0 passes this check
        ' and is queried.
        If lKey < 0 Then lKey = lPriAirID
        ' Example: on a freshly built object, LoadFromDB() turns lKey -1 into lPriAirID, which is
        ' also -1, and returns False here before G_objService is touched.
        If lKey < 0 Then Return False

        ' Set before the connection check so that every exit below, except the success path,
        ' returns False.
        LoadFromDB = False

        ' If G_objService was never set, this call raises an error. On Error sends it to L1 like
        ' any other failure, so the object is cleared.
        If G_objService.DB_IsConnect() Then
            ' On success the requested key becomes the current key. This also happens when the
            ' object held a different record before.
            If LoadDataFromDB(lKey) Then
                lPriAirID = lKey
                LoadFromDB = True
            Else
                ' A missing row and a failed field read both arrive here. The clear at L1 then
                ' removes any values that a partly finished read had already written.
                GoTo L1
            End If
        Else
            ' The message is stored before the jump so that L1 can append any runtime error text
            ' after it.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the fields directly and not through the property setters, so the
        ' status must be set to Load here. Otherwise it would keep whatever it was before the
        ' load.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
        ' Only this exit returns True. Falling through into L1 would clear the data just loaded.
        Exit Function
' Every failure path lands here, including a missing row. ClearData then sets the status to New
' and the key to -1, so after a failed load the object holds empty values, not the previous
' record.
L1: ' 过程错误退出
        ' 清空相关信息
        Call ClearData(False)

        ' 记录错误
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The handler is reached both by GoTo and by runtime errors. ErrorToString adds the
        ' runtime error text only when one occurred.
        LoadFromDB = False

    End Function

    ' 复制另一条记录
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' LoadFromDB returns True on success, so the branch below runs when the source record was
        ' read.
        Dim bError As Boolean

        ' 处理主键
        If lKey < 0 Then
            ' With no argument the copy source is the record this object currently holds.
            lKey = lPriAirID
        End If
        ' False is returned without a message and without touching the data when neither the
        ' argument nor the current object supplies a key.
        If lKey < 0 Then
            ' Exit Function here leaves the function with the default False of a Boolean result.
            Exit Function
        End If

        ' 当前装载的数据
        If lKey = lPriAirID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad Then
            ' The shortcut applies only in Load status, where the values in memory match the
            ' stored row, so no query is needed. An object in Modify status with the same key
            ' takes the path below instead. LoadFromDB then replaces its unsaved edits with the
            ' stored values before the copy.
            lPriAirID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            ' The in-memory values stay as they are. Only the key and the status change, so the
            ' next save writes them as a new row.
            CopyFromDB = True
            Exit Function
        End If

        ' A failed load has already cleared the object through LoadFromDB, so a failed copy also
        ' leaves it empty and in New status.
        bError = LoadFromDB(lKey)

        ' 只要设置了对象编号为新编号就表示是新增加记录,状态设为新增
        If bError Then
            ' Key -1 and New status make the next SaveToDB insert the copied values as a new row.
            ' The source row is left untouched.
            lPriAirID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            ' A successful copy always leaves key -1 and New status. PriceID and every amount and
            ' note keep the source row's values until a setter changes them.
            CopyFromDB = True
            Exit Function
        End If

        ' 如果上边出错则返回值为False
        CopyFromDB = False

    End Function

    ' 保存记录
    Public Function SaveToDB() As Boolean
        ' strSQL receives either the insert or the update text. Only one statement builder runs
        ' per call, chosen by the Select Case below.
        Dim strSQL As String
        Dim strTmp As String

        ' 初始化
        strTmp = ""

        ' 保存数据
        On Error GoTo L1

        ' If G_objService is Nothing, this raises an error that is handled at L1. The data and the
        ' status stay as they were.
        If G_objService.DB_IsConnect() Then
            ' The status alone chooses the statement. It is set by the setters through
            ' ChangeObjStatus and by the load, copy, save and delete methods.
            Select Case lObjStatus

                ' Example trace: after ClearData and a few setters the status is still New, so
                ' this path runs. A returned key of 57 becomes lPriAirID and the status turns to
                ' Load, so a second SaveToDB with no edits returns True through the Load case and
                ' sends no statement.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

                    ' 新增记录
                    strSQL = GetInsertSQL()

                    ' DB_GetInsertID runs the insert and gives back the key the database assigned,
                    ' because PriAirID is not in the insert column list. Only a key above 0 counts
                    ' as success. On failure the status stays New, so a retry inserts again.
                    ' Unlike update and delete, the insert statement carries no access log
                    ' statement.
                    lPriAirID = G_objService.DB_GetInsertID(strSQL, False)

                    ' Any result that is not positive, 0 included, counts as failure, but
                    ' lPriAirID keeps that returned value rather than going back to -1.
                    If lPriAirID > 0 Then
                        ' Load status after the insert means later setter changes move the object
                        ' to Modify. The next save then updates this new row instead of inserting
                        ' another one.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        ' The message is stored before the jump, so L1 appends any runtime error
                        ' text behind it.
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                ' Reached after at least one setter changed a value on a loaded object, or after
                ' ObjStatus was set to Modify directly.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify

                    ' 修改记录
                    strSQL = GetUpdateSQL()

                    ' The update text already carries the access log statement, so the change and
                    ' its log entry are sent in one call.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' Back in Load status, a further SaveToDB without edits does nothing until
                        ' a setter marks another change.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
                        SaveToDB = True
                    Else
                        ' On a failed update the status stays Modify, so a retry builds and sends
                        ' the update again with any newer values.
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Load means nothing has changed since the last load or save. True is returned
                ' without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad

                    ' 当前正常状态
                    SaveToDB = True

                ' This branch is reached only when the status was set to None, or to a value
                ' outside the four handled ones, through the ObjStatus property.
                Case Else

                    ' 无法确定
                    strErrorMsg = "当前对象状态错误!"
                    ' No statement is built on this path, so the database is not contacted at all.
                    GoTo L1

            End Select
        Else
            ' The missing connection is reported without building any statement, and the status is
            ' left as it was.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The success paths leave here with True. L1 is reached only by GoTo or by a runtime
        ' error.
        Exit Function
' Unlike LoadFromDB, a failed save leaves the field values and the status untouched, so the caller
' can correct the data and call SaveToDB again.
L1:
        ' If GetInsertSQL or GetUpdateSQL raises an error, for example through G_objService, the
        ' handler adds only the runtime error text and no prefix message of its own.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' False is set here for every failure path, including runtime errors raised after SaveToDB
        ' had not yet been given a value.
        SaveToDB = False
    End Function

    ' 删除记录
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' strSQL holds the delete statement and its log statement together.
        Dim strSQL As String

        ' 删除记录
        On Error GoTo L1

        ' When no key is given, the current key is used. With no key at all, the method returns at
        ' once with a message and without contacting the database.
        If lKey < 0 Then lKey = lPriAirID
        ' Example: Delete() on a new object finds -1 twice and stops here with the key message,
        ' while Delete(0) passes this check and sends a delete for PriAirID 0.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Default result for all later exits. Only the successful delete branch sets True.
        Delete = False

        ' Without a connection no statement is sent, and the object keeps its data and status.
        If G_objService.DB_IsConnect() = True Then

            ' 删除数据
            strSQL = "Delete From PriceAir Where PriAirID= " & lKey
            ' The log entry uses lPriceID of the object in memory. When lKey names a different
            ' record than the loaded one, the logged price is the loaded one, not that of the
            ' deleted row.
            strSQL = strSQL & vbCrLf & GetAccLogSQL(G_objService, lPriceID, 7001, "删除", "", "", "", "", 0D, -1, "", "")
            ' The delete and its log entry go out in one text, so this method sees only one
            ' Boolean result for both.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' The status is set to New at once. ClearData below sets New again and also resets
                ' the keys and values.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

                Delete = True
            Else
                ' The message is stored before the jump so that L1 can add any runtime error text
                ' after it.
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            ' After a successful delete, the ClearData call below wipes this object, even when
            ' lKey named a record other than the one loaded.
            Delete = True
        Else
            ' Like the other failure paths, this one keeps the object's data, because only the
            ' success path reaches ClearData.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' 成功退出
        Call ClearData(False)
        ' Leaving here keeps the handler from appending to strErrorMsg after a successful delete.
        Exit Function
' On failure Delete keeps the False set above and the object keeps its data and status.
L1:
        ' Only the message grows here. Delete already holds the False set before the connection
        ' check.
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    ' 数据库操作
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' rsTmp stays Nothing until the query returns. The handler at L0 relies on this before it
        ' tries to close it.
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String

        ' Errors inside this function are handled at L0 and not in LoadFromDB, which sees only the
        ' False result and the message already added here.
        On Error GoTo L0

        ' 查询数据
        strSQL = "Select * From PriceAir Where PriAirID = " & lKey
        ' lKey is an Integer, so only a number is placed in the query text.
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Every field below is read from the single current row of this recordset. Since the query
        ' filters on PriAirID, at most the first matching row is used.
        With rsTmp

            ' A missing row returns False without setting any message. LoadFromDB then adds only
            ' the runtime error text, which is empty when no error occurred.
            If .EOF = True Then
                LoadDataFromDB = False
                ' The recordset is closed on this early exit too, so the empty result does not
                ' leave it open.
                .Close()
                Exit Function
            End If

            ' The result is set to True before any field is read. If a field read raises an error,
            ' the handler below sets False. Fields assigned up to that point stay filled until
            ' LoadFromDB clears them.
            LoadDataFromDB = True

            '基本信息
            lPriceID = G_objService.SB_MyVal(.Fields("PriceID").Value)
            ' The amounts are read straight into the fields, so reading them does not trigger
            ' ChangeObjStatus.
            cWeiMinCount = G_objService.SB_MyVal(.Fields("WeiMinCount").Value)
            ' SB_MyVal's result is assigned to Integer and Decimal fields with Option Strict Off.
            ' If it hands back a fractional value for lPriceID above, the implicit Integer
            ' conversion rounds halves to the even number, so 2.5 becomes 2.
            cWeiLess45Count = G_objService.SB_MyVal(.Fields("WeiLess45Count").Value)
            cWeiLess100Count = G_objService.SB_MyVal(.Fields("WeiLess100Count").Value)
            cWeiLess250Count = G_objService.SB_MyVal(.Fields("WeiLess250Count").Value)
            cWeiLess300Count = G_objService.SB_MyVal(.Fields("WeiLess300Count").Value)
            cWeiLess500Count = G_objService.SB_MyVal(.Fields("WeiLess500Count").Value)
            cWeiLess700Count = G_objService.SB_MyVal(.Fields("WeiLess700Count").Value)
            cWeiLess1000Count = G_objService.SB_MyVal(.Fields("WeiLess1000Count").Value)
            cWeiLess2000Count = G_objService.SB_MyVal(.Fields("WeiLess2000Count").Value)
            cWeiMore2000Count = G_objService.SB_MyVal(.Fields("WeiMore2000Count").Value)
            cWeiMore3000Count = G_objService.SB_MyVal(.Fields("WeiMore3000Count").Value)
            cWeiMore4000Count = G_objService.SB_MyVal(.Fields("WeiMore4000Count").Value)
            cWeiMore5000Count = G_objService.SB_MyVal(.Fields("WeiMore5000Count").Value)
            cWeiMore6000Count = G_objService.SB_MyVal(.Fields("WeiMore6000Count").Value)
            ' The reads follow the same field order as the declarations, which makes a column
            ' missing from the result set easy to locate. Such a column raises an error at its
            ' line and sends control to L0.
            cMinUp = G_objService.SB_MyVal(.Fields("MinUp").Value)
            cMinDown = G_objService.SB_MyVal(.Fields("MinDown").Value)
            cLess45Up = G_objService.SB_MyVal(.Fields("Less45Up").Value)
            cLess100Up = G_objService.SB_MyVal(.Fields("Less100Up").Value)
            cLess250Up = G_objService.SB_MyVal(.Fields("Less250Up").Value)
            cLess300Up = G_objService.SB_MyVal(.Fields("Less300Up").Value)
            cLess500Up = G_objService.SB_MyVal(.Fields("Less500Up").Value)
            cLess700Up = G_objService.SB_MyVal(.Fields("Less700Up").Value)
            cLess1000Up = G_objService.SB_MyVal(.Fields("Less1000Up").Value)
            cLess2000Up = G_objService.SB_MyVal(.Fields("Less2000Up").Value)
            cMore2000Up = G_objService.SB_MyVal(.Fields("More2000Up").Value)
            cMore3000Up = G_objService.SB_MyVal(.Fields("More3000Up").Value)
            cMore4000Up = G_objService.SB_MyVal(.Fields("More4000Up").Value)
            cMore5000Up = G_objService.SB_MyVal(.Fields("More5000Up").Value)
            cMore6000Up = G_objService.SB_MyVal(.Fields("More6000Up").Value)
            cLess45Down = G_objService.SB_MyVal(.Fields("Less45Down").Value)
            cLess100Down = G_objService.SB_MyVal(.Fields("Less100Down").Value)
            cLess250Down = G_objService.SB_MyVal(.Fields("Less250Down").Value)
            cLess300Down = G_objService.SB_MyVal(.Fields("Less300Down").Value)
            cLess500Down = G_objService.SB_MyVal(.Fields("Less500Down").Value)
            cLess700Down = G_objService.SB_MyVal(.Fields("Less700Down").Value)
            cLess1000Down = G_objService.SB_MyVal(.Fields("Less1000Down").Value)
            cLess2000Down = G_objService.SB_MyVal(.Fields("Less2000Down").Value)
            cMore2000Down = G_objService.SB_MyVal(.Fields("More2000Down").Value)
            cMore3000Down = G_objService.SB_MyVal(.Fields("More3000Down").Value)
            cMore4000Down = G_objService.SB_MyVal(.Fields("More4000Down").Value)
            cMore5000Down = G_objService.SB_MyVal(.Fields("More5000Down").Value)
            cMore6000Down = G_objService.SB_MyVal(.Fields("More6000Down").Value)
            ' The notes are read through SB_MyTrim and the amounts through SB_MyVal. The two kinds
            ' of column must keep these matching readers when columns are added.
            strMinNote = G_objService.SB_MyTrim(.Fields("MinNote").Value)
            ' The notes are read between More6000Down and OF20, the same place they take in the
            ' update and insert lists.
            strLess45Note = G_objService.SB_MyTrim(.Fields("Less45Note").Value)
            strLess100Note = G_objService.SB_MyTrim(.Fields("Less100Note").Value)
            strLess250Note = G_objService.SB_MyTrim(.Fields("Less250Note").Value)
            strLess300Note = G_objService.SB_MyTrim(.Fields("Less300Note").Value)
            strLess500Note = G_objService.SB_MyTrim(.Fields("Less500Note").Value)
            strLess700Note = G_objService.SB_MyTrim(.Fields("Less700Note").Value)
            strLess1000Note = G_objService.SB_MyTrim(.Fields("Less1000Note").Value)
            strLess2000Note = G_objService.SB_MyTrim(.Fields("Less2000Note").Value)
            strMore2000Note = G_objService.SB_MyTrim(.Fields("More2000Note").Value)
            strMore3000Note = G_objService.SB_MyTrim(.Fields("More3000Note").Value)
            strMore4000Note = G_objService.SB_MyTrim(.Fields("More4000Note").Value)
            strMore5000Note = G_objService.SB_MyTrim(.Fields("More5000Note").Value)
            strMore6000Note = G_objService.SB_MyTrim(.Fields("More6000Note").Value)
            ' From here on, the reads go back to SB_MyVal for the amounts. strOFNote is the one
            ' text column in between and uses SB_MyTrim.
            cOF20 = G_objService.SB_MyVal(.Fields("OF20").Value)
            cOF40 = G_objService.SB_MyVal(.Fields("OF40").Value)
            cOF45 = G_objService.SB_MyVal(.Fields("OF45").Value)
            cKB20 = G_objService.SB_MyVal(.Fields("KB20").Value)
            cKB40 = G_objService.SB_MyVal(.Fields("KB40").Value)
            cKB45 = G_objService.SB_MyVal(.Fields("KB45").Value)
            cKBDisCount = G_objService.SB_MyVal(.Fields("KBDisCount").Value)
            cTHC20 = G_objService.SB_MyVal(.Fields("THC20").Value)
            cTHC40 = G_objService.SB_MyVal(.Fields("THC40").Value)
            cTHC45 = G_objService.SB_MyVal(.Fields("THC45").Value)
            cBKF20 = G_objService.SB_MyVal(.Fields("BKF20").Value)
            cBKF40 = G_objService.SB_MyVal(.Fields("BKF40").Value)
            cBKF45 = G_objService.SB_MyVal(.Fields("BKF45").Value)
            cDOCFee = G_objService.SB_MyVal(.Fields("DOCFee").Value)
            strOFNote = G_objService.SB_MyTrim(.Fields("OFNote").Value)
            cDisChg20 = G_objService.SB_MyVal(.Fields("DisChg20").Value)
            cDisChg40 = G_objService.SB_MyVal(.Fields("DisChg40").Value)
            cDisChg40H = G_objService.SB_MyVal(.Fields("DisChg40H").Value)
            ' The twenty OF, OFA, OFB, OFC and OFD fields are read in one block, in the same
            ' suffix order as in both SQL builders.
            cOF20GP = G_objService.SB_MyVal(.Fields("OF20GP").Value)
            cOF40GP = G_objService.SB_MyVal(.Fields("OF40GP").Value)
            cOF40HQ = G_objService.SB_MyVal(.Fields("OF40HQ").Value)
            cOF45HQ = G_objService.SB_MyVal(.Fields("OF45HQ").Value)
            cOFA20GP = G_objService.SB_MyVal(.Fields("OFA20GP").Value)
            cOFA40GP = G_objService.SB_MyVal(.Fields("OFA40GP").Value)
            cOFA40HQ = G_objService.SB_MyVal(.Fields("OFA40HQ").Value)
            cOFA45HQ = G_objService.SB_MyVal(.Fields("OFA45HQ").Value)
            cOFB20GP = G_objService.SB_MyVal(.Fields("OFB20GP").Value)
            cOFB40GP = G_objService.SB_MyVal(.Fields("OFB40GP").Value)
            cOFB40HQ = G_objService.SB_MyVal(.Fields("OFB40HQ").Value)
            cOFB45HQ = G_objService.SB_MyVal(.Fields("OFB45HQ").Value)
            cOFC20GP = G_objService.SB_MyVal(.Fields("OFC20GP").Value)
            cOFC40GP = G_objService.SB_MyVal(.Fields("OFC40GP").Value)
            cOFC40HQ = G_objService.SB_MyVal(.Fields("OFC40HQ").Value)
            cOFC45HQ = G_objService.SB_MyVal(.Fields("OFC45HQ").Value)
            cOFD20GP = G_objService.SB_MyVal(.Fields("OFD20GP").Value)
            cOFD40GP = G_objService.SB_MyVal(.Fields("OFD40GP").Value)
            cOFD40HQ = G_objService.SB_MyVal(.Fields("OFD40HQ").Value)
            cOFD45HQ = G_objService.SB_MyVal(.Fields("OFD45HQ").Value)
            cLFTotal20 = G_objService.SB_MyVal(.Fields("LFTotal20").Value)
            cLFTotal40 = G_objService.SB_MyVal(.Fields("LFTotal40").Value)
            cLFBK20 = G_objService.SB_MyVal(.Fields("LFBK20").Value)
            cLFBK40 = G_objService.SB_MyVal(.Fields("LFBK40").Value)
            cLFTHC20 = G_objService.SB_MyVal(.Fields("LFTHC20").Value)
            cLFTHC40 = G_objService.SB_MyVal(.Fields("LFTHC40").Value)
            cLFSEC20 = G_objService.SB_MyVal(.Fields("LFSEC20").Value)
            cLFSEC40 = G_objService.SB_MyVal(.Fields("LFSEC40").Value)
            cLFCON20 = G_objService.SB_MyVal(.Fields("LFCON20").Value)
            cLFCON40 = G_objService.SB_MyVal(.Fields("LFCON40").Value)
            cLFECON = G_objService.SB_MyVal(.Fields("LFECON").Value)
            cLFEDI = G_objService.SB_MyVal(.Fields("LFEDI").Value)
            cLFDOC = G_objService.SB_MyVal(.Fields("LFDOC").Value)
            ' The two CarF columns are the last reads. A column added to the table would be read
            ' after them here, and in the same position in the other lists.
            cCarF20 = G_objService.SB_MyVal(.Fields("CarF20").Value)
            cCarF40 = G_objService.SB_MyVal(.Fields("CarF40").Value)


        End With
        ' The recordset is closed only after every field has been read. An error before this line
        ' leaves it open for the handler at L0 to close.
        rsTmp.Close()

        ' This exit skips L0, so a successful read adds nothing to strErrorMsg and keeps the True
        ' set before the reads.
        Exit Function
' Reached when the query or any field read raises an error, for example a column name that is
' missing from the result set.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' AndAlso stops before State is read when the query itself failed and rsTmp is still
        ' Nothing. The check on State closes only a recordset that is still open.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then
            rsTmp.Close()
        End If

    End Function

    ''' <summary>
    ''' A column added to the table has to be added here, in GetInsertSQL (both lists), in
    ''' LoadDataFromDB, in ClearData and as a property, or the copies drift apart. Decimal values
    ''' are turned into text by the &amp; operator with the current culture. The statement therefore
    ''' needs a culture whose decimal separator is a period: 12.5 must come out as 12.5, not as
    ''' 12,5.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' The whole statement is built by repeated string concatenation into this one variable,
        ' and it is returned unchanged at the end.
        Dim strSQL As String

        ' Example: for a loaded row with PriceID 12 and WeiMinCount 45.50, the text begins Update
        ' PriceAir Set PriceID=12,WeiMinCount=45.50, and ends with the Where clause followed, on a
        ' new line, by the log statement.
        strSQL = "Update PriceAir Set "
        ' In the update the column order does not matter, but every column in the insert and load
        ' must also appear here, or an update silently leaves that column at its old value.
        strSQL = strSQL & "PriceID=" & lPriceID & ","
        ' Every amount is written without quotes, so the text after the equals sign is the
        ' Decimal's own string form, negative sign included.
        strSQL = strSQL & "WeiMinCount=" & cWeiMinCount & ","
        strSQL = strSQL & "WeiLess45Count=" & cWeiLess45Count & ","
        strSQL = strSQL & "WeiLess100Count=" & cWeiLess100Count & ","
        strSQL = strSQL & "WeiLess250Count=" & cWeiLess250Count & ","
        strSQL = strSQL & "WeiLess300Count=" & cWeiLess300Count & ","
        strSQL = strSQL & "WeiLess500Count=" & cWeiLess500Count & ","
        strSQL = strSQL & "WeiLess700Count=" & cWeiLess700Count & ","
        strSQL = strSQL & "WeiLess1000Count=" & cWeiLess1000Count & ","
        strSQL = strSQL & "WeiLess2000Count=" & cWeiLess2000Count & ","
        strSQL = strSQL & "WeiMore2000Count=" & cWeiMore2000Count & ","
        strSQL = strSQL & "WeiMore3000Count=" & cWeiMore3000Count & ","
        strSQL = strSQL & "WeiMore4000Count=" & cWeiMore4000Count & ","
        strSQL = strSQL & "WeiMore5000Count=" & cWeiMore5000Count & ","
        strSQL = strSQL & "WeiMore6000Count=" & cWeiMore6000Count & ","
        ' MinUp and MinDown are written next to each other here, as in the insert, load and clear
        ' lists.
        strSQL = strSQL & "MinUp=" & cMinUp & ","
        strSQL = strSQL & "MinDown=" & cMinDown & ","
        strSQL = strSQL & "Less45Up=" & cLess45Up & ","
        strSQL = strSQL & "Less100Up=" & cLess100Up & ","
        strSQL = strSQL & "Less250Up=" & cLess250Up & ","
        strSQL = strSQL & "Less300Up=" & cLess300Up & ","
        strSQL = strSQL & "Less500Up=" & cLess500Up & ","
        strSQL = strSQL & "Less700Up=" & cLess700Up & ","
        strSQL = strSQL & "Less1000Up=" & cLess1000Up & ","
        strSQL = strSQL & "Less2000Up=" & cLess2000Up & ","
        strSQL = strSQL & "More2000Up=" & cMore2000Up & ","
        strSQL = strSQL & "More3000Up=" & cMore3000Up & ","
        strSQL = strSQL & "More4000Up=" & cMore4000Up & ","
        strSQL = strSQL & "More5000Up=" & cMore5000Up & ","
        strSQL = strSQL & "More6000Up=" & cMore6000Up & ","
        ' The Down group follows the last Up column, the same order LoadDataFromDB reads them in.
        strSQL = strSQL & "Less45Down=" & cLess45Down & ","
        strSQL = strSQL & "Less100Down=" & cLess100Down & ","
        strSQL = strSQL & "Less250Down=" & cLess250Down & ","
        strSQL = strSQL & "Less300Down=" & cLess300Down & ","
        strSQL = strSQL & "Less500Down=" & cLess500Down & ","
        strSQL = strSQL & "Less700Down=" & cLess700Down & ","
        strSQL = strSQL & "Less1000Down=" & cLess1000Down & ","
        strSQL = strSQL & "Less2000Down=" & cLess2000Down & ","
        strSQL = strSQL & "More2000Down=" & cMore2000Down & ","
        strSQL = strSQL & "More3000Down=" & cMore3000Down & ","
        strSQL = strSQL & "More4000Down=" & cMore4000Down & ","
        strSQL = strSQL & "More5000Down=" & cMore5000Down & ","
        strSQL = strSQL & "More6000Down=" & cMore6000Down & ","
        ' The notes are the only text columns. Each one is wrapped in single quotes, while the
        ' amounts are written without quotes.
        strSQL = strSQL & "MinNote='" & G_objService.SB_FormatSQLString(strMinNote) & "',"
        ' Each note goes through SB_FormatSQLString before it is placed between the quotes, and
        ' the raw field is never written directly.
        strSQL = strSQL & "Less45Note='" & G_objService.SB_FormatSQLString(strLess45Note) & "',"
        strSQL = strSQL & "Less100Note='" & G_objService.SB_FormatSQLString(strLess100Note) & "',"
        strSQL = strSQL & "Less250Note='" & G_objService.SB_FormatSQLString(strLess250Note) & "',"
        strSQL = strSQL & "Less300Note='" & G_objService.SB_FormatSQLString(strLess300Note) & "',"
        strSQL = strSQL & "Less500Note='" & G_objService.SB_FormatSQLString(strLess500Note) & "',"
        strSQL = strSQL & "Less700Note='" & G_objService.SB_FormatSQLString(strLess700Note) & "',"
        strSQL = strSQL & "Less1000Note='" & G_objService.SB_FormatSQLString(strLess1000Note) & "',"
        strSQL = strSQL & "Less2000Note='" & G_objService.SB_FormatSQLString(strLess2000Note) & "',"
        strSQL = strSQL & "More2000Note='" & G_objService.SB_FormatSQLString(strMore2000Note) & "',"
        strSQL = strSQL & "More3000Note='" & G_objService.SB_FormatSQLString(strMore3000Note) & "',"
        strSQL = strSQL & "More4000Note='" & G_objService.SB_FormatSQLString(strMore4000Note) & "',"
        strSQL = strSQL & "More5000Note='" & G_objService.SB_FormatSQLString(strMore5000Note) & "',"
        strSQL = strSQL & "More6000Note='" & G_objService.SB_FormatSQLString(strMore6000Note) & "',"
        ' The fourteen amounts from OF20 to DOCFee come right after the last note.
        strSQL = strSQL & "OF20=" & cOF20 & ","
        strSQL = strSQL & "OF40=" & cOF40 & ","
        strSQL = strSQL & "OF45=" & cOF45 & ","
        strSQL = strSQL & "KB20=" & cKB20 & ","
        strSQL = strSQL & "KB40=" & cKB40 & ","
        strSQL = strSQL & "KB45=" & cKB45 & ","
        strSQL = strSQL & "KBDisCount=" & cKBDisCount & ","
        strSQL = strSQL & "THC20=" & cTHC20 & ","
        strSQL = strSQL & "THC40=" & cTHC40 & ","
        strSQL = strSQL & "THC45=" & cTHC45 & ","
        strSQL = strSQL & "BKF20=" & cBKF20 & ","
        strSQL = strSQL & "BKF40=" & cBKF40 & ","
        strSQL = strSQL & "BKF45=" & cBKF45 & ","
        strSQL = strSQL & "DOCFee=" & cDOCFee & ","
        ' OFNote is the last text column in the update and takes the same quoting and
        ' SB_FormatSQLString call as the fourteen notes above.
        strSQL = strSQL & "OFNote='" & G_objService.SB_FormatSQLString(strOFNote) & "',"
        strSQL = strSQL & "DisChg20=" & cDisChg20 & ","
        strSQL = strSQL & "DisChg40=" & cDisChg40 & ","
        strSQL = strSQL & "DisChg40H=" & cDisChg40H & ","
        ' The twenty OF, OFA, OFB, OFC and OFD assignments keep the suffix order 20GP, 40GP, 40HQ,
        ' 45HQ for each prefix.
        strSQL = strSQL & "OF20GP=" & cOF20GP & ","
        strSQL = strSQL & "OF40GP=" & cOF40GP & ","
        strSQL = strSQL & "OF40HQ=" & cOF40HQ & ","
        strSQL = strSQL & "OF45HQ=" & cOF45HQ & ","
        strSQL = strSQL & "OFA20GP=" & cOFA20GP & ","
        strSQL = strSQL & "OFA40GP=" & cOFA40GP & ","
        strSQL = strSQL & "OFA40HQ=" & cOFA40HQ & ","
        strSQL = strSQL & "OFA45HQ=" & cOFA45HQ & ","
        strSQL = strSQL & "OFB20GP=" & cOFB20GP & ","
        strSQL = strSQL & "OFB40GP=" & cOFB40GP & ","
        strSQL = strSQL & "OFB40HQ=" & cOFB40HQ & ","
        strSQL = strSQL & "OFB45HQ=" & cOFB45HQ & ","
        strSQL = strSQL & "OFC20GP=" & cOFC20GP & ","
        strSQL = strSQL & "OFC40GP=" & cOFC40GP & ","
        strSQL = strSQL & "OFC40HQ=" & cOFC40HQ & ","
        strSQL = strSQL & "OFC45HQ=" & cOFC45HQ & ","
        strSQL = strSQL & "OFD20GP=" & cOFD20GP & ","
        strSQL = strSQL & "OFD40GP=" & cOFD40GP & ","
        strSQL = strSQL & "OFD40HQ=" & cOFD40HQ & ","
        strSQL = strSQL & "OFD45HQ=" & cOFD45HQ & ","
        ' The thirteen LF columns come next, followed by the two CarF columns that close the Set
        ' list.
        strSQL = strSQL & "LFTotal20=" & cLFTotal20 & ","
        strSQL = strSQL & "LFTotal40=" & cLFTotal40 & ","
        strSQL = strSQL & "LFBK20=" & cLFBK20 & ","
        strSQL = strSQL & "LFBK40=" & cLFBK40 & ","
        strSQL = strSQL & "LFTHC20=" & cLFTHC20 & ","
        strSQL = strSQL & "LFTHC40=" & cLFTHC40 & ","
        strSQL = strSQL & "LFSEC20=" & cLFSEC20 & ","
        strSQL = strSQL & "LFSEC40=" & cLFSEC40 & ","
        strSQL = strSQL & "LFCON20=" & cLFCON20 & ","
        strSQL = strSQL & "LFCON40=" & cLFCON40 & ","
        strSQL = strSQL & "LFECON=" & cLFECON & ","
        strSQL = strSQL & "LFEDI=" & cLFEDI & ","
        strSQL = strSQL & "LFDOC=" & cLFDOC & ","
        strSQL = strSQL & "CarF20=" & cCarF20 & ","
        ' The last column carries no trailing comma. A column added after it must add the comma to
        ' this line.
        strSQL = strSQL & "CarF40=" & cCarF40 & ""
        ' A Modify status normally comes only from Load, so lPriAirID holds the loaded row's key
        ' here unless it was changed through the PriAirID property.
        strSQL = strSQL & " Where PriAirID=" & lPriAirID
        ' The access log statement goes in the same text on a new line, so one DB_ExecUpdateSQL
        ' call sends both statements. It logs lPriceID with code 7000, where Delete uses 7001.
        strSQL = strSQL & vbCrLf & GetAccLogSQL(G_objService, lPriceID, 7000, "修改", "", "", "", "", 0D, -1, "", "")
        ' The returned text holds two statements separated by vbCrLf. SaveToDB sends them together
        ' in one DB_ExecUpdateSQL call.
        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' The field list and the value list are built separately and pair up only by position, so both
    ''' must keep the same order and count. If one entry is out of step, values land in the wrong
    ''' columns, with no error when the types agree. For example, swapping the MinUp and MinDown
    ''' entries in only one list stores each amount in the other's column.
    ''' </summary>
    Private Function GetInsertSQL() As String
        ' strFDS collects the column names and strVLS the values. They are joined into strSQL only
        ' at the end.
        Dim strSQL As String
        Dim strFDS As String
        Dim strVLS As String

        ' 设置字段
        strFDS = "Insert Into PriceAir ("
        ' The column list starts with PriceID and holds 110 names, matched one for one by the 110
        ' values built below.
        strFDS = strFDS & "PriceID,"
        strFDS = strFDS & "WeiMinCount,"
        strFDS = strFDS & "WeiLess45Count,"
        strFDS = strFDS & "WeiLess100Count,"
        strFDS = strFDS & "WeiLess250Count,"
        strFDS = strFDS & "WeiLess300Count,"
        strFDS = strFDS & "WeiLess500Count,"
        strFDS = strFDS & "WeiLess700Count,"
        strFDS = strFDS & "WeiLess1000Count,"
        strFDS = strFDS & "WeiLess2000Count,"
        strFDS = strFDS & "WeiMore2000Count,"
        strFDS = strFDS & "WeiMore3000Count,"
        strFDS = strFDS & "WeiMore4000Count,"
        strFDS = strFDS & "WeiMore5000Count,"
        strFDS = strFDS & "WeiMore6000Count,"
        ' MinUp and MinDown come directly after the weight columns here, as in the value list.
        strFDS = strFDS & "MinUp,"
        strFDS = strFDS & "MinDown,"
        strFDS = strFDS & "Less45Up,"
        strFDS = strFDS & "Less100Up,"
        strFDS = strFDS & "Less250Up,"
        strFDS = strFDS & "Less300Up,"
        strFDS = strFDS & "Less500Up,"
        strFDS = strFDS & "Less700Up,"
        strFDS = strFDS & "Less1000Up,"
        strFDS = strFDS & "Less2000Up,"
        strFDS = strFDS & "More2000Up,"
        strFDS = strFDS & "More3000Up,"
        strFDS = strFDS & "More4000Up,"
        strFDS = strFDS & "More5000Up,"
        strFDS = strFDS & "More6000Up,"
        strFDS = strFDS & "Less45Down,"
        strFDS = strFDS & "Less100Down,"
        strFDS = strFDS & "Less250Down,"
        strFDS = strFDS & "Less300Down,"
        strFDS = strFDS & "Less500Down,"
        strFDS = strFDS & "Less700Down,"
        strFDS = strFDS & "Less1000Down,"
        strFDS = strFDS & "Less2000Down,"
        strFDS = strFDS & "More2000Down,"
        strFDS = strFDS & "More3000Down,"
        strFDS = strFDS & "More4000Down,"
        strFDS = strFDS & "More5000Down,"
        strFDS = strFDS & "More6000Down,"
        ' The fourteen note columns sit between More6000Down and OF20, and the value list quotes
        ' them in the same place.
        strFDS = strFDS & "MinNote,"
        strFDS = strFDS & "Less45Note,"
        strFDS = strFDS & "Less100Note,"
        strFDS = strFDS & "Less250Note,"
        strFDS = strFDS & "Less300Note,"
        strFDS = strFDS & "Less500Note,"
        strFDS = strFDS & "Less700Note,"
        strFDS = strFDS & "Less1000Note,"
        strFDS = strFDS & "Less2000Note,"
        strFDS = strFDS & "More2000Note,"
        strFDS = strFDS & "More3000Note,"
        strFDS = strFDS & "More4000Note,"
        strFDS = strFDS & "More5000Note,"
        strFDS = strFDS & "More6000Note,"
        strFDS = strFDS & "OF20,"
        strFDS = strFDS & "OF40,"
        strFDS = strFDS & "OF45,"
        strFDS = strFDS & "KB20,"
        strFDS = strFDS & "KB40,"
        strFDS = strFDS & "KB45,"
        strFDS = strFDS & "KBDisCount,"
        strFDS = strFDS & "THC20,"
        strFDS = strFDS & "THC40,"
        strFDS = strFDS & "THC45,"
        strFDS = strFDS & "BKF20,"
        strFDS = strFDS & "BKF40,"
        strFDS = strFDS & "BKF45,"
        strFDS = strFDS & "DOCFee,"
        ' OFNote is the only text column after the weight notes, so it is the only quoted value
        ' among the later entries.
        strFDS = strFDS & "OFNote,"
        strFDS = strFDS & "DisChg20,"
        strFDS = strFDS & "DisChg40,"
        strFDS = strFDS & "DisChg40H,"
        strFDS = strFDS & "OF20GP,"
        strFDS = strFDS & "OF40GP,"
        strFDS = strFDS & "OF40HQ,"
        strFDS = strFDS & "OF45HQ,"
        strFDS = strFDS & "OFA20GP,"
        strFDS = strFDS & "OFA40GP,"
        strFDS = strFDS & "OFA40HQ,"
        strFDS = strFDS & "OFA45HQ,"
        strFDS = strFDS & "OFB20GP,"
        strFDS = strFDS & "OFB40GP,"
        strFDS = strFDS & "OFB40HQ,"
        strFDS = strFDS & "OFB45HQ,"
        strFDS = strFDS & "OFC20GP,"
        strFDS = strFDS & "OFC40GP,"
        strFDS = strFDS & "OFC40HQ,"
        strFDS = strFDS & "OFC45HQ,"
        strFDS = strFDS & "OFD20GP,"
        strFDS = strFDS & "OFD40GP,"
        strFDS = strFDS & "OFD40HQ,"
        strFDS = strFDS & "OFD45HQ,"
        strFDS = strFDS & "LFTotal20,"
        strFDS = strFDS & "LFTotal40,"
        strFDS = strFDS & "LFBK20,"
        strFDS = strFDS & "LFBK40,"
        strFDS = strFDS & "LFTHC20,"
        strFDS = strFDS & "LFTHC40,"
        strFDS = strFDS & "LFSEC20,"
        strFDS = strFDS & "LFSEC40,"
        strFDS = strFDS & "LFCON20,"
        strFDS = strFDS & "LFCON40,"
        strFDS = strFDS & "LFECON,"
        strFDS = strFDS & "LFEDI,"
        strFDS = strFDS & "LFDOC,"
        strFDS = strFDS & "CarF20,"
        ' The last column name ends the list without a comma, and the next line closes the list
        ' and opens Values.
        strFDS = strFDS & "CarF40"
        ' After this line strFDS ends with Values(, so strVLS must begin directly with the first
        ' value and no separator.
        strFDS = strFDS & ") Values("

        ' 设置值
        strVLS = ""
        ' The first value must match the first column name above, PriceID. The -1 left by
        ' ClearData is inserted as it is when PriceID was never set.
        strVLS = strVLS & lPriceID & ","
        ' The amounts follow in the same order as the column names, with one comma after each
        ' value, like in the column list.
        strVLS = strVLS & cWeiMinCount & ","
        strVLS = strVLS & cWeiLess45Count & ","
        strVLS = strVLS & cWeiLess100Count & ","
        strVLS = strVLS & cWeiLess250Count & ","
        strVLS = strVLS & cWeiLess300Count & ","
        strVLS = strVLS & cWeiLess500Count & ","
        strVLS = strVLS & cWeiLess700Count & ","
        strVLS = strVLS & cWeiLess1000Count & ","
        strVLS = strVLS & cWeiLess2000Count & ","
        strVLS = strVLS & cWeiMore2000Count & ","
        strVLS = strVLS & cWeiMore3000Count & ","
        strVLS = strVLS & cWeiMore4000Count & ","
        strVLS = strVLS & cWeiMore5000Count & ","
        strVLS = strVLS & cWeiMore6000Count & ","
        ' The MinUp and MinDown values sit at the same positions as their column names above.
        strVLS = strVLS & cMinUp & ","
        strVLS = strVLS & cMinDown & ","
        strVLS = strVLS & cLess45Up & ","
        strVLS = strVLS & cLess100Up & ","
        strVLS = strVLS & cLess250Up & ","
        strVLS = strVLS & cLess300Up & ","
        strVLS = strVLS & cLess500Up & ","
        strVLS = strVLS & cLess700Up & ","
        strVLS = strVLS & cLess1000Up & ","
        strVLS = strVLS & cLess2000Up & ","
        strVLS = strVLS & cMore2000Up & ","
        strVLS = strVLS & cMore3000Up & ","
        strVLS = strVLS & cMore4000Up & ","
        strVLS = strVLS & cMore5000Up & ","
        strVLS = strVLS & cMore6000Up & ","
        strVLS = strVLS & cLess45Down & ","
        strVLS = strVLS & cLess100Down & ","
        strVLS = strVLS & cLess250Down & ","
        strVLS = strVLS & cLess300Down & ","
        strVLS = strVLS & cLess500Down & ","
        strVLS = strVLS & cLess700Down & ","
        strVLS = strVLS & cLess1000Down & ","
        strVLS = strVLS & cLess2000Down & ","
        strVLS = strVLS & cMore2000Down & ","
        strVLS = strVLS & cMore3000Down & ","
        strVLS = strVLS & cMore4000Down & ","
        strVLS = strVLS & cMore5000Down & ","
        strVLS = strVLS & cMore6000Down & ","
        ' The notes sit in the same position here as in the column list, between More6000Down and
        ' OF20, each wrapped in single quotes.
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strMinNote) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess45Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess100Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess250Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess300Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess500Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess700Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess1000Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strLess2000Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strMore2000Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strMore3000Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strMore4000Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strMore5000Note) & "',"
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strMore6000Note) & "',"
        ' The OF20 to DOCFee amounts follow the notes, as their names do in the column list.
        strVLS = strVLS & cOF20 & ","
        strVLS = strVLS & cOF40 & ","
        strVLS = strVLS & cOF45 & ","
        strVLS = strVLS & cKB20 & ","
        strVLS = strVLS & cKB40 & ","
        strVLS = strVLS & cKB45 & ","
        strVLS = strVLS & cKBDisCount & ","
        strVLS = strVLS & cTHC20 & ","
        strVLS = strVLS & cTHC40 & ","
        strVLS = strVLS & cTHC45 & ","
        strVLS = strVLS & cBKF20 & ","
        strVLS = strVLS & cBKF40 & ","
        strVLS = strVLS & cBKF45 & ","
        strVLS = strVLS & cDOCFee & ","
        ' This quoted value must stay between DOCFee and DisChg20 to match OFNote's position among
        ' the column names.
        strVLS = strVLS & "'" & G_objService.SB_FormatSQLString(strOFNote) & "',"
        strVLS = strVLS & cDisChg20 & ","
        strVLS = strVLS & cDisChg40 & ","
        strVLS = strVLS & cDisChg40H & ","
        strVLS = strVLS & cOF20GP & ","
        strVLS = strVLS & cOF40GP & ","
        strVLS = strVLS & cOF40HQ & ","
        strVLS = strVLS & cOF45HQ & ","
        strVLS = strVLS & cOFA20GP & ","
        strVLS = strVLS & cOFA40GP & ","
        strVLS = strVLS & cOFA40HQ & ","
        strVLS = strVLS & cOFA45HQ & ","
        strVLS = strVLS & cOFB20GP & ","
        strVLS = strVLS & cOFB40GP & ","
        strVLS = strVLS & cOFB40HQ & ","
        strVLS = strVLS & cOFB45HQ & ","
        strVLS = strVLS & cOFC20GP & ","
        strVLS = strVLS & cOFC40GP & ","
        strVLS = strVLS & cOFC40HQ & ","
        strVLS = strVLS & cOFC45HQ & ","
        strVLS = strVLS & cOFD20GP & ","
        strVLS = strVLS & cOFD40GP & ","
        strVLS = strVLS & cOFD40HQ & ","
        strVLS = strVLS & cOFD45HQ & ","
        strVLS = strVLS & cLFTotal20 & ","
        strVLS = strVLS & cLFTotal40 & ","
        strVLS = strVLS & cLFBK20 & ","
        strVLS = strVLS & cLFBK40 & ","
        strVLS = strVLS & cLFTHC20 & ","
        strVLS = strVLS & cLFTHC40 & ","
        strVLS = strVLS & cLFSEC20 & ","
        strVLS = strVLS & cLFSEC40 & ","
        strVLS = strVLS & cLFCON20 & ","
        strVLS = strVLS & cLFCON40 & ","
        strVLS = strVLS & cLFECON & ","
        strVLS = strVLS & cLFEDI & ","
        strVLS = strVLS & cLFDOC & ","
        strVLS = strVLS & cCarF20 & ","
        ' The last value carries no trailing comma so that the closing bracket follows directly.
        strVLS = strVLS & cCarF40 & ""
        ' The closing bracket ends the Values list. No statement follows, so the insert text is a
        ' single statement.
        strVLS = strVLS & ")"

        ' 返回
        strSQL = strFDS & strVLS
        ' Example: for an object just cleared, the text begins Insert Into PriceAir
        ' (PriceID,WeiMinCount, and its values begin -1,0,0, with each note written as two single
        ' quotes.
        GetInsertSQL = strSQL

    End Function

    ' 清除对象数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' New status together with key -1 makes the next SaveToDB insert a new row from whatever
        ' values are set afterwards.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        ' The key reset keeps a later save from targeting the row this object held before the
        ' clear.
        lPriAirID = -1

        '基本信息
        lPriceID = -1
        ' Amounts go to 0 and notes to an empty string, so a save right after ClearData writes
        ' zeros, empty quoted notes and PriceID -1.
        cWeiMinCount = 0
        cWeiLess45Count = 0
        cWeiLess100Count = 0
        cWeiLess250Count = 0
        cWeiLess300Count = 0
        cWeiLess500Count = 0
        cWeiLess700Count = 0
        cWeiLess1000Count = 0
        cWeiLess2000Count = 0
        cWeiMore2000Count = 0
        cWeiMore3000Count = 0
        cWeiMore4000Count = 0
        cWeiMore5000Count = 0
        cWeiMore6000Count = 0
        cMinUp = 0
        cMinDown = 0
        cLess45Up = 0
        cLess100Up = 0
        cLess250Up = 0
        cLess300Up = 0
        cLess500Up = 0
        cLess700Up = 0
        cLess1000Up = 0
        cLess2000Up = 0
        cMore2000Up = 0
        cMore3000Up = 0
        cMore4000Up = 0
        cMore5000Up = 0
        cMore6000Up = 0
        cLess45Down = 0
        cLess100Down = 0
        cLess250Down = 0
        cLess300Down = 0
        cLess500Down = 0
        cLess700Down = 0
        cLess1000Down = 0
        cLess2000Down = 0
        cMore2000Down = 0
        cMore3000Down = 0
        cMore4000Down = 0
        cMore5000Down = 0
        cMore6000Down = 0
        ' Notes become empty strings rather than Nothing, so the note setters compare against an
        ' empty string from the start.
        strMinNote = ""
        strLess45Note = ""
        strLess100Note = ""
        strLess250Note = ""
        strLess300Note = ""
        strLess500Note = ""
        strLess700Note = ""
        strLess1000Note = ""
        strLess2000Note = ""
        strMore2000Note = ""
        strMore3000Note = ""
        strMore4000Note = ""
        strMore5000Note = ""
        strMore6000Note = ""
        ' The remaining amounts are zeroed in the same order as the declarations, which helps to
        ' spot a column added in one list and missing here.
        cOF20 = 0
        cOF40 = 0
        cOF45 = 0
        cKB20 = 0
        cKB40 = 0
        cKB45 = 0
        cKBDisCount = 0
        cTHC20 = 0
        cTHC40 = 0
        cTHC45 = 0
        cBKF20 = 0
        cBKF40 = 0
        cBKF45 = 0
        cDOCFee = 0
        ' strOFNote is cleared along with the other notes, in its usual place between cDOCFee and
        ' cDisChg20.
        strOFNote = ""
        cDisChg20 = 0
        cDisChg40 = 0
        cDisChg40H = 0
        cOF20GP = 0
        cOF40GP = 0
        cOF40HQ = 0
        cOF45HQ = 0
        cOFA20GP = 0
        cOFA40GP = 0
        cOFA40HQ = 0
        cOFA45HQ = 0
        cOFB20GP = 0
        cOFB40GP = 0
        cOFB40HQ = 0
        cOFB45HQ = 0
        cOFC20GP = 0
        cOFC40GP = 0
        cOFC40HQ = 0
        cOFC45HQ = 0
        cOFD20GP = 0
        cOFD40GP = 0
        cOFD40HQ = 0
        cOFD45HQ = 0
        cLFTotal20 = 0
        cLFTotal40 = 0
        cLFBK20 = 0
        cLFBK40 = 0
        cLFTHC20 = 0
        cLFTHC40 = 0
        cLFSEC20 = 0
        cLFSEC40 = 0
        cLFCON20 = 0
        cLFCON40 = 0
        cLFECON = 0
        cLFEDI = 0
        cLFDOC = 0
        cCarF20 = 0
        ' strErrorMsg and G_objService are left alone, so earlier messages and the stored service
        ' remain after a clear.
        cCarF40 = 0

    End Sub

    ' 默认的初始化
    Private Sub SetDefaultNew()

        ' 清空相关信息
        Call ClearData()

    End Sub

    ' 修改当前对象状态
    Private Sub ChangeObjStatus()

        ' 保存当前对象状态，用于修改时
        Select Case lObjStatus

            ' None and New fall through unchanged, so editing a fresh or copied object keeps it
            ' New and SaveToDB inserts it. Only a loaded object becomes Modify, and Modify stays
            ' Modify.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNone ' 无装载记录

            ' A New object stays New. Edits made after ClearData or CopyFromDB therefore still
            ' lead to an insert.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew ' 增加新记录状态

            ' The first real change to a loaded record marks it for update. Later changes find it
            ' already in Modify and leave it there.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad

                ' This is the only place where a setter changes the status. Load status is
                ' therefore the only one that a value change moves.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify

            ' Modify stays Modify, so several edits still lead to one update on the next save.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify

        End Select

    End Sub
End Class
