' Defines the program's shared numeric codes as enums and a few Integer constants inside SysConst,
' plus one enum inside SysFlow. No methods are declared. Other code names a member, such as
' SysConst.SvcImExTypeConstants.Import, and gets its fixed number. Most enums list a short run of
' primary members and then rows of aliases, so many names carry one number and compare equal. Enum
' members and Const fields are compile-time constants that compiled callers hold as literal
' numbers, so a changed value reaches another assembly only after that assembly is rebuilt.
Imports System
''' <summary>
''' Holds only enums. Their members are compared and stored as integers, so the explicit values are
''' what other code and saved data depend on, not the names or the order they are listed in.
''' </summary>
Public Class SysConst
    'Main constans for framework'
    'Enterprise constans'
    Public Enum MsgMessageTypeConstants
        ''' <summary>
        ''' Runs 0 to 6 without gaps. CType of an Integer outside that range gives an enum value
        ''' with no name instead of an error, so a number read from storage can be checked with
        ''' Enum.IsDefined before any code relies on its name.
        ''' </summary>
        MessageNews = 0
        MessageLocal = 1
        MessageNotifyIn = 2
        MessageNotifyOut = 3
        MessageBroad = 4
        MessageApp = 5
        MessageJob = 6
    End Enum
    '----------------------------------------------------'
    Public Enum SysObjStatusConstants
        ''' <summary>
        ''' The four primary names take 0 to 3 in order. The rows below add several hundred aliases,
        ''' most of them on 0 to 5, and each compares equal to any other member with its number, so
        ''' SYS_NEW, IsNew and ObjStatusNew all equal ObjStatusInitial. Enum.GetName and ToString
        ''' return just one name for a shared number, and which one is not defined, so text kept for
        ''' later should hold the number and not the name.
        ''' </summary>
        ObjStatusInitial = 0
        ObjStatusSaved = 1
        ObjStatusModified = 2
        ObjStatusDeleted = 3
        ' 各业务类使用的状态名: 0=新建(保存时插入) 1=已读取/已保存 2=已修改(保存时更新) 3=已删除 4=空 5=其他;
        ' 10以上是在同一个类里必须与同类其他状态区分的名字
        actStatusNew = 0 : Add = 0 : Added = 0 : Added_not_Save = 0 : AddNew = 0 : Appending = 0
        AppendObj = 0 : AW_JUSTCOPIED = 0 : AW_NEW = 0 : AWOBJSTATUS_HASSAVEDNULL = 0 : c_DATA_STATUS_NEW = 0 : C_OBJ_BLANK = 0
        C_ObjStatus_Init = 0 : C_OS_New = 0 : C_OSC_NEW = 0 : catObjStatusNew = 0 : cdoNew = 0 : cnstObjNew = 0
        cObjNewFromDB = 0 : cObjStatus_New = 0 : COM_OBJ_NEW = 0 : ConObjStatusForNewObj = 0 : CONST_NEW = 0 : CONST_OBJSTATUS_NEEDINSERT = 0
        Constans_ResultStatus_Failed = 0 : Copy = 0 : Created = 0 : CreateNew = 0 : Creating = 0 : csNotLoad = 0
        cstObjNew = 0 : cSysObjStatusNew = 0 : cvSysObjStatusIsEmpty = 0 : DB_IsNew = 0 : DB_IsNewed = 0 : DB_VALUE_NEW = 0
        def_New = 0 : E_New = 0 : EDISCRETE = 0 : emObjAdd = 0 : EMode_NewObj = 0 : EmptyData = 0
        EmptyNew = 0 : enmObjStatusIsNew = 0 : enmSysObjNew = 0 : enSLS_NEW = 0 : EntityNew = 0 : enuDataNew = 0
        enuNew = 0 : enuNewStatus = 0 : enuNoData = 0 : enuObjNew = 0 : enuObjStatusNew = 0 : enuSysObjNew = 0
        enuSysObjStatusNew = 0 : eObjStatus_New = 0 : EVE_ObjStatus_New = 0 : F_NEW = 0 : fe_obj_new = 0 : FLAG_NEW = 0
        FromCreate = 0 : G_Sys_ObjStatus_Created = 0 : GC_IDS_newLoad = 0 : gc_lObjStatusIsNew = 0 : GeneralOK = 0 : Initial = 0
        Initialized = 0 : Insert = 0 : IsNew = 0 : K_OBJ_STATUS_ADD = 0 : lcSOC_NotInit = 0 : LNS_OBJ_STATUS_NEW = 0
        lOB_NEW = 0 : lObjStatusDefault = 0 : lObjStatusNew = 0 : lOSNew = 0 : lOST_NEW = 0 : lwSysObjStatus_New = 0
        M_New = 0 : MC_OBJ_NONE = 0 : MCS_NewStatus = 0 : MO_statusNew = 0 : MODE_NEW = 0 : MYOBJ_STATUS_NEW = 0
        ''' <summary>
        ''' Brackets let the keyword New serve as a member name. New_ and NEW1 beside it are
        ''' separate members, and all three are 0.
        ''' </summary>
        N_New = 0 : [New] = 0 : NEW1 = 0 : New_ = 0 : NEW_BLANK = 0 : NEW_CONST = 0
        New_Create = 0 : New_Data = 0 : NEW_INIT = 0 : NEW_OBJ = 0 : New_Object = 0 : NEW_RECORD = 0
        New_Uninitialized = 0 : NEW_UNSAVED = 0 : NewButNoSave = 0 : NewConstants = 0 : NewCreate = 0 : NewCreated = 0
        NEWDATA = 0 : NewDataStatus = 0 : NewDefault = 0 : Newed = 0 : NewEmpty = 0 : Newly_Added = 0
        NewObj = 0 : NewRecord = 0 : NewState = 0 : NewStatus = 0 : NewUnchanged = 0 : ngStatusNew = 0
        ''' <summary>
        ''' NONE here is 0, while STATUS_NONE, OBJ_NONE and NoneStatus further down are 4. Names
        ''' that read alike can hold different numbers, so choose an alias by the value written
        ''' after it.
        ''' </summary>
        NObj = 0 : nObjIsNew = 0 : NONE = 0 : NoSet = 0 : O_STATUS_NEW = 0 : OB_ADDNEW = 0
        OB_EMPTY = 0 : OB_NEW = 0 : OB_UNLOAD = 0 : Obj_Append = 0 : OBJ_CREATETMP = 0 : OBJ_EMPTY = 0
        OBJ_NEW = 0 : OBJ_NEWADD = 0 : OBJ_NEWED = 0 : Obj_NewStatus = 0 : OBJ_STATE_NEW = 0 : OBJ_STATUS_CLEAR = 0
        OBJ_STATUS_NEW = 0 : Obj_Valid = 0 : ObjAdded = 0 : ObjDisAvailable = 0 : OBJECT_NEW = 0 : ObjectNew = 0
        ObjectStatus_New = 0 : ObjectStatusNew = 0 : ObjInit = 0 : ObjIsEmpty = 0 : ObjIsNew = 0 : objNew = 0
        objNoSaved = 0 : ObjOK = 0 : ObjReady = 0 : OBJS_New = 0 : objsNew = 0 : ObjStat_New = 0
        ObjStatus_ClearData = 0 : OBJSTATUS_NEW = 0 : objStatusAddOK = 0 : ObjStatusBorn = 0 : objStatusEmpty = 0 : ObjStatusNew = 0
        objStatusOnCreate = 0 : ObjStNew = 0 : ObjTransient = 0 : ocsNew = 0 : omsNew = 0 : OSC_NEW = 0
        osEditNew = 0 : osEmpty = 0 : osNew = 0 : OST_New = 0 : OSTATP_ADD = 0 : OSTATUS_ADDNEW = 0
        OSTATUS_NEW = 0 : READ_INIT = 0 : RecordNew = 0 : S0_New = 0 : S1_NewOK = 0 : S400_ObjStatus_New = 0
        S_INSERT = 0 : S_OJ_NEW = 0 : SB_NEW = 0 : SB_NOTSAVEDNEWOBJ = 0 : SB_NULL = 0 : SB_OBJ_CREATE = 0
        SB_OBJ_INSERT = 0 : SB_OBJ_STATUS_NEW = 0 : SB_OBJECT_LOADED_NEW = 0 : SB_OBJECT_NEW = 0 : SbjStatusNEW = 0 : sbNew = 0
        SBOSC_New = 0 : sbsInitial = 0 : sbsNew = 0 : SC_New = 0 : SC_OBJ_STATUS_NEW = 0 : SC_STATUS_NEW = 0
        ''' <summary>
        ''' smIsNull is 0, SysObjStatus_Null and StatusNull are 4, and SysObjStatusNull is 15, so
        ''' each of these tests a different number despite the shared word.
        ''' </summary>
        SCNewStatus = 0 : SM_OBJSTATUS_NEW = 0 : smIsCreateNew = 0 : smIsNull = 0 : SNew = 0 : SNewStatus = 0
        SO_NEW = 0 : SOC_NEW = 0 : soCreate = 0 : soNew = 0 : soNewChanged = 0 : sOS_COPY = 51
        SOS_Init = 0 : SOS_STATUS_INSERT = 0 : SOS_ToBeInsert = 0 : SOSC_Create = 0 : soscNew = 0 : sosNew = 0
        sosNothing = 0 : sosStatusNew = 0 : sound_NoDefine = 0 : sound_Objstatus_Add = 0 : SS_NEWOBJ = 0 : SS_OBJ_NEW = 0
        SS_OS_NEW = 0 : SS_STATUS_NEW = 0 : SSC_New = 0 : ssEmptyNew = 0 : ssStatusNew = 0 : ssStatusNewNoSave = 0
        SSTATUS_NEW = 0 : sstNew = 0 : STA_PROP_NEW_AND_SAVE = 0 : stAdd = 0 : Stat_New = 0 : STATUS_ADDNEW = 0
        STATUS_INITAL_EDIT = 0 : STATUS_INITAL_NEW = 0 : Status_Just_New = 0 : Status_New = 0 : STATUS_NEWCREATED = 0 : Status_NewInit = 0
        STATUS_UNDEFINED = 0 : StatusNew = 0 : statusNone = 0 : STAUS_INITIAL = 0 : STAUS_NEW = 0 : stBrandNew = 0
        stNew = 0 : stObjIsNewer = 0 : STS_NEW = 0 : stsNew = 0 : STSTAT_NEW = 0 : SvcObjBase = 0
        svcObjNew = 0 : syObj_Act = 0 : syOSNew = 0 : syOSTNew = 0 : SYS_CARGO_STATUS_NEW = 0 : Sys_Const_New = 0
        SYS_CONST_OBJ_STATUS_NEW = 0 : SYS_dsInit = 0 : SYS_dsNewData = 0 : SYS_INITIAL = 0 : SYS_NEW = 0 : SYS_NEW_UNSAVE = 0
        SYS_OBJ_NEW = 0 : SYS_OBJ_NEW_VALUE = 0 : SYS_OBJ_STATE_NEW = 0 : SYS_OBJ_STATUS_ADD = 0 : SYS_OBJ_STATUS_INSERT = 0 : SYS_OBJ_STATUS_NEW = 0
        Sys_Obj_Status_NULL = 0 : SYS_OBJNEW = 0 : SYS_OBJSTATUS_INIT = 0 : SYS_OBJSTATUS_NEW = 0 : SYS_OBJSTATUS_NEW_COPY = 0 : Sys_ObjStatus_Original = 0
        Sys_ObjStatusNew = 0 : SYS_STATUS_ADD = 0 : SYS_STATUS_JUST_NEW = 0 : SysAuditNew = 0 : sysCreating = 0 : SYSDATA_NEW_STATUS = 0
        SysDataCreate = 0 : SysDataNew = 0 : sysInsert = 0 : sysNew = 0 : SysNewObjStatus = 0 : SysNewStatus = 0
        SysNull = 0 : SysObj_CopyNew = 0 : SysObj_Create = 0 : SYSOBJ_INSERT = 0 : SysObj_New = 0 : SysOBJ_NOTLOAD = 0
        sysOBJ_STATUS_NEW = 0 : SysObjCreate = 0 : SysObjCreated = 0 : SYSOBJECT_STATUS_NEW = 0 : SysObjEmpty = 0 : SysObjInit = 0
        SysObjInitNew = 0 : SysObjNew = 0 : SysObjNew_e = 0 : SysObjNewRecord = 0 : SysObjNewStatus = 0 : SysObjNotSav = 0
        SysObjStat_New = 0 : SysObjStateNew = 0 : SysObjStatNew = 0 : SysObjStatus_Add = 0 : SysObjStatus_AddNew = 0 : SysObjStatus_CanInsert = 0
        SysObjStatus_Created = 0 : SysObjStatus_Default = 0 : SysObjStatus_EditNew = 0 : SysObjStatus_EmptyNew = 0 : SysObjStatus_Init = 0 : SysObjStatus_New = 0 : SysObjStatus_Standby = 0
        SysObjStatus_New_0 = 0 : SysObjStatus_NewChanged = 0 : SysObjStatus_ReadyNew = 0 : SysObjStatus_Status0 = 0 : SysObjStatus_UnReady = 0 : SysObjStatus_UpdateNew = 0
        SysObjStatusAdd = 0 : SysObjStatusAppend = 0 : SysObjStatusConstants_New = 0 : SysObjStatusCreateNew = 0 : SysObjStatusDefault = 0 : SysObjStatusIsNew = 0
        SysObjStatusMemory = 0 : SysObjStatusNew = 0 : SysObjStatusNewConsult = 0 : SysObjStatusNewCopy = 0 : SysObjStatusNewItem_c = 0 : SysObjStatusNewNoSave = 0
        sysObjStatusNewOrEmpty = 0 : SysObjStatusOldNew = 0 : SysObjStatusTemp = 0 : SysObjStatusUnknow = 0 : SysOS_New = 0 : sysosAddnew = 0
        SysOSCreate = 0 : sysOSNew = 0 : SysStatusAddNew = 0 : SysStatusClear = 0 : SysStatusNew = 0 : System_Obj_Add = 0
        TS_OJB_NEW = 0 : Unready = 0 : vAdd = 0 : vbObjInit = 0 : vbsSysNew = 0 : vOT_NEW = 0
        ''' <summary>
        ''' VB accepts non-ASCII letters in identifiers, so calling code must use exactly these
        ''' characters to reach this member.
        ''' </summary>
        WS_STAT_NEW = 0 : WS_STAT_NEWEDIT = 0 : 初始化 = 0
        SysObjStatNoChanged = 0 : SYSOSEmpty = 0 : Co_SysObjStatus_None = 0 : GreenForSys = 0 : conObjStatusDef = 0 : ToDB = 0
        ''' <summary>
        ''' Aliases of ObjStatusSaved (1) start here and run to 以保存. An enum converts to Integer
        ''' without a cast, so a stored 1 compares equal to any of them directly. Turning an Integer
        ''' back into this enum is a narrowing conversion and needs CType when Option Strict is On.
        ''' </summary>
        active = 1 : actStatusNormal = 1 : att_Formal = 1 : AW_JUSTLOADED = 1 : AWSysLoaded = 1 : BOTH = 1
        Browsing = 1 : c_DATA_STATUS_LOADED = 1 : C_OS_Saved = 1 : C_OSC_UNCHANGE = 1 : catObjStatusFinish = 1 : cdoDBValid = 1
        Clean = 1 : cnstObjUnchange = 1 : cObjFromDB = 1 : cObjStatus_Saved = 1 : CodeAfterSave = 1 : COM_OBJ_LOADED = 1
        CONST_NO_CHANGE = 1 : CONST_OBJSTATUS_NOCHOG = 1 : CONST_READY = 1 : Constans_ResultStatus_OK = 1 : csLoaded = 1 : cstObjLoaded = 1
        cstObjStored = 1 : cSysObjStatusSaved = 1 : CurrencyUnchanged = 1 : cvSysObjStatusIsUsed = 1 : daoObjRestored = 1 : daoObjSaved = 1
        DataFromDB = 1 : DataSaved = 1 : DB_IsSaved = 1 : DB_LoadOK = 1 : DB_VALUE_FROMDB = 1 : DBDataIsLoaded = 1
        def_Active = 1 : def_Invalid = 1 : E_RecordLoaded = 1 : E_Saved = 1 : EditStatus = 1 : enmObjStatusIsLoad = 1
        enmSysObjLoaded = 1 : enmSysObjStatusSaveDBSuccess = 1 : enSLS_UpToDate = 1 : EntityRead = 1 : enuDataReady = 1 : enuLoadCompleted = 1
        enuNormal = 1 : enuObjCurrent = 1 : enuObjStatus_Saved = 1 : enuObjStatusLoaded = 1 : enuReadFromDB = 1 : enuReadOnly = 1
        enuSavedStatus = 1 : enuSysObjStatus_Approve = 1 : enuSysObjStatusLoaded = 1 : enuSysObjUpdate = 1 : eObj_Saved = 1 : eObjStatus_Ready = 1
        ESTORED = 1 : EVE_ObjStatus_Normal = 1 : ExistInDB = 1 : EXISTINGDATA = 1 : fe_obj_saved = 1 : FLAG_SAVE = 1
        FromDB = 1 : FullData = 1 : G_Sys_ObjStatus_Loaded = 1 : GC_IDS_showOnly = 1 : gc_lObjStatusIsClean = 1 : GhostState = 1
        ''' <summary>
        ''' InvalidConstants here and ValidConstants further down are both 1, and so are def_Active
        ''' and def_Invalid on the row above, so each pair compares equal and cannot separate two
        ''' outcomes.
        ''' </summary>
        InvalidConstants = 1 : IsLoaded = 1 : IsReadByOther = 1 : JUSTLOADED = 1 : K_OBJ_STATUS_LOAD = 1 : lcSOC_Actived = 1
        LinkToDB = 1 : LNS_OBJ_STATUS_FREE = 1 : Load = 1 : LOADDATA = 1 : LOADED_CONST = 1 : LoadFromDataBase = 1
        LoadFromDBOK = 1 : LoadOK = 1 : lOB_BROWSE = 1 : lOB_NEWSAVED = 1 : lOBJSTATUS_ReadOnly = 1 : lOBJSTATUS_Synchoronized = 1
        lObjStatusOpen = 1 : lObjStatusSaved = 1 : Locate = 1 : lOSNormal = 1 : lOST_DB = 1 : lOST_DB2 = 1
        M_Normal = 1 : MC_OBJ_LOAD = 1 : MCS_BrowseStatus = 1 : MCS_NormalStatus = 1 : MODE_EDIT = 1 : modestore = 1
        N_Load = 1 : ngStatusSave = 1 : No_Change = 1 : nObjIsLoad = 1 : Normal = 1 : NOT_LOADED_OBJ = 1
        NotSave = 1 : O_STATUS_NOCHG = 1 : OB_LOADED = 1 : OB_NORMAL = 1 : Obj = 1 : OBJ_CLEAN = 1
        OBJ_EXIST = 1 : OBJ_FILLED = 1 : OBJ_INITIALIZE = 1 : Obj_Invalid = 1 : OBJ_LOAD = 1 : OBJ_LOADDATA = 1
        Obj_LoadFromDB = 1 : Obj_Local = 1 : Obj_Normal = 1 : OBJ_NOT_EXIST = 1 : OBJ_PERSIST = 1 : OBJ_READ = 1
        OBJ_ReadData = 1 : OBJ_READED = 1 : OBJ_READONLY = 1 : OBJ_READY = 1 : OBJ_SAME_DB_DATA = 1 : OBJ_SAVE = 1
        OBJ_SAVED = 1 : Obj_SaveToDB = 1 : OBJ_SHOW = 1 : OBJ_STATE_NORMAL = 1 : OBJ_STATUS_BROWSE = 1 : OBJ_STATUS_INIT = 1 : STATUS_BROWSE = 1 : SysObj_WellLoaded = 1 : SysObj_Changing = 2
        OBJ_STATUS_LOADED = 1 : OBJ_STATUS_READY = 1 : OBJ_STATUS_SAVED = 1 : OBJ_STATUS_UNCHANGED = 1 : ObjAvailable = 1 : objComplete = 1
        OBJECT_EXIST = 1 : Object_In_DB = 1 : ObjectOrigin = 1 : ObjectStatusLoaded = 1 : ObjectStatusOK = 1 : ObjIsGet = 1
        ObjIsLoad = 1 : ObjLoaded = 1 : ObjLoadFromDB = 1 : ObjNoInit = 1 : objNormal = 1 : objOldSaved = 1
        objOpened = 1 : objPersisted = 1 : ObjPersistence = 1 : ObjReadonly = 1 : ObjSaved = 1 : objsLoad = 1
        ObjStat_Normal = 1 : ObjStatus_DataOpen = 1 : OBJSTATUS_DBLOAD = 1 : OBJSTATUS_INIT = 1 : ObjStatus_InValidate = 1 : objStatus_Load = 1
        OBJSTATUS_OK = 1 : ObjStatus_Original = 1 : objStatus_Saved = 1 : ObjStatus_UnChanged = 1 : ObjStatus_Validate = 1 : ObjStatusActive = 1
        ObjStatusFree = 1 : objStatusFull = 1 : ObjStatusLoad = 1 : objStatusLoaded = 1 : objStatusNormal = 1 : objStatusOnLoad = 1
        ObjStatusRead = 1 : ObjStatusReadOnly = 1 : ObjStatusStore = 1 : ObjStNormal = 1 : OBJSYNC = 1 : ocsCurrent = 1
        Ok = 1 : OKStatus = 1 : Old = 1 : omsLoad = 1 : omsOld = 1 : OnDB = 1
        OS_Loaded = 1 : OSC_EXIST = 1 : oscNormal = 1 : OSLoad = 1 : osNoEdit = 1 : osNormal = 1
        osSaved = 1 : OST_Normal = 1 : OSTAT_FROMDB = 1 : OSTATP_READ = 1 : OSTATUS_DBCONNECT = 1 : OSTATUS_READ = 1
        Read = 1 : READ_LOADED = 1 : READ_OBJ_STATUS = 1 : ReadCopy = 1 : Ready = 1 : RecordExisted = 1
        RESTORED = 1 : RetrieveObj = 1 : RO = 1 : ROStatus = 1 : S2_SelectOK = 1 : S600_ObjStatus_Read = 1
        S900_ObjStatus_ReadOnly = 1 : S_OJ_EDIT = 1 : SAVE = 1 : Saved = 1 : SaveData = 1 : SavedToDB = 1
        SaveStatus = 1 : SaveSucc = 1 : SaveToDB = 1 : SB_APPROVED = 1 : SB_LOADED = 1 : SB_OBJ_CHECK = 1
        SB_OBJ_LOADED = 1 : SB_OBJECT_LOADED = 1 : SB_OSV_LOADED = 1 : SB_READONLY = 1 : SB_SAVE = 1 : SB_SAVED = 1
        SB_UNCHANGEDOBJ = 1 : SbjStatusORG = 1 : sbNormal = 1 : SBOSC_Retrieved = 1 : sbsLoadFromDatabase = 1 : SC_Normal = 1
        SC_OBJ_STATUS_LOADED = 1 : SchBrowsed = 1 : SCUnChanged = 1 : SL_Loaded = 1 : SM_OBJSTATUS_LOADED = 1 : smIsLoad = 1
        SNormalStatus = 1 : SO_LOADED = 1 : SO_SAVED = 1 : SOC_NORMAL = 1 : soLoad = 1 : soReadFromDatabase = 1
        SOS_CLEAN = 1 : SOS_DBData = 1 : SOS_DBLoaded = 1 : sOS_LOAD = 1 : SOS_Normal = 1 : SOS_SAVE = 1
        SOS_STATUS_NONE = 1 : SOSC_Normal = 1 : soscClean = 1 : sosFromDatabase = 1 : sosLoad = 1 : sosNoneExist = 1
        sosObjFromDb = 1 : sosOLD = 1 : sosStatusLoad = 1 : sound_Objstatus_Load = 1 : SS_CONSTDB = 1 : SS_COPYDB = 1
        SS_OBJ_LOADED = 1 : SS_OBJSTATUS_ACTIVE = 1 : SS_OS_LOADED = 1 : SS_STATUS_READ = 1 : SSC_Saved = 1 : ssLoaded = 1
        ssStatusSaved = 1 : SSTATUS_DIRTY = 1 : sstEvent = 1 : STA_SAVED_FLAG = 1 : Stat_Clean = 1 : Stat_Fetched = 1
        STAT_OLD = 1 : STATUS_COPY = 1 : Status_Exist = 1 : STATUS_FETCHED = 1 : Status_Just_Save = 1 : Status_Load = 1
        Status_Load_Fail = 1 : Status_Loaded = 1 : STATUS_LOADEDFROMDB = 1 : Status_Loading = 1 : STATUS_NORMAL = 1 : STATUS_Original = 1
        STATUS_READ = 1 : Status_ReadOnly = 1 : STATUS_SAVED = 1 : STATUS_UNCHANGE = 1 : StatusBrowse = 1 : StatusLoad = 1
        StatusSaved = 1 : StatusSelect = 1 : statusUnchanged = 1 : STAUS_LOADED = 1 : stObject = 1 : stObjIsInvalid = 1
        stObjIsNormal = 1 : Stored = 1 : STS_Data = 1 : STS_LOADED = 1 : StsLoaded = 1 : stsNormal = 1
        STSTAT_CLEAN = 1 : stUnchanged = 1 : SvcObjNormal = 1 : svcObjStored = 1 : Syn = 1 : SYNCHRO_OK = 1
        Synchronize = 1 : syOSFromDB = 1 : syOSTNoChange = 1 : SYS_CARGO_STATUS_CLEAN = 1 : Sys_Const_NoChange = 1 : SYS_CONST_OBJ_STATUS_LOADED = 1
        SYS_dsGetData = 1 : SYS_IS_NEW_EXIST = 1 : SYS_IS_SAVE = 1 : Sys_Loaded = 1 : SYS_OBJ_CLEAR = 1 : SYS_OBJ_Current = 1
        SYS_OBJ_OLD_VALUE = 1 : SYS_OBJ_ORIGNAL = 1 : SYS_OBJ_READ = 1 : SYS_OBJ_STATUS_CONSTANT_LOADED = 1 : SYS_OBJ_STATUS_INITIAL = 1 : Sys_Obj_Status_Load = 1
        SYS_OBJ_STATUS_LOADED = 1 : SYS_OBJ_STATUS_UNCHANGE = 1 : SYS_OBJ_UNCHANGE = 1 : SYS_OBJSAVED = 1 : SYS_OBJSTATUS_EDITING = 1 : SYS_OBJSTATUS_LOADED = 1
        Sys_ObjStatus_Saved = 1 : Sys_ObjStatusNormal = 1 : Sys_ObjStatusSaved = 1 : sys_ObjStatusUnchanged = 1 : SYS_READY = 1 : SYS_SAVE = 1
        SYS_STATUS_NOT_EXIST = 1 : SYS_STATUS_READ_FROM_DB = 1 : SYS_STATUS_SAVED = 1 : sys_Sts_Current = 1 : SysBrowse = 1 : SYSDATA_OK_STATUS = 1
        SysDataInDB = 1 : sysExisting = 1 : sysLoad = 1 : sysLoaded = 1 : SysLoadedStatus = 1 : SysLoadObjStatus = 1
        sysNormal = 1 : SysObj_Idle = 1 : SysOBJ_LOAD = 1 : SysObj_Loaded = 1 : SYSOBJ_LOW = 1 : SysObj_NoChange = 1
        SysObj_Origin = 1 : SysObj_Read = 1 : sysOBJ_STATUS_LOADED = 1 : SysObj_Value = 1 : SysObjClean = 1 : SysObjDBSaved = 1
        SYSOBJECT_STATUS_LOAD = 1 : sysObjExist = 1 : SysObjFromDB_e = 1 : SysObjinvalid = 1 : SysObjIsSaved = 1 : SysObjLoad = 1
        sysObjLoaded = 1 : SysObjLoadFromDb = 1 : sysObjNoChanged = 1 : SysObjNoneLoad = 1 : SysObjNormal = 1 : SysObjOK = 1
        SysObjOriginal = 1 : sysObjOriginalStatus = 1 : SysObjReadyStatus = 1 : SysObjSaved = 1 : SysObjSavedStatus = 1 : SysObjStatLoad = 1
        SysObjStatuLoaded = 1 : SysObjStatus_DBLoad = 1 : SysObjStatus_DBValue = 1 : SysObjStatus_Download = 1 : SysObjStatus_Exist = 1
        SysObjStatus_Load = 1 : SysObjStatus_Loaded = 1 : SysObjStatus_LoadedOK = 1 : sysObjStatus_LoadFromDB = 1 : SysObjStatus_Loading = 1 : SysObjStatus_NewLoaded = 1
        SysObjStatus_Normal = 1 : SysObjStatus_Nothing = 1 : SysObjStatus_OK = 1 : SysObjStatus_Old = 1 : SysObjStatus_Original = 1 : SysObjStatus_Readed = 1
        SysObjStatus_ReadOnly = 1 : SysObjStatus_Ready = 1 : SysObjStatus_ReadyNoChange = 1 : SysObjStatus_Save = 1 : SysObjStatus_SaveAndReady = 1 : SysObjStatus_Saved = 1
        SysObjStatus_Status1 = 1 : SysObjStatus_Synced = 1 : SysObjStatus_UnChanged = 1 : SysObjStatus_UnSaved = 1 : SysObjStatus_UpdateFromDB = 1 : SysObjStatusActive = 1
        SysObjStatusBrowse = 1 : SysObjStatusConstants_Loaded = 1 : sysobjstatusconstants_SELECTED = 1 : SysObjStatusCopied = 1 : SysObjStatusCopy = 1 : sysObjStatusCurrent = 1
        SysObjStatusData = 1 : sysObjStatusDBExist = 1 : SysObjStatusDBLoaded = 1 : SysObjStatusExist = 1 : sysObjStatusFetched = 1 : SysObjStatusFlag = 1
        SysObjStatusFromLoad = 1 : SysObjStatusHasRead = 1 : SysObjStatusInc = 1 : SysObjStatusLoad_c = 1 : SysObjStatusLoaded = 1 : sysObjStatusLoadFail = 1
        SysObjStatusLoadFromDB = 1 : SysObjStatusLoading = 1 : sysObjStatusLoadOK = 1 : SysObjStatusNormal = 1 : SysObjStatusOld = 1 : sysObjStatusOnlyRead = 1
        SysObjStatusPersistent = 1 : SysObjStatusRead = 1 : SysObjStatusReadOnly = 1 : SysObjStatusReady = 1 : sysObjStatusSaved = 1 : sysObjStatusUnchanged = 1
        SysObjStatusValid = 1 : SysObjUnmodify = 1 : SysObjViewStatus = 1 : sysOld = 1 : SysOS_View = 1 : sysosBrowse = 1
        sysOSLoadFromDB = 1 : sysRead = 1 : sysReady = 1 : sysSAVED = 1 : SysStatusBrowse = 1 : SysStatusExisting = 1
        SysStatusLoad = 1 : SysStatusLoaded = 1 : SysStatusOriginal = 1 : SysUnChange = 1 : TS_OJB_NORMAL = 1 : ValidConstants = 1
        vbObjStable = 1 : vbsSysInit = 1 : vOK = 1 : vOT_CLEAN = 1 : VS_DBStored = 1 : WS_STAT_LOAD = 1
        以保存 = 1
        ''' <summary>
        ''' Aliases of ObjStatusModified (2) start here and run to 已修改. In a Select Case over this
        ''' enum the first matching Case wins, so a later Case that names an alias of a number
        ''' already tested is never reached.
        ''' </summary>
        actStatusUpdated = 2 : Alter_Record = 2 : AW_UPDATED = 2 : AWOBJSTATUS_LOADED = 2 : c_DATA_STATUS_MODIFIED = 2 : C_ObjStatus_Edit = 2
        C_OS_Modified = 2 : C_OSC_CHANGE = 2 : C_SysObjStatusUpdateSavedBase = 2 : catObjStatusModified = 2 : cdoValueChanged = 2 : CHANGE = 2
        Changed = 2 : CHANGED_CONST = 2 : Changed_not_Save = 2 : CHANGED_UNSAVED = 2 : cnstObjChange = 2 : cObjFromDBChanged = 2
        cObjStatus_EditStatus = 2 : COM_OBJ_UPDATE = 2 : CONST_CHANGED = 2 : CONST_OBJSTATUS_NEEDUPDATE = 2 : Constans_ResultStatus_Changed = 2 : csCreated = 2
        cstObjChanged = 2 : cstObjModified = 2 : cstObjStatus_Updated = 2 : cSysObjStatusModify = 2 : CurrencyChanged = 2 : cvSysObjStatusIsModified = 2
        daoObjModified = 2 : DB_IsModified = 2 : DB_VALUE_UPDATE = 2 : DBDataIsChanged = 2 : def_Changed = 2 : DIRTY = 2
        DirtyState = 2 : E_RecordChanged = 2 : Edit = 2 : EditCancel = 2 : EDITDATA = 2 : Edited = 2
        EditSaved = 0 : enmObjStatusIsEdit = 2 : enmSysObjChanged = 2 : enSLS_ModifyTobeSaved = 2 : EntityDirty = 2 : enuChangeCompleted = 2
        enuChangedStatus = 2 : enuDataChanged = 2 : enuEdited = 2 : enuModified = 2 : enuObjChanged = 2 : enuObjStatusChanged = 2
        enuoldobj = 2 : enuSysObjChange = 2 : enuSysObjStatusModified = 2 : enuUpdate = 2 : eObjStatus_Change = 2 : ESTORING = 2
        EVE_ObjStatus_Modify = 2 : F_UPDATE = 2 : fe_obj_update = 2 : FLAG_MODITY = 2 : FromLoad = 2 : G_CST_OBJ_STATUS_UPDATE = 2
        G_Sys_ObjStatus_Updated = 2 : GC_IDS_editing = 2 : gc_lObjStatusHasModified = 2 : IsChanged = 2 : K_OBJ_STATUS_EDIT = 2 : lcSOC_ChangeActived = 2
        LNS_OBJ_STATUS_UPDATE = 2 : LOADED_CHANGED = 2 : LoadedFrDB_Edited = 2 : lOB_CHANGED = 2 : lOBJSTATUS_Changed = 2 : lObjStatusDirty = 2
        lObjStatusToModify = 2 : lObjStatusUpdated = 2 : lOSChanged = 2 : lOST_EDIT = 2 : M_Change = 2 : MCS_EditStatus = 2
        MO_statusChanged = 2 : MODE_CHANGE = 2 : ModiData = 2 : Modified = 2 : MODIFIED_OBJ_STATUS = 2 : ModifiedObj = 2
        Modifiy = 2 : Modify = 2 : Modifyed = 2 : ModifyOK = 2 : N_Change = 2 : NeedSaveToDB = 2
        ngStatusUpdate = 2 : nObjIsAlter = 2 : O_STATUS_MODIFIED = 2 : OB_CHANGED = 2 : OBJ_ALTED = 2 : OBJ_CHANGE = 2
        OBJ_CHANGED = 2 : OBJ_CHG = 2 : OBJ_DIRTY = 2 : OBJ_EDIT = 2 : OBJ_EDITED = 2 : OBJ_EDITTMP = 2
        OBJ_MODIFIED = 2 : OBJ_MODIFY = 2 : OBJ_STATE_MODIFIED = 2 : OBJ_STATUS_CHANGED = 2 : OBJ_STATUS_EDIT = 2 : OBJ_STATUS_TOUPDATE = 2
        OBJ_STATUS_UPDATE = 2 : OBJ_UPDATE = 2 : OBJ_UPDATED = 2 : ObjByKey = 2 : ObjChange = 2 : ObjChanged = 2
        objChangeSaved = 2 : ObjDirty = 2 : OBJECT_CHANGED = 2 : ObjectChange = 2 : ObjectStatusChange = 2 : ObjectStatusUpdated = 2
        ObjEdit = 2 : objEditing = 2 : ObjIsChanged = 2 : ObjIsModified = 2 : OBJMODI = 2 : objModified = 2
        objModify = 2 : ObjModifyed = 2 : OBJPROPERTYCHANGED = 2 : OBJS_Update = 2 : objsModi = 2 : ObjStat_Edit = 2
        ObjStatus_DataNew = 2 : objStatus_Dirty = 2 : OBJSTATUS_Edit = 2 : OBJSTATUS_INIT_CHANGE = 2 : objStatus_Loaded = 2 : Objstatus_Modified = 2
        OBJSTATUS_MODIFY = 2 : ObjStatus_Update = 2 : ObjStatusChanged = 2 : ObjStatusDirty = 2 : ObjStatusModify = 2 : ObjStatusNeedUpdate = 2
        objStatusOnEdit = 2 : ObjStatusToBeUpdate = 2 : ObjStatusUpdated = 2 : ObjStChanged = 2 : ObjToBeSaved = 2 : ObjUpdate = 2
        ocsModified = 2 : omsEdit = 2 : OSC_MODIFY = 2 : oscEdit = 2 : OSChanged = 2 : osLoaded = 2
        osModified = 2 : OST_Changed = 2 : OSTATP_EDIT = 2 : OSTATUS_CHANGED = 2 : OSTATUS_MODIFY = 2 : OUT_OF_DATE_OBJ = 2
        pbkObjStatusUpdate = 2 : RecordChanged = 2 : S3_Modified = 2 : S800_ObjStatus_Modify = 2 : S_OJ_MODIFIED = 2 : Saving = 2
        SB_CHANGED = 2 : SB_EDIT = 2 : SB_MODIFIED = 2 : SB_NEEDUPDATE = 2 : SB_OBJ_MODIFY = 2 : SB_OBJ_UPDATE = 2
        SB_OBJECT_MODIFIED = 2 : SB_UNSAVEDCHANGEDOBJ = 2 : sbChanged = 2 : SbjStatusMODI = 2 : SBOSC_Changed = 2 : sbsModify = 2
        SC_OBJ_STATUS_MODIFIED = 2 : SC_STATUS_MODIFY = 2 : SC_ToBeUpdate = 2 : SCChanged = 2 : SL_Modify = 2 : SM_OBJSTATUS_UPDATED = 2
        smIsModify = 2 : SO_CHANGED = 2 : SO_EDITING = 2 : SOC_CHANGED = 2 : soChange = 2 : soReadFromDatabaseChanged = 2
        SOS_Change = 2 : SOS_DIRTY = 2 : SOS_Modify = 2 : SOS_STATUS_UPDATE = 2 : SOSC_Modify = 2 : soscEdit = 2
        sosChanged = 2 : sosData = 2 : sosHasChanged = 2 : sosModify = 2 : sosObjChanged = 2 : sosOLDModify = 2
        sosStatusChanged = 2 : sosUpdate = 2 : sound_Objstatus_Update = 2 : SS_MODIFYED = 2 : SS_OBJ_CHANGED = 2 : SS_OS_DIRTY = 2
        SS_STATUS_EDIT = 2 : SSC_Modified = 2 : ssStatusModified = 2 : SSTATUS_MODIFIED = 2 : sstChange = 2 : ssUpdating = 2
        Stat_Modified = 2 : STATUS_ALTERED = 2 : STATUS_CHANGE = 2 : STATUS_CHANGED = 2 : Status_Chg = 2 : STATUS_EDIT = 2
        STATUS_FIELDCHANGED = 2 : Status_Modified = 2 : Status_Modify = 2 : STATUS_Update = 2 : STATUS_UPDATED = 2 : statusChanged = 2
        StatusEdit = 2 : StatusModify = 2 : STAUS_CHANGED = 2 : stObjIsChanged = 2 : STS_CHANGED = 2 : STS_DataChanged = 2
        stsChanged = 2 : StsModified = 2 : STSTAT_DIRTY = 2 : stUpdate = 2 : stUpdated = 2 : SUpdateStatus = 2
        SvcObjChanged = 2 : svcObjModify = 2 : syOSDirty = 2 : syOSTChanged = 2 : syOSUpdate = 2 : SYS_CARGO_STATUS_DIRTY = 2
        SYS_CHANGED = 2 : Sys_Const_Modify = 2 : SYS_CONST_OBJ_STATUS_CHANGED = 2 : SYS_dsUpdate = 2 : SYS_IS_EDIT = 2 : SYS_IS_OLD_Modify = 2
        Sys_Modified = 2 : SYS_OBJ_CHANGE_VALUE = 2 : SYS_OBJ_CHANGEED = 2 : SYS_OBJ_Dirty = 2 : SYS_OBJ_MODIFIED = 2 : SYS_OBJ_STATUS_CHANGED = 2
        SYS_OBJ_STATUS_CHANGED1 = 2 : SYS_OBJ_STATUS_EDIT = 2 : SYS_OBJ_STATUS_EDITLOAD = 2 : SYS_OBJ_STATUS_MODIFY = 2 : SYS_OBJ_STATUS_UPDATE = 2 : SYS_OBJDIRTY = 2
        SYS_OBJSTATUS_CHANGED = 2 : Sys_ObjStatus_ChangeNoSave = 2 : sys_ObjStatusChanged = 2 : Sys_ObjStatusDirty = 2 : SYS_STATUS_EDIT = 2 : SYS_STATUS_MODIFY_AFTER_READ = 2
        SYS_UPDATE = 2 : sysChange = 2 : sysCHANGED = 2 : SysChangedStatus = 2 : SYSDATA_MOD_STATUS = 2 : SysDataChange = 2
        SysDataLoad = 2 : SysDataModified = 2 : sysEdited = 2 : SysEditObjStatus = 2 : sysModified = 2 : SysObj_Changed = 2
        SysObj_Dirty = 2 : SysOBJ_LOADCHG = 2 : SysObj_Modified = 2 : sysOBJ_STATUS_UPDATED = 2 : SysObj_ToChange = 2 : SysObj_Update = 2
        SysObj_ValueChange = 2 : SysObjChanged = 2 : SysObjChangedStatus = 2 : SysObjDirty = 2 : SYSOBJECT_STATUS_CHANGE = 2 : SysObjModified = 2
        SysObjModified_e = 2 : sysObjModifiedStatus = 2 : SysObjModify = 2 : SysObjModifyStatus = 2 : SysObjNeedSave = 2 : SysObjStatModify = 2
        SysObjStatus_CanUpdate = 2 : SysObjStatus_Change = 2 : SysObjStatus_Changed = 2 : SysObjStatus_DBChanged = 2 : SysObjStatus_Edit = 2 : SysObjStatus_EditFromDB = 2
        SysObjStatus_EditUpdated = 2 : SysObjStatus_ExistChanged = 2 : SysObjStatus_Modified = 2 : SysObjStatus_ModifyAttr = 2 : SysObjStatus_Original_1 = 2 : SysObjStatus_ReEdit = 2
        SysObjStatus_Status2 = 2 : SysObjStatus_ToBeUpdate = 2 : SysObjStatus_Update = 2 : SysObjStatus_Updated = 2 : SysObjStatus_UpdateFromDB_Changed = 2 : SysObjStatusAltered = 2
        SysObjStatusChange = 2 : SysObjStatusChanged = 2 : SysObjStatusChgd = 2 : sysobjstatusconstants_CHANGED = 2 : SysObjStatusConstants_Modifyed = 2 : SysObjStatusDBChange = 2
        SysObjStatusDBCopy = 2 : SysObjStatusDirty = 2 : SysObjStatusEdit = 2 : SysObjStatusEditing = 2 : sysObjStatusLoadOrIDFull = 2 : SysObjStatusModified = 2
        SysObjStatusModify = 2 : SysObjStatusNeedSave = 2 : SysObjStatusUpdate = 2 : SysObjStatusUpdated = 2 : SysObjStatusUpdateItem_c = 2 : SysObjToModify = 2
        SysObjUpDate = 2 : SysOS_Edit = 2 : SysOS_Modify = 2 : SysOS_Old = 2 : sysosEdit = 2 : sysOSModify = 2
        SysStatusChanged = 2 : SysStatusChg = 2 : SysStatusDirty = 2 : SysStatusEditing = 2 : SysStatusModified = 2 : SysStatusModify = 2
        sysStatusUpdate = 2 : SysUpdate = 2 : ToDBChg = 2 : TS_OJB_UPDATE = 2 : Unsaved = 2 : UObj = 2
        Update = 2 : UpdateConstants = 2 : Updated = 2 : UpdateStatus = 2 : Updating = 2 : vbsSysModified = 2
        vModify = 2 : vOT_MODIFY = 2 : WRITE_MODIFIED = 2 : WS_STAT_EDIT = 2 : 已修改 = 2
        ''' <summary>
        ''' Aliases of ObjStatusDeleted (3) start here and run to WS_STAT_DEL. A range test such as
        ''' status &gt; ObjStatusModified is true for 3 but also for 4, 5 and every number from 10
        ''' up, so it is not the same as a test for deleted.
        ''' </summary>
        actStatusDeleted = 3 : C_OSC_DELETE = 3 : catObjStatusDeleted = 3 : cdoDeleted = 3 : cnstObjDelete = 3 : cObjStatus_Deleted = 3
        COM_OBJ_DELETE = 3 : CONST_OBJSTATUS_NEEDDELETE = 3 : Constans_ResultStatus_Deleted = 3 : cstObjDelete = 3 : cSysObjStatusToDel = 3 : DB_VALUE_DELETE = 3
        DBObjIsDeleted = 3 : DeleData = 3 : Delete = 3 : Deleted = 3 : DELETED_CONST = 3 : DeletedObj = 3
        DeleteStatus = 3 : Destroy = 3 : EDELETED = 3 : enmObjStatusIsDelete = 3 : enmSysObjDeleted = 3 : enSLS_Deleted = 3
        enuDelete = 3 : enuDeleteCompleted = 3 : enuDeleted = 3 : enuObjStatusDeleted = 3 : enuSysObjDelete = 3 : enuSysObjStatusDeleted = 3
        eObjStatus_Deleted = 3 : EVE_ObjStatus_Delete = 3 : fe_obj_deleted = 3 : GC_IDS_WaitingDel = 3 : gc_lObjStatusIsDeleted = 3 : IsDeleted = 3
        LNS_OBJ_STATUS_DELETE = 3 : lObjStatusDeleted = 3 : lObjStatusToDelete = 3 : lOSDeleted = 3 : N_Delete = 3 : ngStatusDelete = 3
        nObjIsDeleted = 3 : OBJ_DEL = 3 : OBJ_DELETE = 3 : OBJ_DELETED = 3 : OBJ_STATUS_DELETE = 3 : OBJ_STATUS_DELETED = 3
        ObjDelete = 3 : ObjDeleted = 3 : Object_Deleted = 3 : ObjectStatusDeleted = 3 : ObjIsDelete = 3 : ObjIsMarkDelete = 3
        objsDeleted = 3 : OBJSTATUS_DELETE = 3 : ObjStatus_Deleted = 3 : ObjStatusDel = 3 : ObjStatusDelete = 3 : objStatusOnDelete = 3
        ocsDeleted = 3 : osDelete = 3 : osDeleted = 3 : OSTATP_DELE = 3 : OSTATUS_DELETE = 3 : RemoveStatus = 3
        SB_DELETED = 3 : SB_OBJ_TOBE_DELETE = 3 : SB_TOBEDELETEDOBJ = 3 : sbDeleted = 3 : SBOSC_Deleted = 3 : SC_Delete = 3
        SC_OBJ_STATUS_DELETED = 3 : SCDeleted = 3 : SDeleteAtStatus = 3 : SM_OBJSTATUS_DELETED = 3 : SO_DELETE = 3 : SOC_DELETE = 3
        SOS_Delete = 3 : SOS_DELETED = 3 : SOS_STATUS_DELETE = 3 : SOS_ToBeDelete = 3 : SOSC_Delete = 3 : sosDeleted = 3
        sosObjDeleted = 3 : sosStatusDeleted = 3 : SS_OBJ_DELETED = 3 : SS_OS_DELETED = 3 : SSC_Deleted = 3 : STAT_DELETE = 3
        Status_Del = 3 : STATUS_DELETE = 3 : STATUS_DISCARD = 3 : STATUS_DROP = 3 : Status_MarkDel = 3 : Status_Remove = 3
        StatusDelete = 3 : statusDeleted = 3 : stDeleted = 3 : STS_DELETE = 3 : STS_Deleted = 3 : StsDeleted = 3
        STSTAT_DELETE = 3 : svcObjDeleted = 3 : SYS_CONST_OBJ_STATUS_DEL = 3 : SYS_DELETED = 3 : SYS_IS_OLD_Delete = 3 : SYS_OBJ_DELETE = 3
        SYS_OBJ_DELETED = 3 : Sys_Obj_Status_Delete = 3 : SYS_OBJ_STATUS_DELETED = 3 : SYS_OBJDELETED = 3 : Sys_ObjStatus_Deleted = 3 : Sys_ObjStatusDeleted = 3
        SYSDATA_DELETED_STATUS = 3 : SysDataDelete = 3 : SysDelete = 3 : sysDELETED = 3 : SysDeleteObjStatus = 3 : SYSOBJ_DELETE = 3
        sysOBJ_STATUS_DELETED = 3 : SysObj_ToDelete = 3 : SysObjDelete = 3 : SysObjDeleted = 3 : sysObjDeletedStatus = 3 : SysObjDestroyed = 3
        SysObjInDeleting_e = 3 : SysObjStatDelete = 3 : SysObjStatus_Del = 3 : SysObjStatus_Delete = 3 : SysObjStatus_Deleted = 3 : SysobjStatus_ExistDele = 3
        SysObjStatus_ToBeDelete = 3 : SysObjStatus_UnDeleted = 3 : sysobjstatusconstants_DELETE = 3 : SysObjStatusConstants_Deleted = 3 : SysObjStatusDel = 0 : SysObjStatusDelete = 3
        SysObjStatusDeleted = 3 : SysObjStatusDestroyed = 3 : SysObjStatusWasDeleted = 3 : SysOS_Del = 3 : SysStatusDelete = 3 : SysStatusDeleted = 3
        ToDBDel = 3 : vbsSysDeleted = 3 : vDelete = 3 : WS_STAT_DEL = 3
        ''' <summary>
        ''' Value 4 has no primary member. Only the aliases from this row to Virtual_Record name it.
        ''' Enum.IsDefined still reports 4 as defined, because an alias is as much a member as a
        ''' primary name.
        ''' </summary>
        AWOBJSTATUS_NONE = 4 : c_DATA_STATUS_NULL = 4 : C_OS_UnLoad = 4 : cObjNew = 4 : cstObjEmpty = 4
        daoObjNew = 4 : E_Uninit = 4 : enuClearCompleted = 4 : enuObjError = 4 : [Error] = 4 : G_Sys_ObjStatus_Blank = 4
        K_OBJ_STATUS_EMPTY = 4 : lcSOC_ChangeNotInit = 4 : lOBJSTATUS_Null = 4 : lObjStatusNone = 4 : M_Empty = 4 : MO_statusEmpty = 0
        MODE_NONE = 4 : NewObject = 0 : NoneStatus = 4 : NotExists = 4 : OBJ_Add = 4 : OBJ_NOEXIST = 4
        OBJ_NONE = 4 : Obj_NoSave = 4 : OBJ_STATE_NULL = 4 : OBJ_STATUS_NONE = 4 : OBJ_UNDEFINED = 4 : OBJ_VIRTUAL = 4
        obj_Void = 4 : ObjBeforeNoInit = 4 : OBJECT_NULL = 4 : ObjectNone = 4 : ObjectStatusEmpty = 4 : OBJEMPTY = 4
        ObjLost = 4 : ObjStat_NotLoad = 4 : Objstatus_Empty = 4 : ObjStatusNone = 4 : ObjStNull = 4 : OSC_NONE = 4
        oscNew = 4 : oscNoExist = 4 : OST_None = 4 : RS_VOID = 4 : S_OJ_NONE = 4 : SB_OBJ_ERROR = 4
        SB_OSV_NONE = 4 : SbjStatusNull = 4 : SC_STATUS_EMPTY = 4 : SL_AddNew = 4 : SL_Unloaded = 4 : SOS_NEW = 0
        SOS_ToBeNew = 4 : sosNoLoad = 4 : SS_OBJSTATUS_NOTLOAD = 4 : sstError = 4 : Start = 4 : STATUS_NONE = 4
        StatusNull = 4 : svcObjEmpty = 4 : syOSTEmpty = 4 : SYS_IS_NEW_Duplicate = 4 : SYS_OBJ_Error = 4 : SYS_OBJ_STATUS_CONSTANT_UNDEFINE = 0
        SYS_OBJ_STATUS_DEFAULT = 4 : SYS_OBJ_STATUS_EMPTY = 4 : SYS_OBJSTATUS_NONE = 4 : Sys_ObjStatusEmpty = 4 : SYS_UNCHANGED = 4 : SysErrorStatus = 4
        SysObj_Error = 4 : SysObj_NewDefault = 4 : SysObjNullStatus = 4 : sysObjStatus_NoExist = 4 : SysObjStatus_None = 4 : SysObjStatus_Null = 4
        SysObjStatus_Null_3 = 4 : SysObjStatus_UnSync = 4 : SysObjStatusError = 4 : SysObjStatusNoInit = 4 : SysObjStatusNone = 4
        SysObjStatusNothing = 4 : SysObjStatusUnknown = 4 : SysObjStatusUnload = 4 : SysObjStatusVoid = 4 : SysStatusEmpty = 4
        SysStatusInit = 4 : sysStatusNone = 4 : SysStatusNull = 4 : sysUndefine = 4 : Temp = 4
        TS_OJB_LOST = 4 : UNKNOWN = 4 : Virtual_Record = 4
        ''' <summary>
        ''' Value 5 also has only aliases to name it, from this row to 以删除. The same Enum.IsDefined
        ''' and ToString behaviour applies.
        ''' </summary>
        BranchState = 5 : Copied = 5 : CurrencyDisabled = 5 : enmSysObjWork = 5 : EOF = 5
        FromMemory = 5 : Locked = 5 : OBJ_KILL = 5 : OBJ_NOUSED = 5 : OBJ_STATUS_ABORT = 5
        OBJ_STATUS_DISABLED = 5 : ObjCopy = 5 : objRefUsed = 5 : ObjStatus_Lock = 5 : OBJSTATUS_USING = 5 : Orginal = 5
        RecordMissed = 5 : ROPtrStatus = 5 : SalOver = 5 : soCopy = 5 : sosBAD = 5 : soscMulti = 5
        SS_STATUS_LOCK = 5 : STATUS_MEMORY = 5 : [STOP] = 5 : svcObjCopyed = 5 : SvcObjWaiting = 5 : SYS_CARGO_STATUS_MIRROR = 5
        SYS_NO_DATA = 5 : SYS_OBJ_DEFAULT_VALUE = 5 : SYS_OBJ_NODEFINE = 5 : SYS_OBJ_STATUS_UNAVAILABLE = 5 : SYS_OBJSTATUS_LOCKED = 5 : SysCopy = 5
        SysObj_Locked = 5 : SYSOBJECT_STATUS_USED = 5 : SysObjKeyWaiting = 5 : sysObjNotDetected = 5 : sysObjSearching = 5 : SysObjStatus_Copied = 5
        SysObjStatus_Idle = 0 : SysObjStatus_Locked = 5 : SysObjStatus_Make = 5 : SysObjStatus_Released = 5 : SysObjStatus_Status3 = 5 : SysObjStatusCheck = 5
        SysObjStatusFrozen = 5 : SysObjStatusFuture = 5 : SysObjStatusNoData = 5 : sysObjStatusNorm = 5 : SysObjStatusObsolete_c = 5 : SysObjStatusQuiting = 5
        SysObjStatusSystem = 5 : SysObjStatusUsed = 1 : sysosCopy = 5 : sysOSHandInput = 5 : sysOther = 5 : TObj = 5
        vOT_UNAVAILABLE = 5 : 以删除 = 5
        ''' <summary>
        ''' Each number from 10 to 50 below belongs to exactly one name, and no member takes 13.
        ''' None of these numbers is shared with the 0 to 5 groups, so a name here never equals an
        ''' alias that reads like it. For example, Loaded is 19 while ObjLoaded is 1.
        ''' </summary>
        sysObjNull = 10
        ''' <summary>
        ''' Original is 11, Orginal among the value 5 aliases is 5, and ObjStatus_Original is 1. The
        ''' exact spelling decides which number is compared.
        ''' </summary>
        Original = 11
        OBJ_LOADED = 12
        INIT = 0
        Status_Just_Load = 14
        SysObjStatusNull = 15
        Sys_Init = 16
        Origin = 17
        ''' <summary>
        ''' SysObjStatusEmpty is 18, while SysStatusEmpty is 4 and SysObjEmpty is 0, so three
        ''' near-identical names test three different states.
        ''' </summary>
        SysObjStatusEmpty = 18
        Loaded = 19
        Empty = 20
        LoadFromDB = 21
        SysOS_NewSaved = 22
        sosDefaultNew = 23
        SysObjStatusAdded = 24
        SysObjStatusCreate = 25
        ObjInsert = 26
        SysObjStatusInit = 27
        STATUS_ADD = 28
        SysObjStatusLoad = 29
        OBJ_INIT = 30
        SYS_NO_EXISTED = 31
        stsInvalid = 32
        ''' <summary>
        ''' ObjStatusChange is 33 while ObjStatusChanged is 2, so one letter more or less changes
        ''' the number being tested.
        ''' </summary>
        ObjStatusChange = 33
        AWOBJSTATUS_HASCHANGED = 34
        SOS_ToBeCopy = 35
        SysObjStatusOldData = 36
        SysObjStatus_Modified_2 = 37
        ObjStatusAfterLoad = 38
        ''' <summary>
        ''' objStatusUpdate is 39, but ObjStatusUpdated and ObjStatus_Update are 2. VB ignores case,
        ''' so only the letters and underscores tell them apart.
        ''' </summary>
        objStatusUpdate = 39
        cvSysObjStatusIsLoading = 40
        FLAG_LOAD = 41
        LoadSucc = 42
        ''' <summary>
        ''' STATUS_DELETED is 43, but statusDeleted and StatusDelete, which differ from it only by
        ''' underscores and case, are 3.
        ''' </summary>
        STATUS_DELETED = 43
        csCopyLoaded = 44
        ObjToBeUpdate = 45
        ssEditing = 46
        objNewSaved = 47
        SysObjStatusOldChanged = 48
        SysObj_Empty = 49
        ''' <summary>
        ''' A further distinct name needs a number not used anywhere in this enum, including the
        ''' alias rows, where sOS_COPY already holds 51. The only gap left below 51 is 13.
        ''' </summary>
        SysObjStatusLocked = 50
    End Enum
    ''' <summary>
    ''' Uses 1 for true. VB's own True becomes -1 when converted to Integer, so BooleanTrue does not
    ''' equal CInt(True). A flag stored as Integer should be compared with these members, not with a
    ''' converted Boolean.
    ''' </summary>
    Public Enum SysBooleanConstants
        BooleanFalse = 0
        BooleanTrue = 1
    End Enum
    ''' <summary>
    ''' Four format codes, 0 to 3, with FlowNoFmtNothing highest. The interval enum below also uses
    ''' 0 to 3, but the two are separate types, so moving a value from one to the other needs CType
    ''' and carries only the number.
    ''' </summary>
    Public Enum SysFlowNoFormatConstants
        FlowNoFmtYYMMDD = 0
        FlowNoFmtYYMM = 1
        FlowNoFmtYY = 2
        FlowNoFmtNothing = 3
    End Enum
    ''' <summary>
    ''' Same 0 to 3 layout as the format enum above, with FlowNoItvLimited at 3.
    ''' </summary>
    Public Enum SysFlowNoIntervalConstants
        FlowNoItvDay = 0
        FlowNoItvMonth = 1
        FlowNoItvYear = 2
        FlowNoItvLimited = 3
    End Enum
    ''' <summary>
    ''' Form actions are numbered 0 to 5 in the order written. These numbers differ from
    ''' PrvFormOperatorConstants, where 2 is FormEdit and 3 is FormDelete, so an action code here
    ''' cannot stand in for a permission level there.
    ''' </summary>
    Public Enum SysFormOperateConstants
        FormOperateSearch = 0
        FormOperateUpdate = 1
        FormOperateView = 2
        FormOperateNew = 3
        FormOperateCopy = 4
        FormOperateDelete = 5
    End Enum
    ''' <summary>
    ''' A member without "=" takes the previous value plus one, so rgCountry is 1 and rgMaterial is
    ''' 17. Inserting a member inside a run shifts every later value in that run, so add new members
    ''' at the end of a run.
    ''' </summary>
    Public Enum MaintainTypeConstants
        'System'
        rgContainerType = 0
        ''' <summary>
        ''' rgCountry and the members after it take counted values. The alias rows further down
        ''' repeat those numbers by hand, as MT_PORT = 9 does for rgPort, so a member inserted in
        ''' this run would move the rg names while the aliases stayed on their old numbers.
        ''' </summary>
        rgCountry
        rgCustomDoc
        rgDepartment
        rgEmployee
        rgFeeType
        rgLiner
        rgObject
        rgPackage
        rgPort
        rgVessle
        ''' <summary>
        ''' rgWorkType counts to 11. No alias row uses 1, 11, 13 or 14, so rgCountry, rgWorkType,
        ''' rgDocument and rgUserGroup can be reached only by their rg names.
        ''' </summary>
        rgWorkType
        rgFeeGroup
        rgDocument
        rgUserGroup
        rgCity
        rgContact
        rgMaterial
        ''' <summary>
        ''' Starts a new run at 50, so the block from 0 to 17 can grow up to 49 without overlapping
        ''' it.
        ''' </summary>
        rgCus_Cargo = 50
        rgCus_Currency
        rgCus_CutMode
        rgCus_ExPort
        rgCus_PayMode
        rgCus_PayWay
        rgCus_Trade
        ''' <summary>
        ''' rgCus_Trans counts to 56 and ends the run. 57 to 99 stay free until rgConStatus starts
        ''' at 100.
        ''' </summary>
        rgCus_Trans
        ''' <summary>
        ''' Counting from here makes rgConDest 101, rgLocation 102 and rgWareHouse 103.
        ''' </summary>
        rgConStatus = 100
        rgConDest
        rgLocation
        rgWareHouse
        ''' <summary>
        ''' This explicit 104 is the same value counting would give. If a member is added above this
        ''' line in the run, the counted value also reaches 104, and two names then share one value.
        ''' </summary>
        rgVehicle = 104
        'Financail Object'
        rgFinItem = 200
        ''' <summary>
        ''' Counted from rgFinItem, so this is 201.
        ''' </summary>
        rgFinProject

        ''' <summary>
        ''' Stands alone in its own run at 500.
        ''' </summary>
        rgContainerCode = 500

        ' 调用方使用的基础资料类型名(值即 SysMT.MTIndex)
        ContainerType = 0 : MdCntrType = 0 : MT_TYPE_CONTAINER_TYPE = 0 : svContainer = 0
        ''' <summary>
        ''' These values equal rgCustomDoc (2), rgDepartment (3) and rgEmployee (4) by count. The
        ''' whole alias block is tied to the rg members by number only.
        ''' </summary>
        GHMonthDocNo = 2 : MAINTAIN_TYPE_COMPANY_NO = 2 : MAINTAIN_TYPE_CUSTOMDOC_NO = 2 : MTCustomDoc = 2
        maDepartment = 3 : MaintainTypeDepartment = 3
        K_MTC_PERSON = 4 : MAINTAIN_PERSON_NAME = 4 : maintainType_Employee = 4 : MaintainTypeEmployee = 4 : MT_EMPLOYEE = 4 : MT_KPERSON = 4
        MT_MTEMPLOYEE = 4 : MTUsers = 4 : Staff = 4 : STAFF_ID = 4 : SysUserCode = 4
        FEETYPE_ID = 5 : MT_FEETYPE = 5 : sysMaintainTypeAndNumber = 5 : TsFeeName = 5
        MdLine = 6 : MT_LINER = 6
        ''' <summary>
        ''' Every name on this row and the next two is 7, the counted value of rgObject. Customer
        ''' here is a different member from the Customer in SvcTabShareTypeConstants (3) and the one
        ''' in SvcTabFeeObjectConstants (0), so it must be qualified with its enum.
        ''' </summary>
        acSubCustomer = 7 : AWCompMT = 7 : C_MTC_OBJECT = 7 : Customer = 7 : enuMTCustomer = 7 : FinFeeObjectCode = 7
        MaintCustomer = 7 : mstFinObjectData = 7 : MT_DO_MTOBJECT = 7 : MT_MTObject = 7 : MT_OBJECT = 7 : MTAgent = 7
        MTClientG = 7 : MTConsignee = 7 : mtCustomer = 7 : MTE_SHIPPER = 7 : MTFeeObject = 7 : sysMT_SubCustomer = 7
        TO_Class = 7
        bPackage = 8 : MTC_Package = 8 : MTE_Package_UNITCV = 8 : MTPackage = 8
        MainPort = 9 : MaintainPortType = 9 : MdDisPort = 9 : MO_MT_Port = 9 : MT_PORT = 9 : Mtk_Const_Port = 9
        mtPortState = 9 : mtTypePort = 9 : PORTTYPE = 9 : SYS_SVC_PORT = 9 : SysMtPort = 9 : TYPE_Customer = 9
        港口 = 9
        MAINTAIN_VESSLE = 10 : MaintainType_VesselInfo = 10 : MdShip = 10 : MttVessle = 10 : svcVslMag = 10
        FormFeeGroup = 12 : MaintainTypeFeeGroup = 12 : MTFeeGroup = 12 : MTFeeGroupType = 12
        MT_CITY = 15 : RouteCity = 15
        MaintainType_PersonnelInfo = 16 : MT_CONTACT = 16 : MT_CONTACTORS = 16 : MT_ObjAddressContact = 16 : MTE_CONTACTOR = 16 : MTMaintainContact = 16
        Goods = 17 : MT_GOODS = 17 : MTMaterial = 17 : vOT_MATERIAL = 17 : WMS_Goods = 17
        ''' <summary>
        ''' Currency is 51, matching rgCus_Currency, which is one past rgCus_Cargo (50) by counting.
        ''' </summary>
        Currency = 51
        ''' <summary>
        ''' 102 is rgLocation, two past rgConStatus (100).
        ''' </summary>
        Location = 102 : MTLocation = 102 : sysMaint_tLocation = 102 : WMS_LOCNO = 102
        Masterial = 103 : SysMTClass_MTWareHouse = 103
        MT_Vehicle = 104
        ''' <summary>
        ''' 200 equals rgFinItem. rgFinProject, counted to 201, has no alias.
        ''' </summary>
        FINANCE_FEE_TYPE = 200 : FinanceItem = 200 : FinFeeTypeCode = 200 : K_MTC_FINFEETYPE = 200 : mstFinFeeType = 200 : MT_Table_Const = 200
        ''' <summary>
        ''' From 600 to 647 each number has one name and no rg partner, with no gaps, so 648 would
        ''' extend the run. Any new number must avoid 0 to 17, 50 to 56, 100 to 104, 200, 201 and
        ''' 500, which the rest of the enum already holds.
        ''' </summary>
        Account = 600
        ActionCode = 601
        ATAType = 602
        AttributeReCon = 603
        BankStyle = 604
        ContainerFullStatus = 605
        ContainerSizeType = 606
        encOfficeNo = 607
        FinCoefficient = 608
        FinCurrency = 609
        FinIncomType = 610
        iB2CMTExprFeeGrp = 611
        ItemClass = 612
        JobCharged = 613
        Logistics = 614
        MAINTAIN_B2CPROMOTEGRP = 615
        MAINTAIN_BANKACCOUNTID = 616
        MAINTAIN_WORKERGROUP = 617
        maintainAttach = 618
        maintainDocumentType = 619
        maintainGroup = 620
        maintainTechInfoSub = 621
        MaintainTypePackDocument = 622
        MaintainTypeSpeciesClass = 623
        MT_AREA = 624
        MT_IMDG = 625
        MT_PROVINCE = 626
        MT_SECTION = 627
        NC_STRouteExe = 628
        ObjAddress = 629
        RecvAccount = 630
        ReportLevel = 631
        ReportType = 632
        StaffDegree = 633
        System_Maintain_Worker_Group = 634
        TPalletNo = 635
        TranWay = 636
        TruckType = 637
        UserGroupBatch = 638
        UserGroupFrequency = 639
        UserGroupMonthAct = 640
        UserGroupPromise = 641
        UserGroupQry = 642
        UserGroupReqNote = 643
        UserGroupStaff = 644
        UserGroupYearAct = 645
        ZWD_AreaNo = 646
        ZWD_CargoNo = 647
    End Enum
    Public Enum SysSQLOperatorConstants
        ''' <summary>
        ''' Operators are coded 0 to 6. SysQryOperator agrees with this enum on 1, 2 and 4 but gives
        ''' 6 and 8 other meanings, so an operator number should be read with the enum it came from.
        ''' </summary>
        SQLEqual = 0
        SQLLike = 1
        SQLGreater = 2
        SQLGreaterOrEqual = 3
        SQLLess = 4
        SQLLessOrEqual = 5
        SQLNotEqual = 6
    End Enum
    Public Enum SysFlowNoItemConstants
        ''' <summary>
        ''' Items 0 to 12 in the order written, with no gaps, so a new item can take 13 without
        ''' moving the others.
        ''' </summary>
        FlowNoItemEmployee = 0
        FlowNoItemHeader1 = 1
        FlowNoItemHeader2 = 2
        FlowNoItemHeader3 = 3
        FlowNoItemMonth = 4
        FlowNoItemNum = 5
        FlowNoItemSOType = 6
        FlowNoItemYear = 7
        FlowNoItemImEx = 8
        FlowNoItemDep = 9
        FlowNoItemInsert = 10
        FlowNoItemDepStdCode = 11
        FlowNoItemDay = 12
    End Enum
    Public Enum SysManWomanConstants
        ''' <summary>
        ''' Only 0 and 1 are named. Any other Integer converted to this enum has no name.
        ''' </summary>
        SysMan = 0
        SysWoman = 1
    End Enum
    Public Enum SysFieldTypeConstants
        ''' <summary>
        ''' The primary field kinds occupy 0 to 5. The alias rows add 6 to 12, which have no primary
        ''' name, so code that lists only the primaries does not cover every defined value.
        ''' </summary>
        FieldConst = 0
        FieldMaintain = 1
        FieldChar = 2
        FieldNumber = 3
        FieldDate = 4
        FieldID = 5
        ' 调用方使用的别名
        Constant = 0 : SF_TYPE_CHOICE = 0 : SYSConst_FieldDataType_Const = 0 : SysFieldTypeConst = 0 : xlConst = 0
        MT = 1 : SYSConst_FieldDataType_Lookup = 1 : SysFieldTypeMST = 1 : sysMasterType = 1 : xlMaster = 1
        AW_STRING = 2 : SF_TYPE_STRING = 2 : SysChar = 2 : SYSConst_FieldDataType_Text = 2 : SysFieldTypeText = 2 : sysString = 2
        sysStringEx = 2 : sysTextHZ = 2 : Text = 2 : xlString = 2
        AW_DOUBLE = 3 : AW_INT32 = 3 : Number = 3 : SF_TYPE_INTEGER = 3 : SYSConst_FieldDataType_Number = 3 : sysDoubleNumber = 3
        sysFieldTypeFloat = 3 : SysFieldTypeNumber = 3 : sysFloatNumber = 3 : SysInt = 3 : sysIntegerNumber = 3 : xlInt = 3
        AW_DATE = 4 : SF_TYPE_DATETIME = 4 : SYSConst_FieldDataType_Date = 4 : sysDateTime = 4 : SysFieldTypeDate = 4 : sysFieldTypeDateTime = 4
        xlDate = 4
        ''' <summary>
        ''' SysId is the only alias of FieldID (5).
        ''' </summary>
        SysId = 5
        AW_CURRENCY = 6 : SF_TYPE_CURRENCY = 6 : SYSConst_FieldDataType_Currency = 6 : SysMoney = 6
        AW_HEX = 7
        SF_TYPE_SHORT = 8
        Logic = 9 : sysSelectBit = 9
        SysImage = 10 : xlImage = 10
        Time = 11
        SysFieldTypeObject = 12
    End Enum
    Public Enum SysPrvValueConstants
        PrvOther = 0
        PrvCurrUser = 1
        PrvCurrDep = 2
        PrvCurrDate = 3
        PrvCurrUserCompany = 4
        PrvCurrDocLvl = 5
        PrvCurrMsgLvl = 6
        PrvDateAdd = 7
        PrvCurrUserWareHouse = 8
        PrvCurrSection = 9
        PrvCurrCity = 10
    End Enum
    Public Enum SvcUnitTypeConstants
        ''' <summary>
        ''' Primary units occupy 0 to 6. The rows after them alias those numbers and add more, so
        ''' the full set runs 0 to 13, 20 to 58, 90, 99 and 100 to 102, with nothing between these
        ''' blocks.
        ''' </summary>
        UnitWeight = 0
        UnitVolumn = 1
        UnitTEU = 2
        UnitConst = 3
        UnitFeeWeight = 4
        UnitStockDay = 5
        UnitQuantity = 6
        ' 调用方使用的别名
        CargoWeight = 0 : iUnitTypeWeight = 0 : SvcUnitTypeKG = 0 : svWeight = 0 : TypeByWeight = 0
        CargoVolumn = 1 : iUnitTypeVolume = 1 : SvcUnitTypeCBM = 1 : svVolume = 1 : TypeByVolumn = 1
        ContainerCount = 2 : iUnitTypeTEU = 2 : K_SVC_UNIT_CONTAINER = 2 : svContainer = 2 : SvcUnitTypeContainer = 2 : TEU = 2
        TypeByContainerCount = 2
        ''' <summary>
        ''' per_Bill, PerBill and Quantity are 3, the number of UnitConst, while ItemQuantity and
        ''' the quantity names three rows down are 6. Choose an alias by its number.
        ''' </summary>
        per_Bill = 3 : PerBill = 3 : Quantity = 3 : svPerBill = 3 : TypeByBillQty = 3
        FeeWeight = 4 : iUnitTypeFeeCalcWT = 4 : SvcUnitTypeFeeWeight = 4 : svFeeWeight = 4 : TypeByFeeWeight = 4
        StockDays = 5 : svDayCount = 5
        ItemQuantity = 6 : iUnitTypeQty = 6 : per_Unit = 6 : SvcUnitTypePCS = 6 : svQuantity = 6 : TypeByQuantity = 6
        svNewWtCount = 7
        ConQty = 8 : svConQtyCount = 8
        iUnitTypeFEU = 9 : svFEUCount = 9 : TypeByFEUCount = 9
        iUnitTypeWMSPallets = 10 : svWMSPallet = 10 : TypeByPallets = 10 : WMSPalletCount = 10
        iUnitTypeWMSPkgQty = 11 : svWMSPkgQty = 11 : TypeByPackages = 11 : WMSPkgCount = 11 : WMSPkgQty = 11
        B2CCount = 12 : iUnitTypeB2CCount = 12 : svQtyThousand = 12 : TypeByB2CPackages = 12
        svFeeWTThousand = 13
        ActType = 20
        B2BContainerType = 21
        CargoCount = 22
        CargoWeightT = 23
        ConCsQty = 24
        ContainerType = 25
        ConWeight = 26
        ItemBrokenQtyCount = 27
        ItemQtyTonCar = 28
        ItemQtyTonWtVol = 29
        iUnitTypeFeeCalcWT_Ton = 30
        iUnitTypeM3OrTon = 31
        iUnitTypeQty_Ton = 32
        iUnitTypeTruckCount = 33
        iUnitTypeWeight_Ton = 34
        SvcTabUnitTypeBatch = 35
        SvcTabUnitTypeCustomDoc = 36
        SvcTabUnitTypeTEU = 37
        SvcUnit_DayAndWeightCount = 38
        SvcUnitTypeBatch = 39
        SvcUnitTypeBool = 40
        SvcUnitTypeCarton = 41
        SvcUnitTypeFBL = 42
        SvcUnitTypeMix = 43
        SvcUnitTypeOverBatch = 44
        SvcUnitTypeOverPCS = 45
        SvcUnitTypeOverW = 46
        SvcUnitTypeOverWt = 47
        SvcUnitTypeTEUHigh = 48
        SvcUnitTypeTon = 49
        SvcUnitTypeTrailer = 50
        SvcUnitTypeViewData = 51
        TypeByFeeWeightTs = 52
        TypeByQuantityTs = 53
        TypeByWeightTs = 54
        TypeByZWWeightVolumn = 55
        WeightKG = 56
        WeightKGCC = 57
        WMSPkgQtyT = 58
        OpOtherFeeCarFrmZero = 90
        ManualType = 99
        ''' <summary>
        ''' 100 is shared by five names, so a test against any one of them also matches the other
        ''' four.
        ''' </summary>
        iUnitTypeFixAmount = 100 : sv20_40GP = 100 : SvcUnitTypeContainer_20GP = 100 : TypeByDefine = 100 : uMarkLine = 100
        SvcUnitTypeContainer_40GP = 101
        SvcUnitTypeContainer_40HC = 102
    End Enum
    Public Enum SvcUserTypeConstants
        UserLocal = 0
        UserBranch = 1
        UserCustomer = 2
    End Enum
    Public Enum SvcEmployeeTypeConstants
        EpContract = 0
        EpWorker = 1
        EpTester = 2
    End Enum
    Public Enum SvcAirSeaTypeConstants
        ''' <summary>
        ''' BySea is 0 and ByAir is 1 here, the reverse of SvcPriCustomerTypeConstants, where
        ''' PriCustomerAir is 0. A transport number from one enum cannot be passed as the other.
        ''' </summary>
        BySea = 0
        ByAir = 1
        ByTruck = 2
        ByAll = 3
        ByRailway = 4
        ''' <summary>
        ''' Skips 5 to 7. Every member after it has an explicit value, so those numbers stay unused.
        ''' </summary>
        ByOther = 8
        ByInsure = 9
        ByCustom = 10
        ByCheck = 11
        ByBack = 12
        ' 调用方使用的别名
        AirType = 1 : AWAIRSEATYPE_AIR = 1 : svAir = 1 : SysAirSeaAir_1 = 1
    End Enum
    Public Enum SvcTransModeTypeConstants
        ''' <summary>
        ''' The nine values form a three by three grid: origin times three plus destination, with CY
        ''' 0, CFS 1 and DOOR 2. For CFSToDOOR that gives 1 × 3 + 2 = 5. In the other direction,
        ''' value \ 3 gives the origin and value Mod 3 gives the destination.
        ''' </summary>
        CYToCY = 0
        CYToCFS = 1
        CYToDOOR = 2
        CFSToCY = 3
        CFSToCFS = 4
        CFSToDOOR = 5
        DOORToCY = 6
        DOORToCFS = 7
        DOORToDOOR = 8
    End Enum
    Public Enum SvcImExTypeConstants
        ''' <summary>
        ''' Export 0, Import 1, LocalTran 2. The alias row adds two more names, both for Export.
        ''' </summary>
        Export = 0
        Import = 1
        LocalTran = 2
        ' 调用方使用的别名
        AWIMEX_EXPORT = 0 : SysImExEx_0 = 0
    End Enum
    Public Enum SvcBLTypeConstants
        BLDirect = 0
        BLHBill = 1
        BLAgent = 2
    End Enum
    Public Enum SvcOrderPayTypeConstants
        OrderPayContract = 0
        OrderPayDirect = 1
        OrderPayCertify = 2
    End Enum
    Public Enum SvcWholePartConstants
        OrderWhole = 0
        OrderPart = 1
        OrderBulk = 2
    End Enum
    Public Enum SvcTabShareTypeConstants
        ''' <summary>
        ''' Primary share types run 0 to 6. The aliases add -1 and numbers up to 36, and some fall
        ''' on primary numbers: WMSInput is 5, the value of TabShareInvoice, and WMSOutput is 6,
        ''' that of TabShareBoard. A test for either name in such a pair also matches the other.
        ''' </summary>
        TabShareOrderBill = 0
        TabShareHBill = 1
        TabSharePreOrder = 2
        TabSharePriCustomer = 3
        TabShareConManageImEx = 4
        TabShareInvoice = 5
        TabShareBoard = 6
        ' 调用方使用的别名
        NullObject00 = -1 : TabSvcNone = -1
        conTabShareMBL = 0 : HTAB_OBJ_TYPE = 0 : lcSTST_OrderBill = 0 : Order = 0 : OrderBill = 0 : OrderShare = 0
        SHARE_TYPE_ORIGIN = 0 : SVC_SHARE_ORDERVSLVOYAGE = 0 : SVC_TAB_SHARE_ORDERBILL = 0 : SVC_TABSHARE_ORDER = 0 : SvcShareType_Single = 0 : svcTabAllMatch = 0
        SvcTabShareOrderBill = 0 : SvcTabSharOBL = 0 : SvcTabSourceShare = 0 : SvcTabSShareOBL = 0 : svTabShareType00SvcOrderBill = 0 : sysTabShareOrderLoad = 0
        SysTabShareTypeOBLBase = 0 : SysTabshareTypePersist = 0 : tsDownOrderBill = 0
        AWTABSHARETYPE_HBILL = 1 : conTabShareHBill = 1 : HBillShare = 1 : HBLShare = 1 : HouseOrder = 1 : SVC_TAB_SHARE_HBL = 1
        SVC_TABSHARE_HOUSE = 1 : SvcTabShareHBL = 1 : SvcTabSShareHBL = 1 : SysTabShare_HBL_1 = 1 : SysTabShareTypeHBLBased = 1
        CFS = 2 : Lot = 2 : svTabShareType02ConsolOrder = 2
        Customer = 3 : svTabShareType03PriCustomer = 3
        WMSInput = 5
        svTabShareType06WMSOutItem = 6 : WMSOutput = 6
        svTabShareType07TruckBill = 7 : TruckOrder = 7
        ''' <summary>
        ''' The two digits in each svTabShareType name equal its value, so svTabShareType08HBill is
        ''' 8 and not 1 like SvcTabShareHBL.
        ''' </summary>
        svTabShareType08HBill = 8
        svTabShareType10WMSInMain = 10
        OPOtherFee = 20
        OrderAndHBLShare = 21
        SVC_TABSHARE_OPERATE = 22
        sysTabShareDRLoad = 23
        SysTsMImEx = 24
        TMSB2B = 25
        TruckingManLoad = 26
        TruckingManPreOut = 27
        TruckingWMSOutPart = 28
        TruckingWMSPreOut = 29
        TruckingWMSSale = 30
        tsDownDRBill = 31
        tsDownONBill = 32
        WMSInMain = 33
        WMSOutItem = 34
        WMSOutMain = 35
        WMSOutPreMain = 36
    End Enum
    Public Enum SvcObjectTypeConstants
        ''' <summary>
        ''' Eleven object kinds, 0 to 10, in the order written.
        ''' </summary>
        ObjObjectTypeCustomer = 0
        ObjObjectTypePartner = 1
        ObjObjectTypeCarrier = 2
        ObjObjectTypeAgent = 3
        ObjObjectTypeTruck = 4
        ObjObjectTypeWareHouse = 5
        ObjObjectTypeFixAgent = 6
        ObjObjectTypeCustom = 7
        ObjObjectTypeOther = 8
        ObjObjectTypeTenCode = 9
        ObjObjectTypeAccTitle = 10
    End Enum
    Public Enum SvcPriCustomerTypeConstants
        PriCustomerAir = 0
        PriCustomerSea = 1
        PriCustomerTruck = 2
    End Enum
    Public Enum SvcPriceTypeConstants
        PriceTypeCarrier = 0
        PriceTypeCustomer = 1
        PriceTypeOut = 2
    End Enum
    Public Enum SvcFeePayTypeConstants
        FeePayTypePrePay = 0
        FeePayTypeCollect = 1
        FeePayTypeAt = 2
        ' 调用方使用的别名
        K_SVC_FEEPAY_NONAME = -1 : Null = -1
        CASHPAY = 0 : prepaid = 0
        collect = 1
        ''' <summary>
        ''' FixAgent is 2, the same as FeePayTypeAt. avReBill (3) and the Market pair (10 and 11)
        ''' have no primary name.
        ''' </summary>
        FixAgent = 2
        avReBill = 3
        MarketCollect = 10
        MarketPrepaid = 11
    End Enum
    Public Enum SvcTabFeeObjectConstants
        ''' <summary>
        ''' Ten primaries, 0 to 9. In the aliases below, each FO-prefixed name carries the digit of
        ''' its own value, so FO6_StockCompany is 6, the value of TabTruckBill_TruckCompanyNo, while
        ''' TabOrderStock_StockCompanyNo is 5. Match these names by number.
        ''' </summary>
        TabOrderCustomer_CustomerNo = 0
        TabOrderBill_AgentNo = 1
        TabOrderBill_CarrierNo = 2
        TabOrderBill_OrderAgentNo = 3
        TabOrderCustom_CustomAgentNo = 4
        TabOrderStock_StockCompanyNo = 5
        TabTruckBill_TruckCompanyNo = 6
        TabOrderShipper_ConsigneeNo = 7
        TabOrderCustomer_SubCustomerNo = 8
        TabOrderDisVslvoyage_DischargeAgentNo = 9
        ' 调用方使用的别名
        Customer = 0 : CustomerNo = 0 : FO0_Customer = 0 : ObjectClientFix = 0 : SvcTabFeeObjectCustomer = 0 : ToCustomer = 0
        Agent = 1 : FO1_Agent = 1 : SvcTabFeeObjectAgent = 1 : ToAgent = 1
        Carrier = 2 : FO2_Carrier = 2 : SvcTabFeeObjectCarrier = 2 : ToCarrier = 2
        FO3_OrderAgent = 3 : OrderAgent = 3 : SvcTabFeeObjectBookingAgent = 3
        CustomAgent = 4 : SvcTabFeeObjectCustom = 4
        FO5_CustomAgent = 5 : ImportStockCompanyNo = 5 : iTypeStockCompany = 5 : SvcTabFeeObjectWarehouse = 5 : ToCarrierStore = 5
        FO6_StockCompany = 6 : iTypeTruckCompany = 6 : Truck = 6 : TruckCompanyNo = 6
        ConsigneeNo = 7 : FO7_TruckCompany = 7 : HBLConsignee = 7 : iTypeConsigneeNo = 7
        FO8_Consignee = 8 : SubCustomer = 8
        DischargedAgent = 9 : FO9_SubCustomer = 9
        ''' <summary>
        ''' FO11_DestAgent (11) has no primary. From 20 to 40 each number has exactly one name.
        ''' </summary>
        FO11_DestAgent = 11
        CFS = 20
        iTypeFeeObject = 21
        iTypeWMSInBuyAgent = 22
        iTypeWMSInVender = 23
        iTypeWMSOutBuyAgent = 24
        iTypeWMSOutBuyer = 25
        K_SVC_FEEOBJECT_CO = 26
        ''' <summary>
        ''' This Null is 27, unlike the -1 Null in the fee-pay, currency, credit-debit and
        ''' account-type enums.
        ''' </summary>
        Null = 27
        Other = 28
        SvcTabFeeObjectDelivery = 29
        SvcTabFeeObjectDocumentation = 30
        SvcTabFeeObjectOperation = 31
        SvcTabFeeObjectSaleman = 32
        ToWMSInBuyAgent = 33
        ToWMSInVender = 34
        ToWMSOutBuyAgent = 35
        ToWMSOutBuyer = 36
        WMSInBuyAgentNo = 37
        WMSInVenderNo = 38
        WMSOutBuyAgentNo = 39
        WMSOutBuyerNo = 40
    End Enum
    Public Enum SvcFeeDistributeTypeConstants
        DisByAverge = 0
        DisByFeeWeight = 1
    End Enum
    Public Enum SvcCurrencyTypeConstants
        ''' <summary>
        ''' RMB is 0 through JPY at 4. TSCurrencyConstants gives USD, HKD, EUR and JPY the same
        ''' numbers 1 to 4 but has no member for 0.
        ''' </summary>
        CurrencyTypeRMB = 0
        CurrencyTypeUSD = 1
        CurrencyTypeHKD = 2
        CurrencyTypeEUR = 3
        CurrencyTypeJPY = 4
        ' 调用方使用的别名
        Null = -1
        avCNY = 0 : RMB = 0 : SvcCurr_CNY = 0
        avUSD = 1 : K_SVC_CURRENCY_TYPE_USD = 1
    End Enum
    Public Enum SvcCustomResultConstants
        ''' <summary>
        ''' Seven results, 0 to 6, in the order written.
        ''' </summary>
        CustomResultIntial = 0
        CustomResultSuccess = 1
        CustomResultFail = 2
        CustomResultCheck = 3
        CustomResultBack = 4
        CustomResultOver = 5
        CustomResultEdit = 6
    End Enum
    Public Enum SvcCustomTypeConstants
        SelfCustom = 0
        AgentCustom = 1
        OurCustom = 2
    End Enum
    Public Enum SvcCustomDestTypeConstants
        CusDestSource = 0
        CusDestShipping = 1
    End Enum
    Public Enum StatusOrderBillConstants
        ''' <summary>
        ''' The numbers rise with the listed stages, so a comparison by size follows the written
        ''' order: StatusOrderBillBL (2) ranks after StatusOrderBillCommit (1).
        ''' </summary>
        StatusOrderBillIntial = 0
        StatusOrderBillCommit = 1
        StatusOrderBillBL = 2
        StatusOrderBillOver = 3
    End Enum
    Public Enum StatusTruckBillConstants
        StatusTruckBillIntial = 0
        StatusTruckBillArrange = 1
        StatusTruckBillOver = 2
    End Enum
    ''' <summary>
    ''' Stages are spaced five apart, so a new stage can go between two others without renumbering.
    ''' StatusOBLTruck at 12 already sits between 10 and 15.
    ''' </summary>
    Public Enum StatusOBLConstants
        StatusOBLIntial = 0
        StatusOBLCommit = 5
        StatusOBLOrder = 10
        StatusOBLTruck = 12
        StatusOBLCustom = 15
        StatusOBLOperate = 20
        StatusOBLBLSign = 25
        StatusOBLBLConfirm = 30
        StatusOBLBLInvoice = 35
        StatusOBLBLPay = 40
        StatusOBLBLKB = 45
        ''' <summary>
        ''' StatusOBLOver is 50, the top value, so a new final stage would need a number above it.
        ''' </summary>
        StatusOBLOver = 50
    End Enum
    Public Enum StatusCustomDocConstants
        CustomDocIntial = 0
        CustomDocSuccess = 1
        CustomDocEdit = 2
    End Enum
    Public Enum StatusAccountConstants
        StatusAccountIntial = 0
        StatusAccountOver = 1
        ''' <summary>
        ''' In a comparison by size, StatusAccountCancel (10) ranks above StatusAccountOver (1). The
        ''' numbers 2 to 9 are left free.
        ''' </summary>
        StatusAccountCancel = 10
    End Enum
    ''' <summary>
    ''' BitHBillSP and BitHBillAP have the same value, 9151, so no comparison can tell them apart,
    ''' and Enum.ToString returns one name for both. BitHBillSW is 0, so And with it always gives 0.
    ''' </summary>
    Public Enum SvcHBillShareBitConstants
        BitHBillSW = 0
        BitHBillSP = 9151
        BitHBillAP = 9151
        BitHBillAW = 8249
        BitHBillSingle = 13311
        ' 调用方使用的别名
        OrderCargoNameID = 1
        OrderCustomID = 2
        OrderCustomerID = 4
        OrderQuantityID = 8
        OrderShipperID = 16
        OrderAirID = 32
        OrderPortID = 64 : SVC_HBL_SHARE_PORT = 64
        OrderDangerID = 128
        OrderStockID = 256
        OrderProfitID = 512
        OrderDisVslvoyageID = 4096
        OrderSubQtyID = 8192
        OrderVslvoyageID = 16384 : SVC_HBL_SHARE_VSLVOYAGE = 16384
    End Enum
    ''' <summary>
    ''' Each member is a different power of two, so several can be joined with Or and tested one by
    ''' one with And. For example, IDOrderCustomer Or IDOrderPort is 68. The underlying type is
    ''' Integer, so single bits up to 2^30 are still free.
    ''' </summary>
    Public Enum SvcIDOrderBillConstants
        ''' <summary>
        ''' The enum has no Flags attribute, so ToString on a combined value such as 68 returns the
        ''' digits and not member names.
        ''' </summary>
        IDOrderCargoName = 1
        IDOrderCustom = 2
        IDOrderCustomer = 4
        IDOrderQuantity = 8
        IDOrderShipper = 16
        IDOrderAir = 32
        IDOrderPort = 64
        IDOrderDanger = 128
        IDOrderStock = 256
        IDOrderProfit = 512
        IDOrderSea = 1024
        IDTruckBill = 2048
        IDOrderDisVslvoyage = 4096
        IDOrderSubQty = 8192
        IDOrderVslvoyage = 16384
        IDOrderOperate = 32768
        IDOrderCusQty = 65536
        ''' <summary>
        ''' Jumps from 65536 to 1048576, so 131072, 262144 and 524288 are not assigned.
        ''' </summary>
        IDOrderBill = 1048576
        IDHBill = 2097152
        ' 调用方使用的别名
        AWIDORDERBILL_ORDERCARGONAME = 1 : CargoNameID = 1 : conOrderCargoNameID = 1 : OBLName = 1 : OCARGONID = 1 : OrderCargoNameID = 1
        ShareCargoName = 1 : SVC_OB_CARGONAME = 1 : svcobjGoods = 1 : SvcOBLIDHolder = 1 : sys_isOrderCargoNameID = 1 : SysIDOrderBill_Cargo_1 = 1
        AWIDORDERBILL_ORDERCUSTOM = 2 : conOrderCustomID = 2 : CustomID = 2 : OrderCustomID = 2 : ShareCustom = 2 : SVC_OB_CUSTOM = 2
        SvcIDBillOwnerCustomID = 2 : SvcIDOrderBillCustom = 2 : svcobjCustoms = 2 : SvcOBLIDImExCustom = 2 : SysIDOrderBill_Custom_2 = 2
        AWIDORDERBILL_ORDERCUSTOMER = 4 : conOrderCustomerID = 4 : CustomerID = 4 : OBLCustomer = 4 : OBLCustomerID = 4 : OrderCustomerID = 4
        ShareCustomer = 4 : SO_CUSTOMER = 4 : SvcID_OrderCustomer = 4 : svcobjCustomer = 4 : SvcOBLIDCustomer = 4 : SysIDOrderBill_Customer_4 = 4
        AWIDORDERBILL_ORDERQUANTITY = 8 : conOrderQuantityID = 8 : OBLQuantity = 8 : OrderQuantityID = 8 : QuantityID = 8 : ShareQuantity = 8
        SOBC_Qty = 8 : SVC_OB_QUANTITY = 8 : svcobjHQG = 8 : SvcOBLIDOperate = 8 : SysIDOrderBill_Quantity_8 = 8
        AWIDORDERBILL_ORDERSHIPPER = 16 : conOrderShipperID = 16 : E_SOB_ShipperID = 16 : enuSvcOrderShipperID = 16 : OBLShipperNo = 16 : OrderShipperID = 16
        ShareShipper = 16 : ShipperID = 16 : SVC_OB_SHIPPER = 16 : SvcIDOrderShipper = 16 : svcobjShipper = 16 : SvcOBLIDShipper = 16
        SysIDOrderBill_Shipper_16 = 16
        AirID = 32 : AWIDORDERBILL_ORDERAIR = 32 : conOrderAirID = 32 : OBLAir = 32 : OrderAirID = 32 : ShareAir = 32
        SVC_OB_AIR = 32 : SvcIDOrderAir = 32 : SvcIDOrderAirID = 32 : svcobjAir = 32 : SvcOBLIDImExPlace = 32 : SysIDOrderBill_Air_32 = 32
        AWIDORDERBILL_ORDERPORT = 64 : conOrderPortID = 64 : OBLPort = 64 : OrderPortID = 64 : ordIDPort = 64 : PortID = 64
        SharePort = 64 : SVC_OB_PORT = 64 : SVC_ORDERBILL_ORDERPORTID = 64 : SvcOrderPort = 64 : SysIDOrderBill_Port_64 = 64
        AWIDORDERBILL_ORDERDANGER = 128 : billOrderDangerID = 128 : conOrderDangerID = 128 : DangerID = 128 : OBLDanger = 128 : OBOrderDangerID = 128
        OrderDangerID = 128 : ShareDanger = 128 : SVC_OB_DANGER = 128 : svcobjDanger = 128 : SvcOBLIDTally = 128 : SysIDOrderBill_Danger_128 = 128
        AWIDORDERBILL_ORDERSTOCK = 256 : conOrderStockID = 256 : IDBILL_ORDER_STOCK = 256 : OBLStockID = 256 : OrderStockID = 256 : ShareStock = 256
        StockID = 256 : SVC_OB_STOCK = 256 : svcHBillStockID = 256 : svcobjStock = 256 : SvcOBLIDStock = 256 : svcOrderDRStockID = 256
        SysIDOrderBill_Stock_256 = 256
        AWIDORDERBILL_ORDERPROFIT = 512 : conOrderProfitID = 512 : IDSvcOrderBillPftID = 512 : OBLProfit = 512 : OrderProfitID = 512 : ProfitID = 512
        ShareProfit = 512 : SVC_OB_PROFIT = 512 : SvcIDHBL_Profit_512 = 512 : SvcIDOrderProfit = 512 : svcobjProfit = 512 : SvcOBLIDProfit = 512
        conOrderSeaID = 1024 : OBLSea = 1024 : OrderSeaID = 1024 : SeaID = 1024 : ShareSea = 1024 : SOBC_SeaInfo = 1024
        SVC_OB_SEA = 1024 : SvcOrderbillIDSeaOrder = 1024
        ''' <summary>
        ''' Every name on this row is 2048, the IDTruckBill bit.
        ''' </summary>
        AWIDORDERBILL_TRUCKBILL = 2048 : ShareTruck = 2048 : SVC_OB_TRCUSTOM = 2048 : SysIDOrderBill_SubStk_2048 = 2048
        AWIDORDERBILL_ORDERDISVSLVOYAGE = 4096 : conOrderDisVslvoyageID = 4096 : DisVslvoyageID = 4096 : OBLDisVslvoyage = 4096 : ORDER_BILL_ORDERDISVSLVOYAGE = 4096 : OrderDisVslvoyageID = 4096
        ShareDisVslvoyage = 4096 : SVC_OB_DISVSLVOYAGE = 4096 : SVC_ORDERBILL_DISVSLVOYAGEID = 4096 : svcobjDisVsl = 4096 : SvcOBLIDDisVslvoyage = 4096 : svcOrderDisVslvoyageID = 4096
        SysIDOrderBill_DisVslvoyage_4096 = 4096
        AWIDORDERBILL_ORDERSUBQTY = 8192 : conOrderSubQtyID = 8192 : OBLSubQuantity = 8192 : OrderSubQtyID = 8192 : ShareNum = 8192 : SOBC_NewQty = 8192
        SubQtyID = 8192 : SVC_OB_SUBQTY = 8192 : svcobjSubQty = 8192 : SvcOBLIDSubQty = 8192 : SysIDOrderBill_SubQty_8192 = 8192
        AWIDORDERBILL_ORDERVSLVOYAGE = 16384 : conOrderVslvoyageID = 16384 : CONST_OrderVslvoyageID = 16384 : OrderVslvoyage = 16384 : OrderVslvoyageID = 16384 : ShareVslvoyage = 16384
        SVC_OB_VSLVOYAGE = 16384 : svcOrderVslvoyageID = 16384 : SysIDOrderBill_Vslvoyage_16384 = 16384 : sysIDOrderVslvoyage = 16384 : VslvoyageID = 16384
        ShareOperate = 32768 : SVC_OB_OPERATE = 32768
        BaseBillID = 1048576 : SVC_OB_BILL = 1048576
        BaseHBLID = 2097152 : HBLFee = 2097152 : lcSIOB_OrderProcessID = 2097152 : QC_DD_HBILLID = 2097152 : SVC_OB_HBL = 2097152 : SVC_ORDERBILL_HBLID = 2097152
        SvcIDHBL = 2097152 : SvcIDOrderCustomDoc = 2097152 : SvcIDOrderFee = 2097152 : svTabOrderBill = 2097152
        ''' <summary>
        ''' SVC_OB_CONSIGNEE is 4194304, which is 2 to the 22nd, the next bit above IDHBill, and it
        ''' has no primary member. Or-ing it with IDHBill gives 6291456.
        ''' </summary>
        SVC_OB_CONSIGNEE = 4194304
    End Enum
    Public Enum SvcAccountOverConstants
        AccOverInitial = 0
        AccOver = 1
        AccOverPart = 2
    End Enum
    Public Enum SvcCreditDebitConstants
        ''' <summary>
        ''' Credit is 0 and Deibt is 1. The alias Debit is also 1, so Debit and Deibt are the same
        ''' value.
        ''' </summary>
        Credit = 0
        Deibt = 1
        ' 调用方使用的别名
        Null = -1
        avCredit = 0 : CDT_Credit = 0 : CreditType = 0 : SCD_Credit = 0 : SvcCreditDebit_Credit = 0 : SvcCreditDebitConstantsCredit = 0
        avDebit = 1 : DBT_Debit = 1 : Debit = 1 : K_SVC_CREDITDEBIT_DEBIG = 1 : SCD_Debit = 1 : SvcCreditDebit_Debit = 1
        SvcCreditDebitConstantsDebit = 1
    End Enum
    Public Enum SvcAccountTypeConstants
        AccTypeInvoice = 0
        AccTypeForeign = 1
        AccTypeLocal = 2
        AccTypeKB = 3
        AccTypeOther = 4
        AccTypeSubst = 5
        AccTypeOut = 6
        AccTypeTrans = 7
        ' 调用方使用的别名
        Null = -1
        ''' <summary>
        ''' The names on this row are 0 like AccTypeInvoice. Among the rows below, avTVACustomer is
        ''' 2 (AccTypeLocal), K_SVC_ACCOUNTTYPE_OTHER is 4 (AccTypeOther) and AccountPayable is 6
        ''' (AccTypeOut).
        ''' </summary>
        avAcountReceivable = 0 : ClientType = 0 : lgReceivable = 0 : SERVICE = 0 : SvcAccountTypeConstantsReceivable = 0
        avTVACustomer = 2
        avOtherReceivable = 4 : K_SVC_ACCOUNTTYPE_OTHER = 4
        AccountPayable = 6 : avAcountPayable = 6
    End Enum
    ''' <summary>
    ''' Values are explicit and do not follow the listed order: AccPayOther is 3 but comes after 5.
    ''' Give any new member its own unused number.
    ''' </summary>
    Public Enum SvcAccountPayModeConstants
        ''' <summary>
        ''' Enum.GetValues returns members sorted by value, so a list built from it reads Cash,
        ''' Check, Month, Other, Bank, 30Day, BankCredit and not the order written here.
        ''' </summary>
        AccPayCash = 0
        AccPayCheck = 1
        AccPayMonth = 2
        AccPayBank = 4
        AccPay30Day = 5
        AccPayOther = 3
        AccPayBankCredit = 6
    End Enum
    'Form maintains permissions constants'
    Public Enum PrvFormOperatorConstants
        ''' <summary>
        ''' Levels 0 to 3 in order. The aliases from 4 up are powers of two, and lw_CrudeQry and
        ''' lw_Add fall on 1 and 2, so this enum mixes a level scale with bit values. FormDelete (3)
        ''' equals FormReadOnly Or FormEdit, and an And test for bit 2 is true for both FormEdit and
        ''' FormDelete.
        ''' </summary>
        FormNotOpen = 0
        FormReadOnly = 1
        FormEdit = 2
        FormDelete = 3
        ' 调用方使用的别名
        SysOperatorUndefined = -1
        conPrvAllDisable = 0 : OP_OFF = 0 : PrvFOpNoPriv = 0 : PrvFormOpPrvNone = 0 : SysOperatorNone = 0
        conPrvReadOnly = 1 : lw_CrudeQry = 1 : OP_READONLY = 1 : PrvFOpView = 1 : PrvFormOpPrvRead = 1 : SysOperatorReadOnly = 1
        conPrvHideUpdate = 2 : lw_Add = 2 : Modify = 2 : PrvFOpModify = 2 : PrvFormOpPrvNew = 2
        AW_Form_PrvFull_Info = 3 : conPrvAllEnable = 3 : OP_EDITABLE = 3 : POP_FULL = 3 : PREV_CTL_CANADDNEW = 3 : PrvFOpAllPriv = 3
        lw_Edit = 4 : PrvFOpQuery = 4 : PrvFormOpPrvQuery = 4
        lw_Delete = 8
        lw_Opptn = 16
    End Enum
    ''' <summary>
    ''' Each value identifies one enum group. Every member has an explicit value and the numbers
    ''' have gaps (2, 9, 13 to 19 and others), so a new entry needs a number no other member uses.
    ''' </summary>
    Public Enum AllConstants
        RGSysObjStatusConstants = 0
        RGSysBooleanConstants = 1
        RGSysFlowNoFormatConstants = 3
        RGSysFlowNoIntervalConstants = 4
        RGSysFormOperateConstants = 5
        RGSysMaintainTypeConstants = 6
        RGSysSQLOperatorConstants = 7
        RGSysFieldTypeConstants = 8
        RGSysPrvValueConstants = 10
        RGSysFlowNoItemConstants = 11
        RGSysManWomanConstants = 12
        RGTabIDShareConstants = 20
        RGTabFeeObjectConstants = 21
        RGSvcUnitTypeConstants = 22
        RGSvcUserTypeConstants = 23
        RGSvcEmployeeTypeConstants = 24
        RGSvcOrderPayTypeConstants = 25
        RGSvcTabShareTypeConstants = 26
        RGSvcCustomResultConstants = 40
        RGSvcCurrencyTypeConstants = 41
        RGSvcCreditDebitConstants = 42
        RGSvcAccountTypeConstants = 44
        RGSvcAccountPayModeConstants = 45
        RGSvcAccountOverConstants = 46
        RGSvcFeePayTypeConstants = 47
        RGSvcWholePartConstants = 48
        RGSvcObjectTypeConstants = 49
        RGSvcAirSeaTypeConstants = 50
        RGSvcImExTypeConstants = 51
        RGSvcBLTypeConstants = 52
        RGSvcTransModeTypeConstants = 53
        RGSvcCustomTypeConstants = 54
        RGSvcFeeDistributeTypeConstants = 55
        RGMsgMessageTypeConstants = 56
        RGSvcPriCustomerTypeConstants = 57
        RGSvcPriceTypeConstants = 58
        RGSvcCustomDestTypeConstants = 59
        RGStatusTruckBillConstants = 90
        RGStatusContainerBillConstants = 91
        RGStatusAccountConstants = 92
        RGStatusOrderBillConstants = 93
        RGStatusHBillConstants = 94
        RGStatusCustomDocConstants = 95
        RGStatusStkDetailConstants = 96
        RGPrvFormOperatorConstants = 120
        RGSvcAirFeePayTypeConstants = 200
        RGSvcAirCurrencyTypeConstants = 201
        ' 调用方使用的别名
        ALALLCONSTANTS_QueryOp = 7
        lGetSvcAccount = 10
        AREG_IMPORTIXPORT = 53 : BC_TRANSMODE = 53 : cTransModeType = 53 : HTransMode = 53 : SVCTransportMode = 53 : TransModeType = 53
        TYPE_TransportMode = 53
        CarType = 60 : SET_TYPEIDVEHICLETYPE = 60
        cMstPayModeType = 61 : CO_PayModeType = 61 : MO_MasterPayModeType = 61 : SHPAYMODETYPECONST = 61 : SysMstPayMode = 61
        CO_TMSOrderStatus = 62
        TMSCarBillStatus = 63
        Cons_OP_Type = 64
        DepotType = 65
        enumB2CStatus = 66
        Constant_OrderBillStatus = 93
        ParaPerson = 101
        ParaSiteNo = 113
        TrkStock = 6002
        GlobalStockPickSiteNo = 26000
        GlobalStockSendSiteNo = 26001
    End Enum
    '----------------------------------------------------'
    ' 调用方使用的其他常量组: 登录参数序号(LG_GetParaStr)、系统设定序号(DB_GetSystemValue)、流水号序号(FL_GenerateFlowNo)等
    Public Enum AllQueryOp
        ''' <summary>
        ''' Written on one line with colons. SQL_NOT_LIKE at 7 is the only operator here with no
        ''' number in SysSQLOperatorConstants.
        ''' </summary>
        SQL_EQUAL = 0 : SQL_LIKE = 1 : SQL_GREATER = 2 : SQL_GREATER_OR_EQUAL = 3 : SQL_LESS = 4 : SQL_LESS_OR_EQUAL = 5 : SQL_NOT_EQUAL = 6 : SQL_NOT_LIKE = 7
    End Enum
    Public Enum AllDataType
        SQL_VLIST_PTS = 651
    End Enum
    Public Enum AllSysValues
        ''' <summary>
        ''' Numbers from 10400 to 10415 are spread over nine enums from here to
        ''' SystemValueConstants, and no member holds 10408 or 10409. The compiler does not keep
        ''' values in separate enums distinct, so any uniqueness needed across them has to be
        ''' checked by hand.
        ''' </summary>
        SYSVALUES_VLIST = 10400
    End Enum
    Public Enum AllLoginCnst
        ALLOGINCNST_Language = 100
    End Enum
    Public Enum ChgRateType
        ExchBaseRateID = 0
    End Enum
    Public Enum ChkPrvObjectRuleCodes
        RaiseErr = 1
    End Enum
    Public Enum ClientParaConstants
        ''' <summary>
        ''' 101 appears under many names across these small enums and the Const fields, such as
        ''' SysOperatorNo, UserNo, CURPERSONNO and LG_Const_NO. They are equal as numbers but belong
        ''' to different types, so passing one where another enum is expected needs CType.
        ''' </summary>
        SysOperatorNo = 101
    End Enum
    Public Enum EmployeeType_Constants
        Cst_StorageEmployee = 1024
    End Enum
    Public Enum ExcelFlowType
        ''' <summary>
        ''' 6002 to 6005 are spread over AllConstants (TrkStock), this enum, the GWHOrderNo constant
        ''' and SysFlow. A new number in this range must be checked against all four by hand.
        ''' </summary>
        SvcCBListBill = 6003
    End Enum
    Public Enum FinAccountInnerConstants
        FinAccount_Credit = 0
    End Enum
    Public Enum ItemDBParameterConstants
        SvcOperateCount = 10401
    End Enum
    Public Enum LGParaConstants
        DEFAULT_CLS_NO = 106
    End Enum
    Public Enum LogParaTypeConstants
        UserNo = 101
    End Enum
    Public Enum LoginConstants
        ''' <summary>
        ''' DEPARTMENTNO, CURPERSONNO and PORTNO are 100, 101 and 102, each written explicitly on
        ''' one line.
        ''' </summary>
        DEPARTMENTNO = 100 : CURPERSONNO = 101 : PORTNO = 102
    End Enum
    Public Enum LoginParaConstants
        User2CName = 101
    End Enum
    Public Enum MTContactConstants
        ''' <summary>
        ''' Values 0 to 2 on one line, in rising order.
        ''' </summary>
        Num_NO = 0 : Alpha_NO = 1 : DigitNum_NO = 2
    End Enum
    Public Enum MTCusUserType_Constants
        Cst_Driver = 1
    End Enum
    Public Enum MTWareHouseConstants
        SysMTWareHouseField_WareHouseNo = 0 : SysMTWareHouseField_WareHouseNameC = 1
    End Enum
    Public Enum MaintainTypeFieldConstants
        MaintainFieldID = 0 : MaintainFieldName = 1
    End Enum
    Public Enum MustUseMB2Constants
        NoNeed = 0 : ShowMB2 = 1
    End Enum
    Public Enum MyProcType
        POperateAfterAction = 54
    End Enum
    Public Enum OperateTypeConstants
        ''' <summary>
        ''' Change is 2, the same number as ObjStatusModified, but the two belong to separate types.
        ''' </summary>
        Change = 2
    End Enum
    Public Enum PackListType
        PackListInventory = 0 : PackListProduct = 1 : PackListPurchase = 2 : PackListRequisition = 3
    End Enum
    Public Enum PageLinkCallBackType
        LoadDataToFrame = 1
    End Enum
    Public Enum ParaConstants
        ParaOrgNo = 103
    End Enum
    Public Enum ParameterConstants
        DepartmentNo = 100 : UserNo = 101
    End Enum
    Public Enum PayModeTypeConstants
        ''' <summary>
        ''' PrePaid_Collect is its own value, 3. It is not PrePaid Or CollectAtPort, which gives 1.
        ''' </summary>
        PrePaid = 0 : CollectAtPort = 1 : CollectTogether = 2 : PrePaid_Collect = 3
    End Enum
    Public Enum RefreshTypeConstants
        REFRESHCBHBLLIST = 36
    End Enum
    Public Enum SessionPara
        ePARA_MakingPerson = 101
    End Enum
    Public Enum StkEnum
        ''' <summary>
        ''' Two unrelated numbers, 4 and 73, share this enum and do not form a sequence.
        ''' </summary>
        Eve_StkFeeItem_Type_Out = 4 : Eve_SysOperLog_Object_StkOutItem = 73
    End Enum
    Public Enum SvcABTypeConstants
        ABType_Im = 1
    End Enum
    Public Enum SvcCBOceanType
        SvcCBContainerParcel = 0
    End Enum
    Public Enum SvcCBWholePartType
        SvcSelect_ObjectWhole = 0
    End Enum
    Public Enum SvcHBillTypeConstants
        ''' <summary>
        ''' Seven kinds, 0 to 6, rising in the order written on the line.
        ''' </summary>
        HBillType_Plan = 0 : HBillType_Locks = 1 : HBillType_GoHouse = 2 : HBillType_CustomRel = 3 : HBillType_OutComplete = 4 : HBillType_Realize = 5 : HBillType_CTPlan = 6
    End Enum
    Public Enum SvcStatusInvoiceConstants
        ''' <summary>
        ''' Cancel is 10 here but 2 in SvcSysAccountOprateConstants below, so it must be qualified
        ''' with its enum.
        ''' </summary>
        Cancel = 10
    End Enum
    Public Enum SvcSysAccountOprateConstants
        Print = 1 : Cancel = 2
    End Enum
    Public Enum SvcTraceTypeConstants
        SvcTrace_Biz = 1
    End Enum
    Public Enum SysConfirmFlagConstants
        SYS_NOT_CONFIRMED = 0 : SYS_CONFIRMED = 1
    End Enum
    Public Enum SysFieldSubType
        ''' <summary>
        ''' SysFieldSubType and SysFieldSubTypes below differ only by a final s, and they give
        ''' different names to 1 to 6 and to 1 to 4. The enum a number is read with decides its
        ''' meaning.
        ''' </summary>
        SysFieldSubTypeCode = 1 : SysFieldSubTypeGL = 2 : SysFieldSubTypeMult = 3 : SysFieldSubTypeTime = 4 : SysFieldSubTypeZip = 5 : SysFieldSubTypeAPP = 6
    End Enum
    Public Enum SysFieldSubTypes
        SYSConst_FieldSubConst_Checkbox = 1 : SYSConst_FieldSubMT_Others = 2 : SYSConst_FieldSubText_Account = 3 : SYSConst_FieldSubText_ID = 4
    End Enum
    Public Enum SysFlowCodeConstants
        SYS_FILECODE_DOC = 2511
    End Enum
    Public Enum SysFLOWNOConstants
        ''' <summary>
        ''' 1405 to 1408 are spread over this enum, SysFunctionModuleConstants and
        ''' SysObjTypeConstants, with nothing linking them.
        ''' </summary>
        conFlowNO_WMSOutSale = 1405 : conFlowNO_OutSaleBarcode = 1406
    End Enum
    Public Enum SysFunctionModuleConstants
        WMSOUTPALLET = 1407
    End Enum
    Public Enum SysInfoTypeConstants
        WMSVersion = 10402
    End Enum
    Public Enum SysLoginInfo
        LoginEmployeeNo = 101
    End Enum
    Public Enum SysMessageConstants
        MI_6000320 = 6000320
    End Enum
    Public Enum SysObjTypeConstants
        OT_MMSINMAIN = 1408
    End Enum
    Public Enum SysOperEnum
        ''' <summary>
        ''' Add is 0, Modify 1 and Delete 2. In SysObjStatusConstants, Modified is 2 and Deleted is
        ''' 3, so reading a value from one enum as the other puts Modify and Delete off by one.
        ''' </summary>
        Eve_SysOper_Add = 0 : Eve_SysOper_Modify = 1 : Eve_SysOper_Delete = 2
    End Enum
    Public Enum SysParaConst
        CanUpdateMainKey = 10403
    End Enum
    Public Enum SysParaConstants
        SYS_CURR_USERNO = 101
        UserNo = 101        '登录人员编号
        WareHouseNo = 110   '登录人员所属仓库(LGUserWareHouseNo)
    End Enum
    Public Enum SysParaTypeConstants
        C_LOGIN_PERSON_NO = 101
    End Enum
    Public Enum SysParamConstants
        SysLoginNo = 101
    End Enum
    Public Enum SysParameterConstants
        SYS_PARAMETER_DepartmentID = 100 : SYS_PARAMETER_UserID = 101 : PublicUser = 101
    End Enum
    Public Enum SysProcedureConstants
        BLInvoNoRec = 32
    End Enum
    Public Enum SysPrvConstants
        prvForm = 0
    End Enum
    Public Enum SysSqlOpCountConstants
        SysSqlOpCount = 1
    End Enum
    Public Enum SysQryOperator
        ''' <summary>
        ''' Like (1), More (2), Less (4) and LikeTab (8) are single bits.
        ''' SysQryOperatorExceptMultCon is 6, which is More Or Less, so an And test for 2 or for 4
        ''' also matches it.
        ''' </summary>
        SysQryOperatorLike = 1 : SysQryOperatorLikeTab = 8 : SysQryOperatorMore = 2 : SysQryOperatorLess = 4 : SysQryOperatorExceptMultCon = 6
    End Enum
    Public Enum SysServParaConstants
        SysServPersonNoPara = 101
    End Enum
    Public Enum SysSystemValueType
        MMSInDefaultCustomer = 10404
    End Enum
    Public Enum SysTabStatusConstants
        ''' <summary>
        ''' Eight object kinds, 0 to 7, written in rising order.
        ''' </summary>
        OBJ_SysModule = 0 : OBJ_SysBar = 1 : OBJ_SysFolder = 2 : OBJ_SysMenuTree = 3 : OBJ_SysMenuItem = 4 : OBJ_SysFormTab = 5 : OBJ_SysFormListBtn = 6 : OBJ_SysPrvOPItem = 7
    End Enum
    Public Enum SysValidStatusConstants
        Valid = 1
    End Enum
    Public Enum SysValueConstants
        SysBasUSDRate = 10405 : SysBasHKDRate = 10406 : SysBasEURRate = 10407
    End Enum
    Public Enum SystemParaConstants
        SysUserDeptNo = 100 : SysUserNo = 101
    End Enum
    Public Enum SystemValueConstants
        DFBLNOTE = 10410 : DFHBLNOTE = 10411 : DFNOTIFIER = 10412 : DFSHIPPINGNOTE = 10413 : DFSTOCKNOTE = 10414 : DFUPDATEPROFITLOADCLASS = 10415
    End Enum
    ''' <summary>
    ''' 车次状态: 每一步写入的值, 已处于该值或以后的车次不可再做该步
    ''' </summary>
    Public Enum TMSCarBillStatus
        ''' <summary>
        ''' Car steps rise with the stage. A car at CarDepart (35) is already past CarVerify (25),
        ''' so CarVerify cannot be done for it again. eCarBillStatus_Sent shares 35 with CarDepart,
        ''' and CarOver at 215 leaves wide room below it.
        ''' </summary>
        CarStowage = 5 : CarReady = 10 : CarEndLoad = 20 : CarVerify = 25 : CarBeginLoad = 30 : CarDepart = 35 : eCarBillStatus_Sent = 35
        CarInTransit = 50 : CarTransit = 80 : CarArrive = 85 : CarUnload = 90 : CarOver = 215
    End Enum
    ''' <summary>
    ''' TMS订单状态: 每一步写入的值, 已处于该值或以后的订单不可再做该步
    ''' </summary>
    Public Enum TMSOrderStatus
        ''' <summary>
        ''' OrderAcptInit and OrderInit are both 0, and several later pairs share one number: Commit
        ''' at 5, EndOver and Over at 215, EndCancel and Cancel at 220. For example, an order at
        ''' OrderSendDepart (90) reaching the OrderSendStowage step (85) finds 90 &gt;= 85 and is
        ''' refused, while a cancelled order at 220 is past every step.
        ''' </summary>
        OrderAcptInit = 0 : OrderInit = 0 : OrderAcptCommit = 5 : OrderCommit = 5 : OrderPickStowage = 10 : OrderPickDepart = 15 : OrderPickArri = 20
        OrderPickLoad = 25 : OrderPickOver = 30 : OrderPickStkIn = 40 : OrderLongStowage = 45 : OrderLongDepart = 50 : OrderTransArri = 55
        ''' <summary>
        ''' OrderLongArriPart (74) sits one below OrderLongArriAll (75), and OrderSendSignPart (199)
        ''' one below OrderSendSignAll (200). In any comparison by size, a partial arrival or
        ''' signing ranks before the full one.
        ''' </summary>
        OrderTransStowage = 60 : OrderTransDepart = 65 : OrderLongArriPart = 74 : OrderLongArriAll = 75 : OrderSendStkIn = 80 : OrderSendStowage = 85
        OrderSendDepart = 90 : OrderSendArri = 95 : OrderSendUnload = 100 : OrderSendUnloadOver = 105 : OrderSendSignPart = 199 : OrderSendSignAll = 200
        OrderEndBiz = 205 : OrderEndFin = 210 : OrderEndOver = 215 : OrderOver = 215 : OrderEndCancel = 220 : OrderCancel = 220
    End Enum
    Public Enum TSCurrencyConstants
        TSCTypeUSD = 1 : TSCTypeHKD = 2 : TSCTypeEUR = 3 : TSCTypeJPY = 4
    End Enum
    Public Enum TrkCBStockStatus
        ''' <summary>
        ''' TrkCB_ParkingSite is 1, but TruckStockType.InParkingSite is 0. The two enums number the
        ''' parking and target sites differently.
        ''' </summary>
        TrkCB_ParkingSite = 1 : TrkCB_TargetSite = 2
    End Enum
    Public Enum TruckStockType
        InParkingSite = 0 : WaitTargetSite = 1
    End Enum
    Public Enum YNTypeConstants
        ValidateRecord = 1
    End Enum
    Public Enum enumETypeParaStrID
        G_IDCurrentUserNo = 101
    End Enum
    ' 单值常量
    Public Const SYS_CASE_STATUS_NEW As Integer = 0
    ''' <summary>
    ''' Together with SYS_CASE_STATUS_NEW, the case statuses are 0, 1, 2 and 5, so 3 and 4 have no
    ''' name here. As plain Integer constants they mix with any Integer without conversion.
    ''' </summary>
    Public Const SYS_CASE_STATUS_SELECT As Integer = 1
    Public Const SYS_CASE_STATUS_EDIT As Integer = 2
    Public Const SYS_CASE_STATUS_QUERY As Integer = 5
    Public Const GStockSiteType_Transit As Integer = 2
    Public Const GStockSiteType_Signout As Integer = 3
    ''' <summary>
    ''' 26002 and 26003 follow GlobalStockSendSiteNo (26001) in AllConstants, but as Const fields
    ''' they are not members of that enum, and nothing keeps the numbers apart.
    ''' </summary>
    Public Const GSysValue_TrkStockSignNo As Integer = 26002
    Public Const GSysValue_TrkStockTreadNo As Integer = 26003
    Public Const GWHOrderNo As Integer = 6004
    Public Const LG_Const_NO As Integer = 101
    Public Const SvcConstExtAuth As Integer = 1
End Class

''' <summary>
''' 流水号类型(FL_GenerateFlowNo 的序号)
''' </summary>
Public Class SysFlow
    ''' <summary>
    ''' This enum sits in its own class, so callers reach it as SysFlow.CargoFlowTypeConstants and
    ''' not through SysConst.
    ''' </summary>
    Public Enum CargoFlowTypeConstants
        C_CARGO_FLOW_PALLET = 6005
    End Enum
End Class
