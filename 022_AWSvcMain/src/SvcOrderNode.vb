' Maps one SvcOrderNode table row, keyed by OrderNodeID, to an object and tracks whether that
' object still matches the database. The object holds two bill IDs and four fields for each of ten
' numbered nodes. The constructor and ClearData start it in New status, and LoadFromDB reads a row
' through the private LoadDataFromDB and marks it Finish. Any setter that really changes a data
' value moves Finish to Modified through ChangeObjStatus, and SaveToDB then sends GetInsertSQL for
' New or GetUpdateSQL for Modified and returns to Finish. CopyFromDB turns a loaded object back
' into New so the next save inserts a second row, and Delete removes the row and clears the
' object. All database work goes through G_objService, and the database methods report failure by
' returning False, most of them also appending text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
''' <summary>
''' Column names are spelled out separately in LoadDataFromDB, GetUpdateSQL and GetInsertSQL, so
''' adding or renaming a column means changing all three, plus ClearData and the matching field and
''' property.
''' </summary>
Public Class SvcOrderNode
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Modified updates, Finish writes nothing and any other value
    ''' fails. Within the class only the loaders, SaveToDB, CopyFromDB, Delete, ClearData,
    ''' ChangeObjStatus and the ObjStatus setter change it.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants ' 对象的状态
    ''' <summary>
    ''' Failures append to this text and nothing in the class empties it, ClearData included, so
    ''' after several failed calls it holds all their messages in order until a caller assigns it.
    ''' </summary>
    Private strErrorMsg As String ' 错误信息
    ''' <summary>
    ''' Database key of the row, with -1 meaning no row yet. LoadDataFromDB sets it from the row and
    ''' SaveToDB sets it from DB_GetInsertID. CopyFromDB and ClearData put it back to -1, and
    ''' GetInsertSQL leaves it out.
    ''' </summary>
    Private lOrderNodeID As Integer
    ''' <summary>
    ''' ClearData sets both bill IDs to -1, so an object saved without setting them inserts -1 into
    ''' these columns.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lTrkCarBillID As Integer
    ''' <summary>
    ''' Each of the ten numbered nodes has the same four fields: an integer flag, a person number, a
    ''' date and an actual date. Node 1's actual date is dtOrderNodeActualDate, without the digit,
    ''' and its column is OrderNodeActualDate in all the SQL below.
    ''' </summary>
    Private lOrderNode1Flag As Integer
    Private strOrderNode1PersonNo As String
    Private dtOrderNode1Date As Date
    Private dtOrderNodeActualDate As Date
    Private lOrderNode2Flag As Integer
    Private strOrderNode2PersonNo As String
    Private dtOrderNode2Date As Date
    Private dtOrderNode2ActualDate As Date
    Private lOrderNode3Flag As Integer
    Private strOrderNode3PersonNo As String
    Private dtOrderNode3Date As Date
    Private dtOrderNode3ActualDate As Date
    Private lOrderNode4Flag As Integer
    Private strOrderNode4PersonNo As String
    Private dtOrderNode4Date As Date
    Private dtOrderNode4ActualDate As Date
    Private lOrderNode5Flag As Integer
    Private strOrderNode5PersonNo As String
    Private dtOrderNode5Date As Date
    Private dtOrderNode5ActualDate As Date
    Private lOrderNode6Flag As Integer
    Private strOrderNode6PersonNo As String
    Private dtOrderNode6Date As Date
    Private dtOrderNode6ActualDate As Date
    Private lOrderNode7Flag As Integer
    Private strOrderNode7PersonNo As String
    Private dtOrderNode7Date As Date
    Private dtOrderNode7ActualDate As Date
    Private lOrderNode8Flag As Integer
    Private strOrderNode8PersonNo As String
    Private dtOrderNode8Date As Date
    Private dtOrderNode8ActualDate As Date
    Private lOrderNode9Flag As Integer
    Private strOrderNode9PersonNo As String
    Private dtOrderNode9Date As Date
    Private dtOrderNode9ActualDate As Date
    Private lOrderNode10Flag As Integer
    Private strOrderNode10PersonNo As String
    Private dtOrderNode10Date As Date
    Private dtOrderNode10ActualDate As Date

    ''' <summary>
    ''' Starts as New with the ClearData defaults, so saving an untouched object inserts a row of -1
    ''' bill IDs, zero flags, empty person numbers and 1900-01-01 dates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' 缺省的都是默认新建对象,此时无需设置对象的状态,为新建对象,设置了的属性也都为脏属性
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when its DB_IsConnect reports a connection; otherwise it returns
    ''' False and leaves G_objService as it was. The load, save and delete methods read
    ''' G_objService, and this is the only place in the class that assigns it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns the status directly, without ChangeObjStatus. Setting Finish makes
    ''' SaveToDB skip the write, and setting New makes it insert again.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The methods only append to this text, so assigning an empty string before a call leaves just
    ''' that call's messages afterwards.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing the ID of a
    ''' Finish object still leaves SaveToDB writing nothing. In Modified status the new ID picks the
    ''' row that GetUpdateSQL's WHERE clause targets.
    ''' </summary>
    Public Property OrderNodeID() As Integer
        Get
            Return lOrderNodeID
        End Get
        Set(ByVal Value As Integer)
            lOrderNodeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters compare first and call ChangeObjStatus only on a real change. Example: after a load
    ''' with OrderBillID 12, setting 12 keeps Finish and SaveToDB writes nothing, while setting 13
    ''' makes the object Modified and SaveToDB issues the update.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same compare-then-mark pattern as OrderBillID; both SQL builders write the value unquoted as
    ''' a number.
    ''' </summary>
    Public Property TrkCarBillID() As Integer
        Get
            Return lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Node 1 flag; like every flag it is an Integer, ClearData resets it to 0, and the SQL
    ''' builders write it unquoted.
    ''' </summary>
    Public Property OrderNode1Flag() As Integer
        Get
            Return lOrderNode1Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode1Flag <> Value Then
                lOrderNode1Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With Option Strict Off and no Option Compare, &lt;&gt; here is VB string comparison, under
    ''' which Nothing and an empty string are equal. Assigning Nothing to a cleared person number
    ''' therefore does not mark the object Modified.
    ''' </summary>
    Public Property OrderNode1PersonNo() As String
        Get
            Return strOrderNode1PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode1PersonNo <> Value Then
                strOrderNode1PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date setters compare whole Date values, time included, so a value that differs only by
    ''' seconds still counts as a change. The SQL builders keep the seconds through the HH:mm:ss
    ''' format.
    ''' </summary>
    Public Property OrderNode1Date() As Date
        Get
            Return dtOrderNode1Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode1Date <> Value Then
                dtOrderNode1Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Node 1's actual date; its name lacks the node digit, and the load, insert and update code
    ''' all use the matching column OrderNodeActualDate, so renaming it means renaming it
    ''' everywhere.
    ''' </summary>
    Public Property OrderNodeActualDate() As Date
        Get
            Return dtOrderNodeActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNodeActualDate <> Value Then
                dtOrderNodeActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nodes 2 to 10 repeat node 1's four properties with the same compare-then-mark pattern; only
    ''' the digit in the field and column names differs.
    ''' </summary>
    Public Property OrderNode2Flag() As Integer
        Get
            Return lOrderNode2Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode2Flag <> Value Then
                lOrderNode2Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Both SQL builders write every node's person number through SB_FormatSQLString inside single
    ''' quotes.
    ''' </summary>
    Public Property OrderNode2PersonNo() As String
        Get
            Return strOrderNode2PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode2PersonNo <> Value Then
                strOrderNode2PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode2Date() As Date
        Get
            Return dtOrderNode2Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode2Date <> Value Then
                dtOrderNode2Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Node 2's actual date, unlike node 1's, carries the digit in both its field name and its
    ''' column name.
    ''' </summary>
    Public Property OrderNode2ActualDate() As Date
        Get
            Return dtOrderNode2ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode2ActualDate <> Value Then
                dtOrderNode2ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode3Flag() As Integer
        Get
            Return lOrderNode3Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode3Flag <> Value Then
                lOrderNode3Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode3PersonNo() As String
        Get
            Return strOrderNode3PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode3PersonNo <> Value Then
                strOrderNode3PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode3Date() As Date
        Get
            Return dtOrderNode3Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode3Date <> Value Then
                dtOrderNode3Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode3ActualDate() As Date
        Get
            Return dtOrderNode3ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode3ActualDate <> Value Then
                dtOrderNode3ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode4Flag() As Integer
        Get
            Return lOrderNode4Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode4Flag <> Value Then
                lOrderNode4Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode4PersonNo() As String
        Get
            Return strOrderNode4PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode4PersonNo <> Value Then
                strOrderNode4PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode4Date() As Date
        Get
            Return dtOrderNode4Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode4Date <> Value Then
                dtOrderNode4Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode4ActualDate() As Date
        Get
            Return dtOrderNode4ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode4ActualDate <> Value Then
                dtOrderNode4ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A change made while the object is New leaves it New, because ChangeObjStatus moves only
    ''' Finish to Modified.
    ''' </summary>
    Public Property OrderNode5Flag() As Integer
        Get
            Return lOrderNode5Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode5Flag <> Value Then
                lOrderNode5Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode5PersonNo() As String
        Get
            Return strOrderNode5PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode5PersonNo <> Value Then
                strOrderNode5PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode5Date() As Date
        Get
            Return dtOrderNode5Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode5Date <> Value Then
                dtOrderNode5Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode5ActualDate() As Date
        Get
            Return dtOrderNode5ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode5ActualDate <> Value Then
                dtOrderNode5ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode6Flag() As Integer
        Get
            Return lOrderNode6Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode6Flag <> Value Then
                lOrderNode6Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode6PersonNo() As String
        Get
            Return strOrderNode6PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode6PersonNo <> Value Then
                strOrderNode6PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode6Date() As Date
        Get
            Return dtOrderNode6Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode6Date <> Value Then
                dtOrderNode6Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode6ActualDate() As Date
        Get
            Return dtOrderNode6ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode6ActualDate <> Value Then
                dtOrderNode6ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' LoadDataFromDB fills these fields directly, so loading a row never runs this setter or
    ''' changes the status.
    ''' </summary>
    Public Property OrderNode7Flag() As Integer
        Get
            Return lOrderNode7Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode7Flag <> Value Then
                lOrderNode7Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode7PersonNo() As String
        Get
            Return strOrderNode7PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode7PersonNo <> Value Then
                strOrderNode7PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode7Date() As Date
        Get
            Return dtOrderNode7Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode7Date <> Value Then
                dtOrderNode7Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode7ActualDate() As Date
        Get
            Return dtOrderNode7ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode7ActualDate <> Value Then
                dtOrderNode7ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode8Flag() As Integer
        Get
            Return lOrderNode8Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode8Flag <> Value Then
                lOrderNode8Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode8PersonNo() As String
        Get
            Return strOrderNode8PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode8PersonNo <> Value Then
                strOrderNode8PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode8Date() As Date
        Get
            Return dtOrderNode8Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode8Date <> Value Then
                dtOrderNode8Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode8ActualDate() As Date
        Get
            Return dtOrderNode8ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode8ActualDate <> Value Then
                dtOrderNode8ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning the exact Date already held is not a change, even if it comes from a different
    ''' source.
    ''' </summary>
    Public Property OrderNode9Flag() As Integer
        Get
            Return lOrderNode9Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode9Flag <> Value Then
                lOrderNode9Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode9PersonNo() As String
        Get
            Return strOrderNode9PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode9PersonNo <> Value Then
                strOrderNode9PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode9Date() As Date
        Get
            Return dtOrderNode9Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode9Date <> Value Then
                dtOrderNode9Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode9ActualDate() As Date
        Get
            Return dtOrderNode9ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode9ActualDate <> Value Then
                dtOrderNode9ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Node 10 flag; its fragments in the SQL builders still end with a comma, because node 10's
    ''' person number and dates follow.
    ''' </summary>
    Public Property OrderNode10Flag() As Integer
        Get
            Return lOrderNode10Flag
        End Get
        Set(ByVal Value As Integer)
            If lOrderNode10Flag <> Value Then
                lOrderNode10Flag = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode10PersonNo() As String
        Get
            Return strOrderNode10PersonNo
        End Get
        Set(ByVal Value As String)
            If strOrderNode10PersonNo <> Value Then
                strOrderNode10PersonNo = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNode10Date() As Date
        Get
            Return dtOrderNode10Date
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode10Date <> Value Then
                dtOrderNode10Date = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last data field, so its fragment in both SQL builders is the one without a trailing comma.
    ''' </summary>
    Public Property OrderNode10ActualDate() As Date
        Get
            Return dtOrderNode10ActualDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderNode10ActualDate <> Value Then
                dtOrderNode10ActualDate = Value

                ' 修改了对象的状态
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current OrderNodeID when lKey is omitted or negative, and
    ''' on success leaves the object in Finish. Example: a new object with ID -1 calling
    ''' LoadFromDB() finds both keys negative and returns False at once, without touching the data
    ''' or ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrorHandle

        If lKey < 0 Then
            lKey = lOrderNodeID
        End If

        ' Exiting here returns the Boolean default False.
        If lKey < 0 Then
            Exit Function
        End If

        ' 从数据库读
        LoadFromDB = False

        ' A missing row makes LoadDataFromDB return False without a message, so the jump below
        ' clears the object and adds only what ErrorToString reports for the current error.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB already copied the ID from the row; assigning lKey again keeps
                ' the two equal.
                lOrderNodeID = lKey

                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' 读入数据后,设置对象状态
        lObjStatus = SysConst.SysObjStatusConstants.catObjStatusFinish

        ' The Finish status set just above lets CopyFromDB reuse the in-memory values and makes
        ' later setter changes turn into Modified.
        Exit Function

' Any failure here, whether a missing row, no connection or a runtime error during the read,
' resets every field to the ClearData defaults and New status. A failed load therefore never
' leaves part of an earlier row in the object.
ErrorHandle:
        ' 如果读失败,则清空所有数据,初始化为缺省值,但还没有同数据库联结,所以是dirty
        Call ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()

        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Makes the object an unsaved copy of row lKey, or of its own ID. Afterwards OrderNodeID is -1
    ''' and the status is New, so the next SaveToDB inserts a new row with the same values. Example:
    ''' if the object was loaded as row 5 and is unchanged, CopyFromDB(5) skips the database, and
    ''' CopyFromDB(7) reads row 7 first. On a Modified object, CopyFromDB with its own ID rereads
    ''' the row, which drops the unsaved edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Copy与Load的区别
        ' Load前,对象的ID没有被设置,从传入的key可以知道对象的ID
        ' Load会判断对象是否已经读过,如果知道对象的ID前,已经调用
        ' 过Copy(或Load)函数,则根据对象的状态判断是否还需要从数据
        ' 库读对象.如果对象的状态不等于catObjStatusNew(没有改过对象
        ' 的内容也没有保存),认为已经读过数据库,不在读取.
        ' 即使前后两次Load的key不一样,后面的调用只是copy前面load的
        ' 结果,因为KeyID已变化,无法从库中再读.此时状态没有设置为
        ' catObjStatusNew,所以Copy认为已经读过数据库,而不再读取

        ' Copy与Load的另一个区别:如果对象的状态不等于catObjStatusNew
        ' 即使Load的KeyID已改变,也不会从库中读数据

        ' 为了解决这个问题,增加对COPY的判断,如果COPY的KeyID等于对象
        ' 本身的keyID,进行copy,那么不会把状态设为catObjStatusNew,
        ' 当然也不会读库,因为如果设置为CatObjStatusNew,那么Load会读库的.

        If lKey < 0 Then
            ' An omitted key falls back to the current ID; if that is also -1, the function
            ' returns False without a message.
            lKey = lOrderNodeID
        End If

        ' 从内存对象中copy
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderNodeID And lObjStatus = SysConst.SysObjStatusConstants.catObjStatusFinish Then
            ' Fast path: the fields already hold row lKey unchanged, so only the identity and the
            ' status are reset.
            lOrderNodeID = -1
            ' 从内存中copy(最快的方式)
            lObjStatus = SysConst.SysObjStatusConstants.catObjStatusNew

            ' The ID becomes -1 as after a reload below, and SaveToDB in New status inserts and
            ' then sets it to the new row's ID.
            CopyFromDB = True
        Else
            ' 如果不能从内存中copy,则需要读库,在设为NEW状态
            If LoadFromDB(lKey) Then
                ' LoadFromDB has just set the ID and Finish, and both are overwritten so the
                ' loaded values become an unsaved copy. If the load failed, ClearData inside it
                ' has already reset the object.
                lOrderNodeID = -1

                ' 需要设置对象的状态是new
                lObjStatus = SysConst.SysObjStatusConstants.catObjStatusNew

                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function


    ''' <summary>
    ''' Writes the object according to its status and, on success, leaves it in Finish. Example: for
    ''' a New object, a DB_GetInsertID result of 42 becomes the OrderNodeID. A result of 0 or less
    ''' counts as failure, but the ID keeps that returned value.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo ErrorHandle

        ' 保存到数据库
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.catObjStatusNew
                    ' 增加新对象
                    Dim strSQL As String
                    strSQL = Me.GetInsertSQL

                    lOrderNodeID = G_objService.DB_GetInsertID(strSQL, False)

                    ' Only a positive ID counts as success; otherwise the status stays New, so
                    ' calling SaveToDB again retries the insert.
                    If lOrderNodeID > 0 Then
                        ' 保存完后重新置为对象状态
                        lObjStatus = SysConst.SysObjStatusConstants.catObjStatusFinish

                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                ' The update relies on lOrderNodeID naming the row, because GetUpdateSQL puts it
                ' directly in the WHERE clause.
                Case SysConst.SysObjStatusConstants.catObjStatusModified
                    Dim strSQL As String

                    strSQL = Me.GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.catObjStatusFinish
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Apart from the connection check above, no database work is done on this path.
                Case SysConst.SysObjStatusConstants.catObjStatusFinish
                    ' 对象的状态时完成,认为已经保存了,不再重复保存,从用户角度看来保存的结果还是对的,返回成功
                    SaveToDB = True
                ' Deleted and any other value end here. Delete itself sets New rather than
                ' Deleted, so within this class this branch is reached only after a caller assigns
                ' another status through ObjStatus.
                Case Else
                    '  目前没有删除,遍历的状态
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function

' Unlike LoadFromDB's handler, this one keeps the field values and the status, so a failed save
' can be retried after the cause is fixed.
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()

        SaveToDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes row lKey, or the object's own row when lKey is omitted, and then resets the object
    ''' with ClearData. Example: Delete(9) on an object loaded as row 5 removes row 9 and still
    ''' clears this object's fields and ID.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' 带key值的删除,目前还没处理业务主键
        On Error GoTo ErrorHandle

        If lKey < 0 Then
            lKey = lOrderNodeID
        End If

        ' A negative key is refused before any SQL is built.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            ' Success is whatever DB_ExecUpdateSQL reports; this code does not check how many rows
            ' were removed.
            strSQL = "Delete From SvcOrderNode Where OrderNodeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.catObjStatusNew

                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Runs only after a successful delete. It sets New and ID -1, so a later SaveToDB would
        ' insert the cleared defaults as a new row.
        Call ClearData()

        Exit Function

ErrorHandle:
        ' 这个函数中有ClearData的操作,如果ClearData操作前已经有错误了,ClearData后err.number变0
        ' 要保存下ERR信息,加到最后
        strErrorMsg = strErrorMsg & ErrorToString()

        ' A failed delete leaves the object's data and status as they were, since neither the
        ' status change nor ClearData ran.
        Delete = False
        Exit Function
    End Function


    ''' <summary>
    ''' Fills every field straight from the matching column and bypasses the setters, so
    ''' ChangeObjStatus is not called and the caller sets the status. It returns False with no
    ''' message when no row has that key.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle

        Dim rsTemp As Recordset

        ' Select * is read by column name below, so the table's column order does not matter. A
        ' missing column raises an error, which the handler turns into False.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderNode Where OrderNodeID = " & lKey, False)

        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True

            ' Each column type has one helper: integer fields go through SB_MyVal, person numbers
            ' through SB_MyTrim and dates through DB_MyDate.
            lOrderNodeID = G_objService.SB_MyVal(rsTemp.Fields("OrderNodeID").Value)
            lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
            lTrkCarBillID = G_objService.SB_MyVal(rsTemp.Fields("TrkCarBillID").Value)
            lOrderNode1Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode1Flag").Value)
            strOrderNode1PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode1PersonNo").Value)
            dtOrderNode1Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode1Date").Value)
            dtOrderNodeActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNodeActualDate").Value)
            lOrderNode2Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode2Flag").Value)
            strOrderNode2PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode2PersonNo").Value)
            dtOrderNode2Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode2Date").Value)
            dtOrderNode2ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode2ActualDate").Value)
            lOrderNode3Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode3Flag").Value)
            strOrderNode3PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode3PersonNo").Value)
            dtOrderNode3Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode3Date").Value)
            dtOrderNode3ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode3ActualDate").Value)
            lOrderNode4Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode4Flag").Value)
            strOrderNode4PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode4PersonNo").Value)
            dtOrderNode4Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode4Date").Value)
            dtOrderNode4ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode4ActualDate").Value)
            lOrderNode5Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode5Flag").Value)
            strOrderNode5PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode5PersonNo").Value)
            dtOrderNode5Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode5Date").Value)
            dtOrderNode5ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode5ActualDate").Value)
            lOrderNode6Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode6Flag").Value)
            strOrderNode6PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode6PersonNo").Value)
            dtOrderNode6Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode6Date").Value)
            dtOrderNode6ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode6ActualDate").Value)
            lOrderNode7Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode7Flag").Value)
            strOrderNode7PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode7PersonNo").Value)
            dtOrderNode7Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode7Date").Value)
            dtOrderNode7ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode7ActualDate").Value)
            lOrderNode8Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode8Flag").Value)
            strOrderNode8PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode8PersonNo").Value)
            dtOrderNode8Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode8Date").Value)
            dtOrderNode8ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode8ActualDate").Value)
            lOrderNode9Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode9Flag").Value)
            strOrderNode9PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode9PersonNo").Value)
            dtOrderNode9Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode9Date").Value)
            dtOrderNode9ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode9ActualDate").Value)
            lOrderNode10Flag = G_objService.SB_MyVal(rsTemp.Fields("OrderNode10Flag").Value)
            strOrderNode10PersonNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderNode10PersonNo").Value)
            dtOrderNode10Date = G_objService.DB_MyDate(rsTemp.Fields("OrderNode10Date").Value)
            dtOrderNode10ActualDate = G_objService.DB_MyDate(rsTemp.Fields("OrderNode10ActualDate").Value)
        End If

        ' The recordset is closed here on the success path and above on the empty path, so the
        ' handler closes it only when an error struck while it was open.
        rsTemp.Close()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()

        LoadDataFromDB = False
        ' rsTemp is still Nothing when DB_ExecSelectSQL itself raised, hence the check before
        ' Close.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites all 42 data columns from the fields, whatever changed.
    ''' Numbers go in bare, person numbers pass through SB_FormatSQLString in quotes, and dates are
    ''' quoted as yyyy-MM-dd HH:mm:ss. Example: OrderBillID 12, a node 1 date of 1900-01-01 and ID 5
    ''' give text that starts Update SvcOrderNode Set OrderBillID=12, contains
    ''' OrderNode1Date='1900-01-01 00:00:00' and ends Where OrderNodeID=5.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderNode Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        strSQL = strSQL & "OrderNode1Flag=" & lOrderNode1Flag & ","
        strSQL = strSQL & "OrderNode1PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode1PersonNo) & "',"
        strSQL = strSQL & "OrderNode1Date='" & Format(dtOrderNode1Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNodeActualDate='" & Format(dtOrderNodeActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode2Flag=" & lOrderNode2Flag & ","
        strSQL = strSQL & "OrderNode2PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode2PersonNo) & "',"
        strSQL = strSQL & "OrderNode2Date='" & Format(dtOrderNode2Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode2ActualDate='" & Format(dtOrderNode2ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode3Flag=" & lOrderNode3Flag & ","
        strSQL = strSQL & "OrderNode3PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode3PersonNo) & "',"
        strSQL = strSQL & "OrderNode3Date='" & Format(dtOrderNode3Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode3ActualDate='" & Format(dtOrderNode3ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode4Flag=" & lOrderNode4Flag & ","
        strSQL = strSQL & "OrderNode4PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode4PersonNo) & "',"
        strSQL = strSQL & "OrderNode4Date='" & Format(dtOrderNode4Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode4ActualDate='" & Format(dtOrderNode4ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode5Flag=" & lOrderNode5Flag & ","
        strSQL = strSQL & "OrderNode5PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode5PersonNo) & "',"
        strSQL = strSQL & "OrderNode5Date='" & Format(dtOrderNode5Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode5ActualDate='" & Format(dtOrderNode5ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode6Flag=" & lOrderNode6Flag & ","
        strSQL = strSQL & "OrderNode6PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode6PersonNo) & "',"
        strSQL = strSQL & "OrderNode6Date='" & Format(dtOrderNode6Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode6ActualDate='" & Format(dtOrderNode6ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode7Flag=" & lOrderNode7Flag & ","
        strSQL = strSQL & "OrderNode7PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode7PersonNo) & "',"
        strSQL = strSQL & "OrderNode7Date='" & Format(dtOrderNode7Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode7ActualDate='" & Format(dtOrderNode7ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode8Flag=" & lOrderNode8Flag & ","
        strSQL = strSQL & "OrderNode8PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode8PersonNo) & "',"
        strSQL = strSQL & "OrderNode8Date='" & Format(dtOrderNode8Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode8ActualDate='" & Format(dtOrderNode8ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode9Flag=" & lOrderNode9Flag & ","
        strSQL = strSQL & "OrderNode9PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode9PersonNo) & "',"
        strSQL = strSQL & "OrderNode9Date='" & Format(dtOrderNode9Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode9ActualDate='" & Format(dtOrderNode9ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderNode10Flag=" & lOrderNode10Flag & ","
        strSQL = strSQL & "OrderNode10PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode10PersonNo) & "',"
        strSQL = strSQL & "OrderNode10Date='" & Format(dtOrderNode10Date, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last assignment has no trailing comma because the WHERE clause follows.
        strSQL = strSQL & "OrderNode10ActualDate='" & Format(dtOrderNode10ActualDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' lOrderNodeID decides which row changes. SaveToDB calls this only in Modified status,
        ' which the class reaches only from Finish after a load or save, unless a caller sets it
        ' through ObjStatus.
        strSQL = strSQL & " Where OrderNodeID=" & lOrderNodeID

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT of the same 42 columns and leaves OrderNodeID to the database; SaveToDB
    ''' gets the new ID back from DB_GetInsertID. The column list and the Values list are written in
    ''' the same order, so a column added to one must go at the same position in the other.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderNode ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "OrderNode1Flag,"
        strSQL = strSQL & "OrderNode1PersonNo,"
        strSQL = strSQL & "OrderNode1Date,"
        strSQL = strSQL & "OrderNodeActualDate,"
        strSQL = strSQL & "OrderNode2Flag,"
        strSQL = strSQL & "OrderNode2PersonNo,"
        strSQL = strSQL & "OrderNode2Date,"
        strSQL = strSQL & "OrderNode2ActualDate,"
        strSQL = strSQL & "OrderNode3Flag,"
        strSQL = strSQL & "OrderNode3PersonNo,"
        strSQL = strSQL & "OrderNode3Date,"
        strSQL = strSQL & "OrderNode3ActualDate,"
        strSQL = strSQL & "OrderNode4Flag,"
        strSQL = strSQL & "OrderNode4PersonNo,"
        strSQL = strSQL & "OrderNode4Date,"
        strSQL = strSQL & "OrderNode4ActualDate,"
        strSQL = strSQL & "OrderNode5Flag,"
        strSQL = strSQL & "OrderNode5PersonNo,"
        strSQL = strSQL & "OrderNode5Date,"
        strSQL = strSQL & "OrderNode5ActualDate,"
        strSQL = strSQL & "OrderNode6Flag,"
        strSQL = strSQL & "OrderNode6PersonNo,"
        strSQL = strSQL & "OrderNode6Date,"
        strSQL = strSQL & "OrderNode6ActualDate,"
        strSQL = strSQL & "OrderNode7Flag,"
        strSQL = strSQL & "OrderNode7PersonNo,"
        strSQL = strSQL & "OrderNode7Date,"
        strSQL = strSQL & "OrderNode7ActualDate,"
        strSQL = strSQL & "OrderNode8Flag,"
        strSQL = strSQL & "OrderNode8PersonNo,"
        strSQL = strSQL & "OrderNode8Date,"
        strSQL = strSQL & "OrderNode8ActualDate,"
        strSQL = strSQL & "OrderNode9Flag,"
        strSQL = strSQL & "OrderNode9PersonNo,"
        strSQL = strSQL & "OrderNode9Date,"
        strSQL = strSQL & "OrderNode9ActualDate,"
        strSQL = strSQL & "OrderNode10Flag,"
        strSQL = strSQL & "OrderNode10PersonNo,"
        strSQL = strSQL & "OrderNode10Date,"
        strSQL = strSQL & "OrderNode10ActualDate"
        ' Values use the same quoting as GetUpdateSQL. For a freshly cleared object the list
        ' begins -1,-1,0, then the formatted empty person number in quotes, then '1900-01-01
        ' 00:00:00' twice.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & lOrderNode1Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode1PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode1Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNodeActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode2Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode2PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode2Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode2ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode3Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode3PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode3Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode3ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode4Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode4PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode4Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode4ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode5Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode5PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode5Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode5ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode6Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode6PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode6Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode6ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode7Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode7PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode7Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode7ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode8Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode8PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode8Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode8ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode9Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode9PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode9Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode9ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderNode10Flag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode10PersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode10Date, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderNode10ActualDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the status to New and every data field to its default: IDs -1, flags 0, person
    ''' numbers empty and dates 1900-01-01. The date is a string that Option Strict Off lets convert
    ''' to Date. ErrorMessage is not touched. The constructor, failed loads and successful deletes
    ''' all pass through here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' 清空数据,一个一个的初始化
        lObjStatus = SysConst.SysObjStatusConstants.catObjStatusNew

        lOrderNodeID = -1
        lOrderBillID = -1
        lTrkCarBillID = -1
        lOrderNode1Flag = 0
        strOrderNode1PersonNo = ""
        ' Every date field uses the same 1900-01-01 default, which the SQL builders write as
        ' '1900-01-01 00:00:00'.
        dtOrderNode1Date = "1900-01-01"
        dtOrderNodeActualDate = "1900-01-01"
        lOrderNode2Flag = 0
        strOrderNode2PersonNo = ""
        dtOrderNode2Date = "1900-01-01"
        dtOrderNode2ActualDate = "1900-01-01"
        lOrderNode3Flag = 0
        strOrderNode3PersonNo = ""
        dtOrderNode3Date = "1900-01-01"
        dtOrderNode3ActualDate = "1900-01-01"
        lOrderNode4Flag = 0
        strOrderNode4PersonNo = ""
        dtOrderNode4Date = "1900-01-01"
        dtOrderNode4ActualDate = "1900-01-01"
        lOrderNode5Flag = 0
        strOrderNode5PersonNo = ""
        dtOrderNode5Date = "1900-01-01"
        dtOrderNode5ActualDate = "1900-01-01"
        lOrderNode6Flag = 0
        strOrderNode6PersonNo = ""
        dtOrderNode6Date = "1900-01-01"
        dtOrderNode6ActualDate = "1900-01-01"
        lOrderNode7Flag = 0
        strOrderNode7PersonNo = ""
        dtOrderNode7Date = "1900-01-01"
        dtOrderNode7ActualDate = "1900-01-01"
        lOrderNode8Flag = 0
        strOrderNode8PersonNo = ""
        dtOrderNode8Date = "1900-01-01"
        dtOrderNode8ActualDate = "1900-01-01"
        lOrderNode9Flag = 0
        strOrderNode9PersonNo = ""
        dtOrderNode9Date = "1900-01-01"
        dtOrderNode9ActualDate = "1900-01-01"
        lOrderNode10Flag = 0
        strOrderNode10PersonNo = ""
        dtOrderNode10Date = "1900-01-01"
        dtOrderNode10ActualDate = "1900-01-01"
    End Sub

    ''' <summary>
    ''' Used only by the constructor, and it only delegates to ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change. Finish becomes Modified so SaveToDB
    ''' updates, New stays New so a never-saved object is still inserted, and Modified and Deleted
    ''' stay as they are. Example: a loaded object whose OrderNode3Flag goes from 0 to 1 turns
    ''' Modified, while one made by the constructor stays New however many properties are set.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.catObjStatusNew
                ' 还没保存,还是为新对象
            Case SysConst.SysObjStatusConstants.catObjStatusModified
            Case SysConst.SysObjStatusConstants.catObjStatusFinish
                ' 已修改了
                lObjStatus = SysConst.SysObjStatusConstants.catObjStatusModified
            Case SysConst.SysObjStatusConstants.catObjStatusDeleted
        End Select
    End Sub

End Class
